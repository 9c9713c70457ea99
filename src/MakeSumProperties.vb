' Holds a low/high value range and a distribution choice and exposes them on a SmartPropertyGrid.
' The setters store values as given; the 0 to 9999 bounds are applied through the validator
' attributes. GetProperties appends a subcategory to the caller's category, then three rows bound
' to this instance by property name, each carrying help text and the same generation tag.
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

Public Class MakeSumProperties : Implements ICloneable
    ''' <summary>
    ''' The defaults give a range of 1 to 9 with normal distribution.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    ''' <summary>
    ''' A shallow copy is complete because the fields are Integers and an enum value.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim property2 As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The current culture formats the same bounds the validators enforce, e.g. "0 to 9,999"
        ' under US English.
        Dim rangeText As String = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        property2 = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        property2.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        property2 = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        property2.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        property2 = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property2.Property.Value.Look = New PropertyRadioButtonLook()
        ' The row height grows with the number of displayed choices, two here, so every radio
        ' button shows.
        property2.Property.HeightMultiplier = property2.Property.Value.GetDisplayedValues.Length
        property2.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
