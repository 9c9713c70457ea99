' Holds the settings for cardinal numbers in fraction exercises: whether they are used, how they
' are displayed, and a low and high value range that defaults to 1 to 9. The same instance is
' bound to a SmartPropertyGrid for editing and written to or read from XML. GetProperties hooks
' each grid row to a public property by its name string, so renaming a property breaks that row.
' WriteProperties and ReadProperties must use the same element name, or saved settings will not
' load back.
Imports System.ComponentModel
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class FractionsCardinalNumberProperties
    Implements ICloneable

    Private _useCardinalNumbers As Boolean
    Private _displayAs As FractionStyleEnumerationExpanded = FractionStyleEnumerationExpanded.MixedNumber
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

    ''' <summary>
    ''' MemberwiseClone is enough here because every field is a Boolean, enum or Integer, so the
    ''' copy shares no mutable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property UseCardinalNumbers() As Boolean
        Get
            Return _useCardinalNumbers
        End Get
        Set(ByVal Value As Boolean)
            _useCardinalNumbers = Value
        End Set
    End Property

    ''' <summary>
    ''' The three labels stand for the enum values shown as radio buttons in GetProperties.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Mixed Number", "Improper Fraction", "Stand Alone"})> _
    Public Property DisplayAs() As Enumerations.FractionStyleEnumerationExpanded
        Get
            Return _displayAs
        End Get
        Set(ByVal value As Enumerations.FractionStyleEnumerationExpanded)
            _displayAs = value
        End Set
    End Property

    ''' <summary>
    ''' The grid's validator keeps edits between 1 and 99, but code that sets the property directly
    ''' is not held to that range.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a subcategory under categoryEnum and appends four rows that edit this instance
    ''' directly. The grid is required, but categoryEnum is passed on to the grid without a check.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing
        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        pEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Use Cardinal Numbers", Me, "UseCardinalNumbers", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum.Property.Value.Look = New PropertyCheckboxLook
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pEnum.Property.Comment = "Specifies whether cardinal numbers are used to generate mixed numbers."

        pEnum = propGrid.AppendProperty(subCategoryEnum, 3, "Display As", Me, "DisplayAs", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row as tall as the number of displayed values (three labels give three lines),
        ' so every radio button is visible.
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        pEnum.Property.Comment = "Determines whether cardinal number values are displayed as mixed numbers or improper fractions."

        ' The Range High and Range Low rows have no custom feel or look, so the grid's default
        ' editor for an Integer is used.
        pEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        pEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        pEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
        ' A missing writer returns Nothing instead of throwing, so callers that chain the returned
        ' writer must handle Nothing.
        If writer Is Nothing Then Return Nothing
        Return XmlUtilities.WriteProperties(writer, Me, "CardinalNumbers")
    End Function

    ''' <summary>
    ''' Fills this instance from the CardinalNumbers element. The result is always True, so a caller
    ''' cannot learn from it whether anything was read.
    ''' </summary>
    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Boolean
        XmlUtilities.ReadProperties(iterator, Me, "CardinalNumbers")
        Return True
    End Function
End Class
