' Holds the range and distribution used to draw divisors and lists them in the property grid under
' a subcategory the caller names. Defaults are 1 to 9 with a normal distribution. The grid
' validator limits both bounds to 1 through 999, which keeps 0 out of the divisor range when
' values are edited there. Clone is a memberwise copy, and all three fields are values.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class BasicDivisionDivisor
    Implements ICloneable

#Region "Declarations"

    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

#End Region


#Region "Methods"

    ''' <summary>
    ''' Appends a subcategory under categoryEnum and adds Range High, Range Low and Distribution to
    ''' it, each tagged ExerciseSetGenerate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
                ByVal categoryEnum As PropertyEnumerator, _
                ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propEnumSubCategory As PropertyEnumerator = Nothing
        Dim propEnumProperty As PropertyEnumerator = Nothing
        propEnumSubCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'RangeHigh property
        Dim strRange As String = (1).ToString("N0", Globalization.CultureInfo.CurrentCulture) & _
                    " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnumProperty = propGrid.AppendProperty(propEnumSubCategory, 1, "Range High", Me, "RangeHigh", "")
        ' The range text in both comments reads 1 to 999, matching the validator attributes below;
        ' changing one needs the other.
        propEnumProperty.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'RangeLow property
        propEnumProperty = propGrid.AppendProperty(propEnumSubCategory, 1, "Range Low", Me, "RangeLow", "")
        propEnumProperty.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution property
        propEnumProperty = propGrid.AppendProperty(propEnumSubCategory, 3, "Distribution", Me, "Distribution", "")
        ' Distribution is shown as radio buttons. The row height is multiplied by the count of
        ' displayed values, so each choice gets its own line.
        propEnumProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnumProperty.Property.Value.Look = New PropertyRadioButtonLook
        propEnumProperty.Property.HeightMultiplier = propEnumProperty.Property.Value.GetDisplayedValues.Length
        propEnumProperty.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnumProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' The validator applies to edits in the grid; the setter stores any value. BasicDivision
    ''' passes both bounds through CheckMinValue before drawing.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
    Public Property RangeHigh As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(value As Integer)
            Me._rangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
    Public Property RangeLow As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(value As Integer)
            Me._rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Shown as Normal or Balanced, and passed as is to GetRandomLong for every divisor drawn.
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
    ''' The fields are two integers and an enumeration, so the memberwise copy is independent of the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Return DirectCast(Me.MemberwiseClone(), BasicDivisionDivisor)

    End Function

#End Region


End Class
