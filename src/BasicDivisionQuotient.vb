' Holds the range and distribution used to draw quotients for division exercises and lists them in
' the property grid. Unlike the divisor, 0 is accepted: a quotient of 0 makes the dividend 0, as
' in 0 ÷ 7. Defaults are 1 to 9 with a normal distribution, and Clone is a memberwise copy of
' value fields.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class BasicDivisionQuotient
    Implements ICloneable

#Region "Declarations"

    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

#End Region


#Region "Methods"

    ''' <summary>
    ''' Adds a subcategory under categoryEnum holding the two range bounds and the distribution, all
    ''' tagged ExerciseSetGenerate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
                ByVal categoryEnum As PropertyEnumerator, _
                ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnumSubCategory As PropertyEnumerator = Nothing
        Dim propEnumProperty As PropertyEnumerator = Nothing
        propEnumSubCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'RangeHigh property
        Dim strRange As String = (0).ToString("N0", Globalization.CultureInfo.CurrentCulture) & _
                    " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        propEnumProperty = propGrid.AppendProperty(propEnumSubCategory, 1, "Range High", Me, "RangeHigh", "")
        ' The comment text reads 0 to 999 to match the validator attributes on both bounds; keep
        ' them in step.
        propEnumProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'RangeLow property
        propEnumProperty = propGrid.AppendProperty(propEnumSubCategory, 1, "Range Low", Me, "RangeLow", "")
        propEnumProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution property
        propEnumProperty = propGrid.AppendProperty(propEnumSubCategory, 3, "Distribution", Me, "Distribution", "")
        ' Radio buttons with one line per displayed value, so the row grows with the number of
        ' choices.
        propEnumProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnumProperty.Property.Value.Look = New PropertyRadioButtonLook
        propEnumProperty.Property.HeightMultiplier = propEnumProperty.Property.Value.GetDisplayedValues.Length
        propEnumProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' The grid rejects values outside 0 to 999; the setter itself stores whatever it is given.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)> _
    Public Property RangeHigh As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(value As Integer)
            Me._rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' With RangeLow at 0, some exercises may have a dividend of 0.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)> _
    Public Property RangeLow As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(value As Integer)
            Me._rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The value is passed to GetRandomLong for every quotient drawn.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property

#End Region

#Region "ICloneable"

    ''' <summary>
    ''' The copy shares nothing with the original, since every field is a value.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Return DirectCast(Me.MemberwiseClone(), BasicDivisionQuotient)

    End Function

#End Region


End Class
