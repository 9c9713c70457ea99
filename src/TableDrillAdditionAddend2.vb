''' <summary>
''' Holds a numeric range, 1 to 9 by default, and an ordering for generated numbers, and exposes
''' them for editing in a SmartPropertyGrid. The validator attributes limit each bound to -999
''' through 999 in the grid. GetProperties adds a subcategory with the three properties, each bound
''' by name to this instance. Cloning copies only value-type fields.
''' </summary>
Public Class TableDrillAdditionAddend2
    Implements ICloneable

    Public Sub New()

        MyBase.New()
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' All fields are Integer or enumeration values, so the member-wise copy leaves the clone
        ' independent of this instance.
        Return MemberwiseClone
    End Function

    Private _rangeHigh As Integer = 9

    ''' <summary>
    ''' The validator rejects grid entries outside -999 to 999; the setter itself does no range
    ''' check.
    ''' </summary>
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get

        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get

        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random
    <ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Random", "Ascending", "Descending")>
    Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get

        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim sub1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim ValidationInfo1 As String

        sub1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' Formats the same bounds used by the validator attributes with digit grouping in the
        ' current culture, giving for example -999 to 999 under a US culture.
        ValidationInfo1 = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) _
                + " to " & (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        ' The property name string is resolved against this instance, so it must match the
        ' property declaration exactly.
        prop = propGrid.AppendProperty(sub1, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidationInfo1
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(sub1, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidationInfo1
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(sub1, 1, "Order", Me, "Order", "")
        ' The list feel shows the enumeration as a drop-down using the Random, Ascending and
        ' Descending labels from the attribute on Order.
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Comment = "Sets the order of the generated numbers."
        prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
