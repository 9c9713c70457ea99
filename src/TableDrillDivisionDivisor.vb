' Holds the low and high bounds and the ordering for the divisors of a division table drill, and
' shows them in a SmartPropertyGrid, in the same way as the dividend settings but with a narrower
' range. GetProperties appends one subcategory under the given category. It then binds three rows
' to RangeHigh, RangeLow and Order on this instance, so grid edits land directly in the fields.
' Defaults are 1 to 9 in random order. Clone is a memberwise copy, enough here since all fields
' are value types.
Imports System.ComponentModel
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Contains default values for the Table Drill Division exercise.
''' </summary>
Public Class TableDrillDivisionDivisor
    Implements ICloneable

#Region "Constructors"

    Public Sub New()
        ' empty
    End Sub

#End Region

#Region "ICloneable Interface"

    ''' <summary>
    ''' Creates a copy of this instance.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

#Region "Properties"

    Private _rangeHigh As Integer = 9

    ''' <summary>
    ''' Grid edits are bounded to -99..99 by the validator; the property accepts any Integer when
    ''' set from code, and no check keeps RangeLow at or below RangeHigh.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    Private _rangeLow As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    Private _order As OrderEnumeration = OrderEnumeration.Random

    <Browsable(True), PropertyValueDisplayedAs("Random", "Ascending", "Descending")>
    Public Property Order As OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal Value As OrderEnumeration)
            _order = Value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Only the grid is checked; categoryEnum and subcategoryName are passed to
        ' AppendSubCategory unchecked.
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' The hint text repeats the -99 and 99 validator bounds, formatted with group separators
        ' for the current culture, so both places must change together.
        Dim validMinMax As String = (-99).ToString("N0", CultureInfo.CurrentCulture) & " to " & 99.ToString("N0", CultureInfo.CurrentCulture)
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validMinMax
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validMinMax
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Order", Me, "Order", "")
        ' The "list" feel presents Order as a drop-down of the three display names declared on the
        ' property.
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propertyEnum.Property.Comment = "Sets the order of the generated numbers."
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

#End Region

End Class
