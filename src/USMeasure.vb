' Builds sets of US customary unit conversion exercises. The constructor loads a fixed catalogue
' of five unit categories. GetUnitPairs turns the checked units into a table of random unit pairs,
' and GenerateNewData draws one value set per exercise from that table and the value range.
' SetSolutions, CreateExercises, CreateStructure and RefreshStructure then solve, wrap, build and
' lay out the exercises, in that order. Items are rebuilt from ValueSets by position. Measures is
' matched by index against the selector tree and the saved XML, so its order must not change.
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Supplies unit-conversion data, generation, layout and XML persistence on top of ExerciseSet,
''' whose overridable steps (generate, setup after open, refresh, shuffle, read, write, edit, clone)
''' this class fills in.
''' </summary>
Public Class USMeasure
    Inherits ExerciseSet

#Region "Properties"

    ''' <summary>
    ''' One value set per generated exercise, in exercise order. CreateExercises wraps entry i as
    ''' the exercise whose ExerciseIndex is i. Clone assigns a cloned collection to this field on
    ''' the copy, which is why the field is not ReadOnly.
    ''' </summary>
    Private _valueSets As New TCollection(Of USMeasureValueSet)

    ''' <summary>
    ''' Backing text for the "Units of Measure" grid row. It starts empty; the unit choice itself is
    ''' held in Measures, not in this text.
    ''' </summary>
    Private _selectMeasures As String = String.Empty

    ''' <summary>
    ''' Fixed catalogue of categories and their units, filled once by LoadMeasures in the
    ''' constructor. EditElement1 addresses it by index through the selector tree, and ReadElement
    ''' and ReadOptions address it by XML child position. The order of categories, and of units
    ''' within each, must therefore stay as LoadMeasures builds it.
    ''' </summary>
    Private ReadOnly _measures As New TCollection(Of MeasuresCategory)

    ''' <summary>
    ''' The default value range is 10 to 99 for the whole-number part of each drawn value. The grid
    ''' validators limit both ends to 1 through 9,999,999.
    ''' </summary>
    Private _rangeHigh As Int64 = 99
    Private _rangeLow As Int64 = 10

    ''' <summary>
    ''' Normal by default; the grid shows the two choices as "Normal" and "Balanced".
    ''' GenerateNewData passes this value to GetRandomLong together with the ranges from SetRanges.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal

    ''' <summary>
    ''' Decimal setting kept as text. GenerateNewData passes it unchanged to
    ''' AcquireDecimalMultipliers to build the multipliers that scale each drawn whole number.
    ''' </summary>
    Private _decimals As String = 0

    ''' <summary>
    ''' Small to large by default. GetUnitPairs reads this once per pair; under Mixed it picks a
    ''' direction for each pair separately.
    ''' </summary>
    Private _conversionDirection As USMeasureConversionDirectionEnumeration = USMeasureConversionDirectionEnumeration.SmallLarge

    ''' <summary>
    ''' Remainders by default. SetSolutions copies it into every value set, and NoRemainders also
    ''' changes the values GenerateNewData draws.
    ''' </summary>
    Private _remainderOptions As USMeasureRemaindersEnumeration = USMeasureRemaindersEnumeration.Remainders

    ''' <summary>
    ''' Returns the live collection rather than a copy, so a caller that adds or removes entries
    ''' changes what CreateExercises, SetSolutions and WriteElement will see.
    ''' </summary>
    Public ReadOnly Property ValueSets As TCollection(Of USMeasureValueSet)

        Get
            Return _valueSets
        End Get

    End Property

    ''' <summary>
    ''' Gives the property grid a row on which to hang the edit-button feel set in GetProperties;
    ''' the units actually in use are taken from Measures.
    ''' </summary>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property SelectMeasures As String

        Get
            Return _selectMeasures
        End Get

        Set(ByVal value As String)
            value = String.Empty
            _selectMeasures = value
        End Set

    End Property

    ''' <summary>
    ''' Read-only reference to the catalogue; callers can still change the Checked and IsExpanded
    ''' flags of its entries, as EditElement1 and ReadXml do.
    ''' </summary>
    Public ReadOnly Property Measures As TCollection(Of MeasuresCategory)

        Get
            Return _measures
        End Get

    End Property

    ''' <summary>
    ''' These bounds are repeated as display text in the grid comments that GetProperties builds, so
    ''' both places must change together. The setter does not compare against RangeLow;
    ''' GenerateNewData passes RangeLow through CheckMinValue with this value before use.
    ''' </summary>
    <Browsable(True),
        PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1L, 9999999L})>
    Public Property RangeHigh As Int64

        Get
            Return _rangeHigh
        End Get

        Set(ByVal value As Int64)
            _rangeHigh = value
        End Set

    End Property

    ''' <summary>
    ''' Same 1 to 9,999,999 bounds as RangeHigh. No ordering against RangeHigh is enforced when this
    ''' is set.
    ''' </summary>
    <Browsable(True),
        PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1L, 9999999L})>
    Public Property RangeLow As Int64

        Get
            Return _rangeLow
        End Get

        Set(ByVal value As Int64)
            _rangeLow = value
        End Set

    End Property

    ''' <summary>
    ''' The labels replace the enumeration names in the grid's radio list, in the listed order.
    ''' </summary>
    <Browsable(True),
        PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration

        Get
            Return _distribution
        End Get

        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set

    End Property

    ''' <summary>
    ''' Edited as free text with a dedicated decimals editor. The string is used only as input to
    ''' AcquireDecimalMultipliers, so any text that routine accepts is valid here.
    ''' </summary>
    <Browsable(True),
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
        Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Decimals As String

        Get
            Return _decimals
        End Get

        Set(ByVal value As String)
            _decimals = value
        End Set

    End Property

    ''' <summary>
    ''' Three radio labels. Mixed is the only choice that lets a single table of unit pairs hold
    ''' both directions.
    ''' </summary>
    <Browsable(True),
        PropertyValueDisplayedAs("Small to Large", "Large to Small", "Mixed")>
    Public Property ConversionDirection As USMeasureConversionDirectionEnumeration

        Get
            Return _conversionDirection
        End Get

        Set(ByVal value As USMeasureConversionDirectionEnumeration)
            _conversionDirection = value
        End Set

    End Property

    ''' <summary>
    ''' NoRemainders is the only option that changes the generated values, through
    ''' GetNoRemainderValue and only for small-to-large pairs. Every option is also passed to each
    ''' value set by SetSolutions before solving.
    ''' </summary>
    <Browsable(True),
        PropertyValueDisplayedAs("Remainders", "No Remainders", "Decimal Remainders")>
    Public Property RemainderOptions As USMeasureRemaindersEnumeration

        Get
            Return _remainderOptions
        End Get

        Set(ByVal value As USMeasureRemaindersEnumeration)
            _remainderOptions = value
        End Set

    End Property

    ''' <summary>
    ''' Appends this set's rows between GetInitialProperties and GetFinalProperties, which must
    ''' bracket them in that order. Each row binds to this object by a property-name string, so
    ''' renaming a property means changing the matching string here. Every row is tagged
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        ' Fails before any row is appended, so a null grid never ends up with a partial set of
        ' rows.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim categoryEnumerator As PropertyEnumerator = Nothing
        Dim propertyEnumerator As PropertyEnumerator = Nothing

        categoryEnumerator = GetInitialProperties(propGrid)

        ' Bound to SelectMeasures and given the "editbutton" feel and image 0; the unit choice it
        ' stands for lives in Measures.
        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                     PropertyType.Default,
                                                     "Units of Measure",
                                                     Me,
                                                     "SelectMeasures",
                                                     String.Empty)

        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propertyEnumerator.Property.ImageIndex = 0

        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = ("Selects the active units of measure.")

        ' Builds the text "1 to 9,999,999", with digit grouping in the current culture, for both
        ' range rows. It mirrors the PropertyValidatorMinMax bounds on RangeHigh and RangeLow.
        Dim temp As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999).ToString("N0", CultureInfo.CurrentCulture)

        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                               PropertyType.Numeric,
                                                               "Range High",
                                                               Me,
                                                               "RangeHigh",
                                                               String.Empty)

        propertyEnumerator.Property.Comment = ("Sets the high end of the value range. Valid values: " & temp)
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                               PropertyType.Numeric,
                                                               "Range Low",
                                                               Me,
                                                               "RangeLow",
                                                               String.Empty)

        propertyEnumerator.Property.Comment = ("Sets the low end of the value range. Valid values: " & temp)
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                     PropertyType.ListItem,
                                                     "Distribution",
                                                     Me,
                                                     "Distribution",
                                                     String.Empty)

        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizes the row to the number of displayed values so each radio button gets its own line.
        ' Distribution shows two labels, so this row is two lines high.
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length

        propertyEnumerator.Property.Comment = ("Determines whether numbers have a normal or balanced distribution of values across the selected range.")
        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Plain text-edit row for Decimals; the stored string goes straight to
        ' AcquireDecimalMultipliers at the next generation.
        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                               PropertyType.TextEdit,
                                                               "Decimals",
                                                               Me,
                                                               "Decimals",
                                                               String.Empty)

        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = ("Sets the number of decimal places in each number.")

        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                     PropertyType.ListItem,
                                                     "Conversion Direction",
                                                     Me,
                                                     "ConversionDirection",
                                                     String.Empty)

        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New PropertyRadioButtonLook
        ' ConversionDirection shows three labels, so its row is three lines high.
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length

        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnumerator.Property.Comment = ("Sets the direction of the conversion.")

        propertyEnumerator = propGrid.AppendProperty(categoryEnumerator,
                                                     PropertyType.ListItem,
                                                     "Remainder Options",
                                                     Me,
                                                     "RemainderOptions",
                                                     String.Empty)

        propertyEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnumerator.Property.Value.Look = New PropertyRadioButtonLook
        ' Three remainder labels, so this row is also three lines high.
        propertyEnumerator.Property.HeightMultiplier = propertyEnumerator.Property.Value.GetDisplayedValues.Length

        propertyEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propertyEnumerator.Property.Comment = ("Sets the remainder options.")

        ' Closes the grid block opened by GetInitialProperties at the top of this method.
        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Constructors/Destructors"

    ''' <summary>
    ''' ElementName becomes the XML element name in WriteElement. LoadMeasures runs here so Measures
    ''' is filled before ReadElement, ReadOptions or EditElement1 touch it; all three walk the
    ''' existing entries and never create any.
    ''' </summary>
    Public Sub New()

        ElementName = "USMeasure"
        Name = "US Weights and Measures"
        Instructions.Text = "Convert the given measures to new units."

        ' With an answer bank enabled, EditItem keeps the bank's entry for an edited exercise in
        ' step with its new solution.
        HasAnswerBank = True

        LoadMeasures()

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fills Measures with five categories in this order: Weight, Liquid Volume, Dry Volume,
    ''' Linear, Cooking. Within each category the units run from smallest to largest, and
    ''' GetUnitPair relies on that: a lower index is treated as the smaller unit. Only Linear starts
    ''' checked and expanded, with in, ft and yd checked, so a fresh set converts among those three.
    ''' </summary>
    Private Sub LoadMeasures()

        Dim category As New MeasuresCategory
        Dim unit As MeasuresUnit

        'Weight

        category.Name = "Weight"
        category.Checked = False

        ' Abbreviation, not Name, is what later code compares. Duplicate detection in
        ' GenerateNewData and the factor lookup in GetNoRemainderValue both key on it.
        unit = New MeasuresUnit
        unit.Name = "oz (ounce)"
        unit.Abbreviation = "oz"
        unit.Checked = False
        ' Category is copied from the category name so it survives when GetSelectedUnits copies
        ' units out of the catalogue.
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "lb (pound)"
        unit.Abbreviation = "lb"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "t (ton)"
        unit.Abbreviation = "t"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        ' A category is added only after all its units, so its unit indexes match the child nodes
        ' that EditElement1 reads.
        Measures.Add(category)

        'Liquid Volume

        category = New MeasuresCategory
        category.Name = "Liquid Volume"
        category.Checked = False

        unit = New MeasuresUnit
        unit.Name = "fl oz (fluid ounce)"
        unit.Abbreviation = "fl oz"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "c (cup)"
        unit.Abbreviation = "c"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "pt (pint)"
        unit.Abbreviation = "pt"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "qt (quart)"
        unit.Abbreviation = "qt"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "gal (gallon)"
        unit.Abbreviation = "gal"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        Measures.Add(category)

        'Dry Volume

        category = New MeasuresCategory
        category.Name = "Dry Volume"
        category.Checked = False

        unit = New MeasuresUnit
        unit.Name = "pt (pint)"
        unit.Abbreviation = "pt"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "qt (quart)"
        unit.Abbreviation = "qt"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "pk (peck)"
        unit.Abbreviation = "pk"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "bu (bushel)"
        unit.Abbreviation = "bu"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        Measures.Add(category)

        'Linear

        category = New MeasuresCategory
        category.Name = "Linear"
        category.Checked = True
        category.IsExpanded = True

        unit = New MeasuresUnit
        unit.Name = "in (inch)"
        unit.Abbreviation = "in"
        unit.Checked = True
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "ft (foot)"
        unit.Abbreviation = "ft"
        unit.Checked = True
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "yd (yard)"
        unit.Abbreviation = "yd"
        unit.Checked = True
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "rd (rod)"
        unit.Abbreviation = "rd"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "mi (mile)"
        unit.Abbreviation = "mi"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        Measures.Add(category)

        'Cooking

        category = New MeasuresCategory
        category.Name = "Cooking"
        category.Checked = False

        unit = New MeasuresUnit
        unit.Name = "drop"
        unit.Abbreviation = "drop"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "pinch"
        unit.Abbreviation = "pinch"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "ds (dash)"
        unit.Abbreviation = "ds"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "tsp (teaspoon)"
        unit.Abbreviation = "tsp"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "tbsp (tablespoon)"
        unit.Abbreviation = "tbsp"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "fl oz (fluid ounce)"
        unit.Abbreviation = "fl oz"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "gi (gill)"
        unit.Abbreviation = "gi"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "c (cup)"
        unit.Abbreviation = "c"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "pt (pint)"
        unit.Abbreviation = "pt"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "qt (quart)"
        unit.Abbreviation = "qt"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        unit = New MeasuresUnit
        unit.Name = "gal (gallon)"
        unit.Abbreviation = "gal"
        unit.Checked = False
        unit.Category = category.Name
        category.Units.Add(unit)

        Measures.Add(category)

    End Sub

    ''' <summary>
    ''' Full regeneration in a required order. GenerateNewData makes the raw value sets,
    ''' SetSolutions solves them, CreateExercises wraps the solved sets, CreateStructure builds each
    ''' exercise, and only then does the base step run. EditElement1 also calls this after the unit
    ''' selection changes.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()

        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Runs after a file load, when ReadElement has already filled ValueSets. GenerateNewData is
    ''' therefore skipped and the loaded values are kept. Solutions are recomputed under the current
    ''' RemainderOptions, and the rebuilt exercises are laid out before the base receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        SetSolutions()

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first; then fonts, colors, numbering, answer lines and widths are
    ''' reapplied to the existing exercises without regenerating them.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' No set-specific update work; this defers entirely to the base.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Rebuilds ValueSets with exactly NumberOfExercises entries. Each attempt draws a whole number
    ''' in range and scales it by a random decimal multiplier. It then picks a random unit pair and,
    ''' for NoRemainders, adjusts the value. An attempt that repeats an earlier set is retried, up
    ''' to 101 attempts per exercise. The last attempt is kept even if it is a duplicate, and is
    ''' counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim valueSet As USMeasureValueSet
        Dim value As Decimal

        Dim minValue As Int64 = RangeLow
        Dim maxValue As Int64 = RangeHigh

        Dim duplicate As Integer

        Dim isDuplicateFlag As Boolean

        ' Both tables are built once per run and sampled by the same random counter, so changing
        ' units or decimals mid-run is not seen until the next call.
        Dim multipliers As Decimal() = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)
        Dim unitPairs As TCollection(Of UnitPair) = GetUnitPairs()

        ' CheckMinValue adjusts the lower bound against the upper bound before SetRanges builds
        ' the ranges used for balanced draws.
        minValue = MyMath.Utilities.CheckMinValue(minValue, maxValue)
        Dim rangesList As TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(minValue, maxValue)

        ' Old sets and the duplicate count are cleared so both describe only this run.
        ValueSets.Clear()
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1

            ' Counts attempts for the current exercise only; it restarts at 0 for each one.
            duplicate = 0

            Do

                value = MyMath.Utilities.GetRandomLong(minValue, maxValue, Distribution, rangesList)
                ' Scales the whole number by one of the multipliers built from Decimals; the
                ' multiplier index is drawn separately from the unit-pair index below.
                value *= CDec(multipliers(MyMath.Utilities.GetRandomCounter100))

                ' When no unit is selected anywhere, every table entry is the empty pair from
                ' GetEmptyUnitPair, so the exercise has blank abbreviations.
                Dim unitPair As UnitPair = unitPairs(MyMath.Utilities.GetRandomCounter100)

                ' Only small-to-large pairs are adjusted; large-to-small pairs keep the value as
                ' drawn.
                If RemainderOptions = USMeasureRemaindersEnumeration.NoRemainders Then

                    If unitPair.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge Then

                        value = GetNoRemainderValue(unitPair.OriginalUnit.Abbreviation, unitPair.ConvertedUnit.Abbreviation, value)

                    End If

                End If

                ' Compares only against the sets already added. Each earlier exercise added
                ' exactly one set, so ValueSets(j) exists for every j below i. For the first
                ' exercise this loop does not run and the flag keeps its initial False.
                For j As Integer = 0 To i - 1

                    ' A duplicate must match all three of value, original abbreviation and
                    ' converted abbreviation. 12 in to ft and 12 in to yd are therefore distinct
                    ' sets.
                    If value = ValueSets(j).OriginalUnit.Value And
                       unitPair.OriginalUnit.Abbreviation = ValueSets(j).OriginalUnit.Abbreviation And
                       unitPair.ConvertedUnit.Abbreviation = ValueSets(j).ConvertedUnit.Abbreviation Then

                        isDuplicateFlag = True
                        Exit For

                    Else

                        isDuplicateFlag = False

                    End If

                Next

                ' The converted value is not set here; CalculateSolution fills it in later through
                ' SetSolutions.
                If isDuplicateFlag = False Then

                    valueSet = New USMeasureValueSet
                    valueSet.OriginalUnit.Value = value
                    valueSet.OriginalUnit.Abbreviation = unitPair.OriginalUnit.Abbreviation
                    valueSet.OriginalUnit.Level = unitPair.OriginalUnit.Level
                    valueSet.OriginalUnit.Category = unitPair.OriginalUnit.Category
                    valueSet.ConvertedUnit.Abbreviation = unitPair.ConvertedUnit.Abbreviation
                    valueSet.ConvertedUnit.Level = unitPair.ConvertedUnit.Level

                    ValueSets.Add(valueSet)
                    Exit Do

                Else

                    ' On the 101st attempt (duplicate = 100) the repeat is accepted so that
                    ' generation always finishes. The loop then ends because duplicate becomes 101
                    ' below.
                    If duplicate = 100 Then

                        valueSet = New USMeasureValueSet
                        valueSet.OriginalUnit.Value = value
                        valueSet.OriginalUnit.Abbreviation = unitPair.OriginalUnit.Abbreviation
                        valueSet.OriginalUnit.Level = unitPair.OriginalUnit.Level
                        valueSet.OriginalUnit.Category = unitPair.OriginalUnit.Category
                        valueSet.ConvertedUnit.Abbreviation = unitPair.ConvertedUnit.Abbreviation
                        valueSet.ConvertedUnit.Level = unitPair.ConvertedUnit.Level

                        ValueSets.Add(valueSet)

                        DuplicateCount += 1

                    End If

                End If

                duplicate += 1

            Loop Until duplicate > 100

        Next

        ' ShowDuplicates is only switched on here; a run with no duplicates leaves it as it was.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Replaces value with a multiple of the conversion factor between the two units, so a
    ''' small-to-large conversion comes out without a remainder. For each known pair it subtracts
    ''' value Mod factor, substitutes 1 when that leaves zero, then multiplies by the factor.
    ''' Example, in to ft (factor 12): 30 Mod 12 = 6, 30 - 6 = 24, and 24 × 12 = 288 in, which is 24
    ''' ft.
    ''' </summary>
    Private Shared Function GetNoRemainderValue(ByVal firstUnit As String, ByVal secondUnit As String, ByVal value As Decimal) As Decimal

        ' Starting from value means a known first unit with an unlisted second unit leaves the
        ' value unchanged. A one-unit category falls into this case, because the same abbreviation
        ' sits on both sides of its pair.
        Dim adjValue As Decimal = value
        Dim remainder As Decimal

        Select Case firstUnit

            Case "in"

                Select Case secondUnit

                    Case "ft"

                        ' Decimal Mod keeps the fractional part in the remainder: 30.5 Mod 12 =
                        ' 6.5, leaving 24, so decimal values also come out as whole multiples.
                        remainder = value Mod 12
                        adjValue = value - remainder
                        ' Keeps the result positive for values below the factor. 5 in gives 5 - 5
                        ' = 0, which is replaced by 1, so the result is 12 in, or 1 ft. Without
                        ' this line it would be 0.
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 12

                    Case "yd"

                        remainder = value Mod 36
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 36

                    Case "rd"

                        remainder = value Mod 198
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 198

                    Case "mi"

                        ' For any value below 63360 this yields exactly 63360 in, or 1 mi. For
                        ' example, 1000 Mod 63360 = 1000 leaves 0, which becomes 1, and 1 × 63360
                        ' = 63360.
                        remainder = value Mod 63360D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 63360

                End Select

            Case "ft"

                Select Case secondUnit

                    Case "yd"

                        ' Example: 10 ft gives 10 Mod 3 = 1, leaving 9, and 9 × 3 = 27 ft, which
                        ' is 9 yd.
                        remainder = value Mod 3D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 3

                    Case "rd"

                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16.5

                    Case "mi"

                        remainder = value Mod 5280D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 5280

                End Select

            Case "yd"

                Select Case secondUnit

                    Case "rd"

                        remainder = value Mod 5D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 5.5

                    Case "mi"

                        remainder = value Mod 1760D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 1760

                End Select

            Case "rd"

                Select Case secondUnit

                    Case "mi"

                        remainder = value Mod 320D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 320

                End Select

            Case "oz"

                Select Case secondUnit

                    Case "lb"

                        ' Example: 40 oz gives 40 Mod 16 = 8, leaving 32, and 32 × 16 = 512 oz,
                        ' which is 32 lb.
                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16

                    Case "t"

                        remainder = value Mod 32000D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 32000

                End Select

            Case "lb"

                Select Case secondUnit

                    Case "t"

                        ' Example: 4500 lb gives 4500 Mod 2000 = 500, leaving 4000, and 4000 ×
                        ' 2000 = 8,000,000 lb, which is 4000 t.
                        remainder = value Mod 2000D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2000

                End Select

            ' Each drop target has its own factor. Example, drop to tsp (factor 96): 100 Mod 96 =
            ' 4, leaving 96, and 96 × 96 = 9216 drops, which is 96 tsp.
            Case "drop"

                Select Case secondUnit

                    Case "pinch"

                        remainder = value Mod 6D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 6

                    Case "ds"

                        remainder = value Mod 12D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 12

                    Case "tsp"

                        remainder = value Mod 96D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 96

                    Case "tbsp"

                        remainder = value Mod 288D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 288

                    Case "fl oz"

                        remainder = value Mod 576D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 576

                    Case "gi"

                        remainder = value Mod 2304D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2304

                    Case "c"

                        remainder = value Mod 4608D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 4608

                    Case "pt"

                        remainder = value Mod 9216D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 9216

                    Case "qt"

                        remainder = value Mod 18432D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 18432

                    Case "gal"

                        remainder = value Mod 73728D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 73728

                End Select

            ' Same pattern from pinch. Example, pinch to ds (factor 2): 7 Mod 2 = 1, leaving 6,
            ' and 6 × 2 = 12 pinches, which is 6 ds.
            Case "pinch"

                Select Case secondUnit

                    Case "ds"

                        remainder = value Mod 2D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2D

                    Case "tsp"

                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16

                    Case "tbsp"

                        remainder = value Mod 48D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 48

                    Case "fl oz"

                        remainder = value Mod 96D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 96

                    Case "gi"

                        remainder = value Mod 384D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 384

                    Case "c"

                        remainder = value Mod 768D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 768

                    Case "pt"

                        remainder = value Mod 1536D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 1536

                    Case "qt"

                        remainder = value Mod 3072D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 3072

                    Case "gal"

                        remainder = value Mod 12288D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 12288

                End Select

            ' Same pattern from ds. Example, ds to tsp (factor 8): 20 Mod 8 = 4, leaving 16, and
            ' 16 × 8 = 128 ds, which is 16 tsp.
            Case "ds"

                Select Case secondUnit

                    Case "tsp"

                        remainder = value Mod 8D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 8

                    Case "tbsp"

                        remainder = value Mod 24D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 24

                    Case "fl oz"

                        remainder = value Mod 48D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 48

                    Case "gi"

                        remainder = value Mod 192D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 192

                    Case "c"

                        remainder = value Mod 384D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 384

                    Case "pt"

                        remainder = value Mod 768D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 768

                    Case "qt"

                        remainder = value Mod 1536D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 1536

                    Case "gal"

                        remainder = value Mod 6144D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 6144

                End Select

            ' Example, tsp to tbsp (factor 3): 7 Mod 3 = 1, leaving 6, and 6 × 3 = 18 tsp, which
            ' is 6 tbsp.
            Case "tsp"

                Select Case secondUnit

                    Case "tbsp"

                        remainder = value Mod 3D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 3

                    Case "fl oz"

                        remainder = value Mod 6D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 6

                    Case "gi"

                        remainder = value Mod 24D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 24

                    Case "c"

                        remainder = value Mod 48D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 48

                    Case "pt"

                        remainder = value Mod 96D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 96

                    Case "qt"

                        remainder = value Mod 192D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 192

                    Case "gal"

                        remainder = value Mod 768D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 768

                End Select

            ' Example, tbsp to c (factor 16): 50 Mod 16 = 2, leaving 48, and 48 × 16 = 768 tbsp,
            ' which is 48 c.
            Case "tbsp"

                Select Case secondUnit

                    Case "fl oz"

                        remainder = value Mod 2D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2

                    Case "gi"

                        remainder = value Mod 8D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 8

                    Case "c"

                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16

                    Case "pt"

                        remainder = value Mod 32D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 32

                    Case "qt"

                        remainder = value Mod 64D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 64

                    Case "gal"

                        remainder = value Mod 256D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 256

                End Select

            ' Serves the liquid and cooking fluid ounces alike. Example, fl oz to c (factor 8): 19
            ' Mod 8 = 3, leaving 16, and 16 × 8 = 128 fl oz, which is 16 c.
            Case "fl oz"

                Select Case secondUnit

                    Case "gi"

                        remainder = value Mod 4D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 4D

                    Case "c"

                        remainder = value Mod 8D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 8

                    Case "pt"

                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16

                    Case "qt"

                        remainder = value Mod 32D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 32

                    Case "gal"

                        remainder = value Mod 128D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 128

                End Select

            ' Only Cooking contains gi, so these targets come from cooking pairs. Example: 9 gi to
            ' c gives 9 Mod 2 = 1, leaving 8, and 8 × 2 = 16 gi.
            Case "gi"

                Select Case secondUnit

                    Case "c"

                        remainder = value Mod 2D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2

                    Case "pt"

                        remainder = value Mod 4D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 4

                    Case "qt"

                        remainder = value Mod 8D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 8

                    Case "gal"

                        remainder = value Mod 32D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 32

                End Select

            ' Shared by the liquid and cooking cups. Example: 10 c to qt gives 10 Mod 4 = 2,
            ' leaving 8, and 8 × 4 = 32 c, which is 8 qt.
            Case "c"

                Select Case secondUnit

                    Case "pt"

                        remainder = value Mod 2D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2

                    Case "qt"

                        remainder = value Mod 4D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 4

                    Case "gal"

                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16

                End Select

            ' Shared by the Liquid Volume, Dry Volume and Cooking pints. Only Dry Volume contains
            ' both pt and pk or bu, so only dry pairs reach the pk and bu targets.
            Case "pt"

                Select Case secondUnit

                    Case "qt"

                        remainder = value Mod 2D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 2

                    Case "gal"

                        remainder = value Mod 8D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 8

                    Case "pk"

                        remainder = value Mod 16D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 16

                    Case "bu"

                        remainder = value Mod 64D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 64

                End Select

            ' Shared by every quart. Example: 13 qt to gal gives 13 Mod 4 = 1, leaving 12, and 12
            ' × 4 = 48 qt, which is 12 gal.
            Case "qt"

                Select Case secondUnit

                    Case "gal"

                        remainder = value Mod 4D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 4

                    Case "pk"

                        remainder = value Mod 8D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 8

                    Case "bu"

                        remainder = value Mod 32D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 32

                End Select

            ' Example: 6 pk gives 6 Mod 4 = 2, leaving 4, and 4 × 4 = 16 pk, which is 4 bu.
            Case "pk"

                Select Case secondUnit

                    Case "bu"

                        remainder = value Mod 4D
                        adjValue = value - remainder
                        If adjValue = 0 Then adjValue = 1
                        adjValue *= 4

                End Select

            ' Reached by first units with no table of their own, such as mi, t, gal and bu, and by
            ' the blank abbreviation of an empty pair; the value is returned as drawn.
            Case Else

                adjValue = value

        End Select

        Return adjValue

    End Function

    ''' <summary>
    ''' Builds the table that GenerateNewData samples from, normally exactly 100 pairs. Each pair
    ''' comes from a category picked with MyRandom.Next(5), and a pick that lands on a category with
    ''' no selected units adds nothing. The attempt counter stops the loop after 10000 picks, and
    ''' then fewer than 100 pairs are returned. With no units selected at all, it returns 100 empty
    ''' pairs instead.
    ''' </summary>
    Private Function GetUnitPairs() As TCollection(Of UnitPair)

        Dim unitPairs As New TCollection(Of UnitPair)
        Dim unitPair As UnitPair

        Dim direction As Integer
        Dim index As Integer
        Dim count As Integer

        Dim weight As TCollection(Of MeasuresUnit) = Nothing
        Dim liquidVolume As TCollection(Of MeasuresUnit) = Nothing
        Dim dryVolume As TCollection(Of MeasuresUnit) = Nothing
        Dim linear As TCollection(Of MeasuresUnit) = Nothing
        Dim cooking As TCollection(Of MeasuresUnit) = Nothing

        ' Each list holds copies of the checked units of a checked category, smallest first. An
        ' unchecked category yields an empty list, never Nothing.
        weight = GetSelectedUnits("Weight")
        liquidVolume = GetSelectedUnits("Liquid Volume")
        dryVolume = GetSelectedUnits("Dry Volume")
        linear = GetSelectedUnits("Linear")
        cooking = GetSelectedUnits("Cooking")

        ' The all-empty case is handled first; otherwise the picking loop below would never add a
        ' pair and would run until the 10000-pick limit.
        If weight.Count = 0 And
           liquidVolume.Count = 0 And
           dryVolume.Count = 0 And
           linear.Count = 0 And
           cooking.Count = 0 Then

            For i As Integer = 0 To 99

                unitPair = New UnitPair
                unitPair = GetEmptyUnitPair()
                unitPairs.Add(unitPair)

            Next

            Return unitPairs

        Else

            Do Until index = 100

                ' Under Mixed, direction comes from MyRandom.Next(2) for each pair, so one table
                ' can mix both directions. GetUnitPair treats any value other than SmallLarge as
                ' large to small.
                Select Case ConversionDirection

                    Case USMeasureConversionDirectionEnumeration.SmallLarge

                        direction = USMeasureConversionDirectionEnumeration.SmallLarge

                    Case USMeasureConversionDirectionEnumeration.LargeSmall

                        direction = USMeasureConversionDirectionEnumeration.LargeSmall

                    Case USMeasureConversionDirectionEnumeration.Mixed

                        direction = MyRandom.Next(2)

                End Select

                unitPair = New UnitPair

                Select Case MyRandom.Next(5)

                    Case 0

                        If weight IsNot Nothing Then

                            If weight.Count > 0 Then

                                unitPair = New UnitPair
                                unitPair = GetUnitPair(direction, weight)
                                ' The direction is stored on the pair because GenerateNewData
                                ' reads it to decide whether NoRemainders adjusts the value.
                                unitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                                unitPairs.Add(unitPair)

                                index += 1

                            End If

                        End If

                    Case 1

                        If liquidVolume IsNot Nothing Then

                            If liquidVolume.Count > 0 Then

                                unitPair = New UnitPair
                                unitPair = GetUnitPair(direction, liquidVolume)
                                unitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                                unitPairs.Add(unitPair)

                                index += 1

                            End If

                        End If

                    Case 2

                        If dryVolume IsNot Nothing Then

                            If dryVolume.Count > 0 Then

                                unitPair = New UnitPair
                                unitPair = GetUnitPair(direction, dryVolume)
                                unitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                                unitPairs.Add(unitPair)

                                index += 1

                            End If

                        End If

                    Case 3

                        If linear IsNot Nothing Then

                            If linear.Count > 0 Then

                                unitPair = New UnitPair
                                unitPair = GetUnitPair(direction, linear)
                                unitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                                unitPairs.Add(unitPair)

                                index += 1

                            End If

                        End If

                    Case 4

                        If cooking IsNot Nothing Then

                            If cooking.Count > 0 Then

                                unitPair = New UnitPair
                                unitPair = GetUnitPair(direction, cooking)
                                unitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                                unitPairs.Add(unitPair)

                                index += 1

                            End If

                        End If

                End Select

                ' Counts every pick, including those that add nothing, so the 10000 limit bounds
                ' the loop even when few categories have units.
                count += 1
                If count = 10000 Then Exit Do

            Loop

            Return unitPairs

        End If

    End Function

    ''' <summary>
    ''' Returns copies of the checked units of the named category, carrying only Abbreviation, Level
    ''' and Category. The list keeps the catalogue order, so index 0 is the smallest unit. A missing
    ''' or unchecked category, or one with no checked units, gives an empty list.
    ''' </summary>
    Private Function GetSelectedUnits(ByVal categoryName As String) As TCollection(Of MeasuresUnit)

        Dim units As New TCollection(Of MeasuresUnit)
        Dim unit As MeasuresUnit

        For Each category As MeasuresCategory In Measures

            If category.Name = categoryName Then

                ' Units that are checked inside an unchecked category are ignored, so the category
                ' check gates the whole category.
                If category.Checked = True Then

                    For Each cbu As MeasuresUnit In category.Units

                        If cbu.Checked = True Then

                            unit = New MeasuresUnit
                            unit.Abbreviation = cbu.Abbreviation
                            unit.Level = cbu.Level
                            unit.Category = cbu.Category

                            units.Add(unit)

                        End If

                    Next

                End If

            End If

        Next

        Return units

    End Function

    ''' <summary>
    ''' Picks an original and a converted unit from one category's selected units, using list order
    ''' as size order. For SmallLarge the original is the earlier, smaller unit; otherwise the roles
    ''' are swapped so the original is the later, larger unit.
    ''' </summary>
    Private Function GetUnitPair(ByVal direction As Integer, ByVal units As TCollection(Of MeasuresUnit)) As UnitPair

        Dim index001 As Integer
        Dim index002 As Integer
        Dim unitPair As New UnitPair

        If direction = USMeasureConversionDirectionEnumeration.SmallLarge Then

            Select Case units.Count

                ' With a single unit both sides are the same unit; GetNoRemainderValue then leaves
                ' the value unchanged.
                Case 1

                    unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                    unitPair.OriginalUnit.Level = units(0).Level
                    unitPair.OriginalUnit.Category = units(0).Category

                    unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                    unitPair.ConvertedUnit.Level = units(0).Level

                ' With two units there is only one pairing, units(0) with units(1), so no random
                ' draw is needed.
                Case 2

                    unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                    unitPair.OriginalUnit.Level = units(0).Level
                    unitPair.OriginalUnit.Category = units(0).Category

                    unitPair.ConvertedUnit.Abbreviation = units(1).Abbreviation
                    unitPair.ConvertedUnit.Level = units(1).Level

                Case Else

                    ' The first index is drawn from below the last position, and the second draw
                    ' starts at index001 + 1, so the two units always differ and the converted
                    ' unit comes later in the list. With in, ft and yd, a first index of 1 (ft)
                    ' forces the second index to 2 (yd).
                    index001 = MyRandom.Next(units.Count - 1)

                    unitPair.OriginalUnit.Abbreviation = units(index001).Abbreviation
                    unitPair.OriginalUnit.Level = units(index001).Level
                    unitPair.OriginalUnit.Category = units(index001).Category

                    index002 = MyRandom.Next(index001 + 1, units.Count)

                    unitPair.ConvertedUnit.Abbreviation = units(index002).Abbreviation
                    unitPair.ConvertedUnit.Level = units(index002).Level

            End Select

        Else

            ' Mirror of the branch above: the later, larger unit becomes the original, so, for
            ' example, yd converts to in or ft.
            Select Case units.Count

                Case 1

                    unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                    unitPair.ConvertedUnit.Level = units(0).Level

                    unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                    unitPair.OriginalUnit.Level = units(0).Level
                    unitPair.OriginalUnit.Category = units(0).Category

                Case 2

                    unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                    unitPair.ConvertedUnit.Level = units(0).Level

                    unitPair.OriginalUnit.Abbreviation = units(1).Abbreviation
                    unitPair.OriginalUnit.Level = units(1).Level
                    unitPair.OriginalUnit.Category = units(1).Category

                Case Else

                    index001 = MyRandom.Next(units.Count - 1)

                    unitPair.ConvertedUnit.Abbreviation = units(index001).Abbreviation
                    unitPair.ConvertedUnit.Level = units(index001).Level

                    index002 = MyRandom.Next(index001 + 1, units.Count)

                    unitPair.OriginalUnit.Abbreviation = units(index002).Abbreviation
                    unitPair.OriginalUnit.Level = units(index002).Level
                    unitPair.OriginalUnit.Category = units(index002).Category

            End Select

        End If

        Return unitPair

    End Function

    ''' <summary>
    ''' Pair used when no unit is selected: blank abbreviations on both sides and Level 1, which
    ''' GetNoRemainderValue passes through unchanged.
    ''' </summary>
    Private Shared Function GetEmptyUnitPair() As UnitPair

        Dim unitPair As New UnitPair

        unitPair.OriginalUnit.Abbreviation = String.Empty
        unitPair.OriginalUnit.Level = 1

        unitPair.ConvertedUnit.Abbreviation = String.Empty
        unitPair.ConvertedUnit.Level = 1

        Return unitPair

    End Function

    ''' <summary>
    ''' Copies the current RemainderOptions into each set before solving it, so changing that option
    ''' re-solves existing values without redrawing them.
    ''' </summary>
    Private Sub SetSolutions()

        For Each vs As USMeasureValueSet In ValueSets

            vs.RemainderOptions = RemainderOptions
            vs.CalculateSolution()

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex records the position,
    ''' which EditItem uses as the answer-bank slot, so this must run again whenever ValueSets is
    ''' reordered.
    ''' </summary>
    Public Sub CreateExercises()

        Items.Clear()

        For i As Integer = 0 To ValueSets.Count - 1

            Dim exercise As New USMeasureExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)

        Next

    End Sub

    ''' <summary>
    ''' Builds the structure of every current item; it must follow CreateExercises, or it builds
    ''' stale items.
    ''' </summary>
    Public Sub CreateStructure()

        For Each exercise As Exercise In Items

            exercise.CreateStructure()

        Next

    End Sub

    ''' <summary>
    ''' The order is fixed: fonts and colors, then numbering, then answer lines, then dimensions.
    ''' The widest OuterWidth is found in a separate pass before any MaxWidth is set, so every
    ''' exercise shares it. Outer widths of 120, 150 and 90 give all three a MaxWidth of 150. With
    ''' no items, maxWidth stays 0.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim maxWidth As Integer

        ' The loop casts each item to USMeasureExercise; CreateExercises only ever adds that type.
        For Each exercise As USMeasureExercise In Items

            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

        Next

        SetAnswerLines()

        For Each exercise As USMeasureExercise In Items

            exercise.CalculateDimensions()

        Next

        For Each exercise As USMeasureExercise In Items

            If maxWidth < exercise.OuterWidth Then
                maxWidth = exercise.OuterWidth
            End If

        Next

        For Each exercise As USMeasureExercise In Items

            exercise.MaxWidth = maxWidth

        Next

    End Sub

    ''' <summary>
    ''' Two passes: the first finds the widest answer label, and the second gives every exercise
    ''' that width plus the answer-line options from Appearance. Labels 40, 65 and 50 wide give all
    ''' three a line width of 65.
    ''' </summary>
    Public Sub SetAnswerLines()

        Dim labelWidth As Integer
        Dim answerLabelWidth As Integer

        For Each exercise As Exercise In Items

            answerLabelWidth = exercise.AcquireAnswerLabelWidth()
            If labelWidth < answerLabelWidth Then labelWidth = answerLabelWidth

        Next

        For Each exercise As Exercise In Items

            exercise.AnswerLineWidth = labelWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)

        Next

    End Sub

    ''' <summary>
    ''' Reorders ValueSets by a scrambled index list, then rebuilds Items from the reordered sets so
    ''' that each ExerciseIndex matches its new position. The sets are cloned into the new order
    ''' before ValueSets is cleared, so clearing does not lose them. Structures are rebuilt here,
    ''' but the layout pass in RefreshStructure is not run.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim sortedValueSets As New TCollection(Of USMeasureValueSet)
        Dim sortedItems As New ItemCollection

        ' Entry i names which old position moves to position i. With three sets and the list 2, 0,
        ' 1, the old third set becomes the first.
        Dim sortedNumbers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            sortedValueSets.Add(CType(ValueSets(sortedNumbers(i)).Clone, USMeasureValueSet))
            sortedItems.Add(CType(Items(sortedNumbers(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each sortedValueSet As USMeasureValueSet In sortedValueSets
            ValueSets.Add(CType(sortedValueSet.Clone, USMeasureValueSet))
        Next

        ' Recreating the exercises from the new order keeps ExerciseIndex, and therefore
        ' answer-bank slots, in line with the shuffled positions.
        CreateExercises()
        CreateStructure()

    End Sub

#Region "Input/Output"

    ''' <summary>
    ''' Writes the element named by ElementName containing the General properties, the base content,
    ''' a Measures block with one child per category and a ValueSets block with one child per set.
    ''' ReadElement reads the Measures children back by position, so categories must be written in
    ''' Measures order, which For Each keeps.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Measures", "http://www.zallalor.com")

        For Each category As MeasuresCategory In Measures

            writer = category.WriteXml(writer)

        Next

        writer.WriteEndElement()

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each vs As USMeasureValueSet In ValueSets

            writer = vs.WriteXml(writer)

        Next

        writer.WriteEndElement()
        ' The first end tag closes ValueSets; this one closes the set's own element opened at the
        ' top.
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only settings: the General properties, the base options and the unit selection, with
    ''' no generated values. Nothing wraps them here; they go into whatever element the caller has
    ''' open.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        writer.WriteStartElement("Measures", "http://www.zallalor.com")

        For Each category As MeasuresCategory In Measures

            writer = category.WriteXml(writer)

        Next

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Reads back what WriteElement writes, in the same order: properties, base content, Measures,
    ''' then ValueSets. A null iterator leaves the set untouched. Categories are matched by
    ''' position, and each ValueSets child becomes a new set added to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        Dim variableIterator As XPathNodeIterator
        Dim valueSetIterator As XPathNodeIterator
        Dim valueIterator As XPathNodeIterator
        Dim valueSet As USMeasureValueSet

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Selecting with matchSelf True and then calling MoveNext positions the iterator on
            ' the first Measures element before Current is read.
            variableIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
            variableIterator.MoveNext()

            variableIterator = variableIterator.Current.SelectChildren(XPathNodeType.Element)

            If variableIterator.Count > 0 Then

                For Each category As MeasuresCategory In Measures

                    ' The iterator advances once per category, so the n-th saved child is read
                    ' into the n-th category of Measures.
                    variableIterator.MoveNext()
                    category.ReadXml(variableIterator)

                Next

            End If

            valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()

            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext()

                    ' Each child element's own children are handed to a fresh value set, which
                    ' parses them with ReadXml.
                    valueSet = New USMeasureValueSet
                    valueIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueIterator)
                    ValueSets.Add(valueSet)

                Loop
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirror of WriteOptions: restores properties, base options and the unit selection, matching
    ''' categories by position, and leaves ValueSets alone.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        Dim variableIterator As XPathNodeIterator

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

            variableIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
            variableIterator.MoveNext()

            variableIterator = variableIterator.Current.SelectChildren(XPathNodeType.Element)

            If variableIterator.Count > 0 Then

                For Each category As MeasuresCategory In Measures

                    variableIterator.MoveNext()
                    category.ReadXml(variableIterator)

                Next

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Opens the editor of a single exercise. When the edit is accepted, the answer-bank entry at
    ''' that exercise's ExerciseIndex is replaced with its new formatted solution, and True is
    ''' returned. Null items, other item types and cancelled edits return False and change nothing.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item IsNot Nothing Then

            If item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim exercise As USMeasureExercise = TryCast(item, USMeasureExercise)

                If exercise IsNot Nothing Then

                    If exercise.Edit() = True Then

                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())

                        Return True

                    End If

                End If

            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Shows the unit selector for Measures. On OK, category checks, expansion and unit checks are
    ''' copied back by index, so the tree must list categories and units in Measures order; then the
    ''' whole set is regenerated, replacing the current values. Any other result leaves Measures
    ''' unchanged and returns False. Using disposes the dialog on both paths.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean

        Using selector As New USMeasuresSelector(Measures)
        Dim result As DialogResult = selector.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then

            For i As Integer = 0 To selector.TreeView1.Nodes.Count - 1

                Dim cn As TreeNode = selector.TreeView1.Nodes(i)

                Measures(i).Checked = cn.Checked
                Measures(i).IsExpanded = cn.IsExpanded

                For j As Integer = 0 To cn.Nodes.Count - 1

                    Dim bn As TreeNode = cn.Nodes(j)
                    Measures(i).Units(j).Checked = bn.Checked

                Next

            Next

            ' Regenerating replaces every existing value, including hand-edited ones, because
            ' GenerateNewData clears ValueSets.
            ExerciseSetGenerate()

            Return True

        End If

        Return False
        End Using

    End Function

    ''' <summary>
    ''' MemberwiseClone copies field references, so the copy is then given its own cloned ValueSets
    ''' collection; regenerating or shuffling one set then does not change the other's value sets.
    ''' The partial copy is passed to the Clone overload that takes a set, and its result is
    ''' returned.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exerciseSet As USMeasure = DirectCast(MemberwiseClone(), USMeasure)

        exerciseSet._valueSets = CType(ValueSets.Clone, TCollection(Of USMeasureValueSet))

        exerciseSet = CType(Clone(exerciseSet), USMeasure)

        Return exerciseSet

    End Function

#End Region

End Class
