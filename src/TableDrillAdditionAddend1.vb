''' <summary>
''' Holds the value range and ordering settings for one addend of an addition table drill, and
''' exposes them for editing in a property grid. The low end defaults to 1, the high end to 9 and
''' the order to Random. The properties only read and write their backing fields. GetProperties adds
''' a subcategory under the caller's category and appends the three properties to it, each bound by
''' name to this instance. Clone returns a memberwise copy of the object.
''' </summary>
Public Class TableDrillAdditionAddend1
    Implements ICloneable

#Region "Properties"
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random
#End Region

#Region "Clone"
    ''' <summary>
    ''' The copy holds only two Integers and an enum value, so changing the copy's range or order
    ''' never changes the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'because all class members are value types no special code is required for cloning
        Return Me.MemberwiseClone()
    End Function

#End Region

#Region "My Custom Properties"

    ''' <summary>
    ''' The min/max validator limits only values typed into the grid to -999 through 999, while the
    ''' setter itself stores any Integer it is given.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The grid shows these three strings as the choices for the enum instead of the raw member
    ''' names.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Random", "Ascending", "Descending"})> _
    Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property

#End Region


#Region "SmartPropertyGrid"

    ''' <summary>
    ''' Throws when propGrid is Nothing, and otherwise passes categoryEnum and subcategoryName
    ''' straight to AppendSubCategory. Each appended property is bound to this instance through its
    ''' property name, so grid edits go through the setters above.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
                             ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
                             ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'declare enumerators
        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propertyEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'add subcategory of properties
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'common comments
        Dim validRange As String = CInt(-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & _
            " to " & CInt(999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)


        'Range High
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        ' The range text uses the current culture's "N0" format, so it reads "-999 to 999" in an
        ' en-US culture and matches the validator limits set on both range properties.
        propertyEnum.Property.Comment = "Sets the high end of the value range. " & _
            "Valid values: " & validRange
        ' The high end, the low end and the order all get this same ExerciseSetGenerate tag.
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propertyEnum.Property.Comment = "Sets the low end of the value range. " & _
            "Valid values: " & validRange
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Order
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Order", Me, "Order", "")
        ' The registered "list" feel makes Order editable by picking one of the display strings
        ' rather than by typing.
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propertyEnum.Property.Comment = "Sets the order of the generated numbers."
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region

End Class
