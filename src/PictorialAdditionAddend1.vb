' Holds a low/high value range and shows it on a SmartPropertyGrid, where the validator attributes
' limit both values to 1 through 20; the setters themselves store any value. GetProperties appends
' a subcategory under the given category and binds two rows to this instance by property name,
' each with help text and a generation tag.
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

Public Class PictorialAdditionAddend1 : Implements ICloneable
    ''' <summary>
    ''' The defaults give a range of 1 to 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' A shallow copy suffices because both fields are Integers.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim property2 As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Quotes the validator bounds, formatted in the current culture.
        Dim rangeText As String = 1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 20.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        property2 = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        property2.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        property2 = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        property2.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
