' Holds the generation settings for a multiplicand (a value range, distribution, decimals and a
' rounding flag) and registers them as editable rows in a SmartPropertyGrid. The grid binds each
' row to the matching property by name, so the grid edits this object directly. Clone gives a
' shallow copy, and every field is a value type or an immutable string.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid

Public Class MyMultiplicandProperties
    Implements ICloneable

    ''' <summary>
    ''' The default range produces two-digit numbers, 10 to 99.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' The integer 0 is converted implicitly, so the stored text is "0".
    ''' </summary>
    Private _decimals As String = 0
    Private _round As Boolean

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L})>
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L})>
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric)),
     Editor(GetType(EditorDecimals), GetType(UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' A null grid throws. All rows go under one new subcategory inside categoryEnum. Range,
    ''' distribution and decimals rows are tagged ExerciseSetGenerate, while Round is tagged
    ''' ExerciseSetUpdate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)

        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim catEnumOld As PropertyEnumerator = Nothing
        Dim aProp As PropertyEnumerator = Nothing
        Dim limits As String

        'range
        catEnumOld = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' The bounds are formatted with group separators in the user's current culture, for
        ' display only.
        limits = (-9999999999999L).ToString("N0", CultureInfo.CurrentCulture) + " to " + 9999999999999L.ToString("N0", CultureInfo.CurrentCulture)

        aProp = propGrid.AppendProperty(catEnumOld, 1, "Range High", Me, NameOf(RangeHigh), "")
        aProp.Property.Comment = "Sets the high end of the value range. Valid values: " & limits
        aProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        aProp = propGrid.AppendProperty(catEnumOld, 1, "Range Low", Me, NameOf(RangeLow), "")
        aProp.Property.Comment = "Sets the low end of the value range. Valid values: " & limits
        aProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        aProp = propGrid.AppendProperty(catEnumOld, 3, "Distribution", Me, NameOf(Distribution), "")
        aProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        aProp.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row as tall as its number of displayed options, so every radio button shows.
        aProp.Property.HeightMultiplier = aProp.Property.Value.GetDisplayedValues.Length
        aProp.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        aProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'decimals
        aProp = propGrid.AppendProperty(catEnumOld, 8001, "Decimals", Me, NameOf(Decimals), "")
        aProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        aProp.Property.Comment = "Sets the number of decimal places in each number."
        ' For currency exercises the decimals row stays visible but cannot be changed.
        If isCurrency Then propGrid.EnableProperty(aProp, False)

        'manipulations
        aProp = propGrid.AppendProperty(catEnumOld, 2, NameOf(Round), Me, NameOf(Round), "")
        aProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        aProp.Property.Value.Look = New PropertyCheckboxLook
        aProp.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        aProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class
