' Holds the optional limit on sums in basic addition, a flag plus a minimum and maximum sum, and
' shows them in a SmartPropertyGrid. GetProperties appends a subcategory and binds three rows by
' name to this instance, so grid edits pass through the setters into the fields. Clone gives an
' independent copy because every field is a value type.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Common
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class BasicAdditionLimitSums : Implements ICloneable

    ''' <summary>
    ''' _limit starts as False, the Boolean default, while the sum bounds start at 1 and 20.
    ''' </summary>
    Private _limit As Boolean
    Private _sumMinimum As Integer = 1
    Private _sumMaximum As Integer = 20

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    <Browsable(True), _
PropertyValueDisplayedAs( _
"", _
"" _
)> _
Public Property Limit() As Boolean
        Get
            Return _limit
        End Get
        Set(ByVal Value As Boolean)
            _limit = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator alone keeps these within 0 to 9,999, and the setters do not compare the
    ''' minimum with the maximum.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MinimumSum() As Integer
        Get
            Return _sumMinimum
        End Get
        Set(ByVal Value As Integer)
            _sumMinimum = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MaximumSum() As Integer
        Get
            Return _sumMaximum
        End Get
        Set(ByVal Value As Integer)
            _sumMaximum = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the addend classes, no range text is built here, so the sum rows' descriptions do not
    ''' state the 0 to 9,999 bounds.
    ''' </summary>
    Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                      ByVal subcategoryName As String)

        'GUARD
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'DECLARE: Property enumerators
        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'APPEND: Subcategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'APPEND: Properties

        'Limit
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Apply Limits", Me, "Limit", "")
        ' The "checkbox" feel toggles the Boolean and PropertyCheckboxLook draws it as a checkbox.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether sums are limited based on the selected minimum and maximum. May override settings for addends."

        'Minimum sum
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Minimum Sum", Me, "MinimumSum", "")
        ' Each of the three rows carries the same ExerciseSetGenerate tag.
        propEnum.Property.Comment = "Limits sums to the selected minimum. May override settings for addends."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Maximum Sum
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Maximum Sum", Me, "MaximumSum", "")
        propEnum.Property.Comment = "Limits sums to the selected maximum. May override settings for addends."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
