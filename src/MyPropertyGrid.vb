' Holds the generation settings for the multiplicand (MultiplicandProperties2) and the multiplier
' (MultiplierProperties2): value range, distribution, decimals and rounding. Each class can append
' itself as a subcategory to a SmartPropertyGrid. The two classes match in defaults and row
' layout. They differ in their validator bounds (±9,999,999,999,999 against ±99,999), in the
' Decimals row id (8003 against 1), and in an isCurrency switch that only the multiplicand has.
' Range and distribution rows are tagged ExerciseSetGenerate, and decimals and round rows
' ExerciseSetUpdate, so handlers of grid changes can tell the two groups apart.
Imports SmartPropertyGrid
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Defaults to a 10–99 range, Normal distribution, Round off and decimals "0". The decimals value
''' is an Integer 0 converted implicitly into the String field.
''' </summary>
Public Class MultiplicandProperties2
    Implements ICloneable

#Region "Construction"
    Public Sub New()
        _rangeHigh = 99
        _rangeLow = 10
        _distribution = DistributionEnumeration.Normal
        _decimals = 0
    End Sub

#End Region

#Region "Cloning"
    ''' <summary>
    ''' Every field is a Long, enum, String or Boolean, so the shallow copy shares nothing mutable
    ''' with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#End Region

#Region "Properties"

    Private _rangeHigh As Long
    ''' <summary>
    ''' The validator limits edits made in the grid to ±9,999,999,999,999. The setter itself stores
    ''' any value, including one set from code.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999L, 9999999999999L)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999L, 9999999999999L)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration
    ''' <summary>
    ''' Supplies the grid's display text, "Normal" and "Balanced", for the enum values.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text and edited through a generic type converter and a dedicated decimals editor,
    ''' not a numeric field.
    ''' </summary>
    Private _decimals As String
    <Browsable(True)> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    Private _round As Boolean
    ''' <summary>
    ''' The empty display strings leave the checkbox without value captions.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

#End Region

#Region "PropertyGrid Methods"

    ''' <summary>
    ''' Throws before touching the grid when propGrid is Nothing. Otherwise every row is appended
    ''' under a new subcategory of categoryEnum.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        Dim rangeMsg As String

        ' Formats the validator bounds with the current culture's group separators, for example
        ' "-9,999,999,999,999 to 9,999,999,999,999" in en-US. The text must be kept in step with
        ' the PropertyValidator bounds above.
        rangeMsg = (-9999999999999L).ToString("N0", CultureInfo.CurrentCulture) & _
            " to " & 9999999999999L.ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeMsg
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeMsg
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed values (two here), so each radio button
        ' gets its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 8003, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."

        ' Currency numbers get their places set elsewhere (the multiplication exercise's Edit
        ' fixes them at 2), so the Decimals row is greyed out when isCurrency is True.
        If isCurrency = True Then
            propGrid.EnableProperty(propEnum, False)
        End If

        propEnum = propGrid.AppendProperty(subEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class

''' <summary>
''' Same defaults as MultiplicandProperties2 (10–99, Normal, decimals "0", Round off), but with a
''' much narrower valid range and no currency switch.
''' </summary>
Public Class MultiplierProperties2
    Implements ICloneable

#Region "Construction"
    Public Sub New()
        _rangeHigh = 99
        _rangeLow = 10
        _distribution = DistributionEnumeration.Normal
        _decimals = 0
    End Sub

#End Region

#Region "Cloning"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#End Region

#Region "Properties"

    Private _rangeHigh As Long
    ''' <summary>
    ''' Grid edits are limited to ±99,999, and the setter accepts anything.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    Private _decimals As String
    <Browsable(True)> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    Private _round As Boolean
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property


#End Region

#Region "PropertyGrid Methods"

    ''' <summary>
    ''' With no currency parameter, the Decimals row here is always editable.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If


        Dim subEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        Dim rangeMsg As String
        ' Builds "-99,999 to 99,999" (en-US formatting) to match the validator bounds above, so
        ' both must change together.
        rangeMsg = (-99999).ToString("N0", CultureInfo.CurrentCulture) & _
            " to " & 99999.ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeMsg
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeMsg
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' One row per displayed value, giving two radio-button lines.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Appended with id 1, where the multiplicand's Decimals row uses 8003.
        propEnum = propGrid.AppendProperty(subEnum, 1, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."

        propEnum = propGrid.AppendProperty(subEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate


    End Sub

#End Region

End Class
