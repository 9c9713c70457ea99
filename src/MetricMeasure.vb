' Builds worksheets of metric conversion exercises (length, mass and capacity) and keeps their
' settings, generated values and layout in step. Generation runs ExerciseSetGenerate: it applies
' the litre symbol case, then draws random values and unit pairs into ValueSets, computes
' solutions, and rebuilds Items and their structure from ValueSets. ValueSets is the data that
' gets saved, and Items are always rebuilt from it, by generation, by SetupAfterOpen after loading
' and by Shuffle. Measures holds which categories and units are checked, is edited through a tree
' dialog, and is written and read by position, so its category and unit order must stay fixed.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class MetricMeasure
    Inherits DocData.ExerciseSet

#Region "Declarations"
    ''' <summary>
    ''' One value set per exercise; Items is rebuilt from this list, so it is the data that Shuffle
    ''' and the XML methods work on.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MetricMeasureValueSet)
    Private _selectMeasures As String = String.Empty
    ''' <summary>
    ''' Filled once by LoadMeasures in the order Length, Mass, Capacity; ChangeLitreFormat,
    ''' EditElement1 and ReadElement all reach categories and units by index, so that order is
    ''' relied on.
    ''' </summary>
    Private _measures As New MyCollections.TCollection(Of MetricMeasuresCategory)
    ''' <summary>
    ''' Defaults of 10 to 99 give two-digit starting values before any decimal scaling.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    ''' <summary>
    ''' Kept as a string because it is handed to Utilities.AcquireDecimalMultipliers rather than
    ''' used as a count directly.
    ''' </summary>
    Private _decimals As String = CStr(0)
    Private _round As Boolean = False
    Private _conversionDirection As MetricConversionDirectionEnumeration = MetricConversionDirectionEnumeration.Mixed
    Private _showAnswerUnits As Boolean = True
    Private _literFormat As MetricLiterFormatEnumeration = MetricLiterFormatEnumeration.Uppercase
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Only a getter; callers change the list's contents, not the list itself.
    ''' </summary>
    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of MetricMeasureValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    <System.ComponentModel.TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property SelectMeasures As String
        Get
            Return _selectMeasures
        End Get
        Set(value As String)
            value = String.Empty
            _selectMeasures = value
        End Set
    End Property
    ''' <summary>
    ''' Only a getter; EditElement1 and ReadElement change the checked state of the categories and
    ''' units inside it.
    ''' </summary>
    Public ReadOnly Property Measures As MyCollections.TCollection(Of MetricMeasuresCategory)
        Get
            Return _measures
        End Get
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999L)>
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999L)>
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Small to Large", "Small to Largest", "Large to Small", "Large to Smallest", "Mixed")>
    Public Property ConversionDirection() As MetricConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(value As MetricConversionDirectionEnumeration)
            _conversionDirection = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property ShowAnswerUnits() As Boolean
        Get
            Return _showAnswerUnits
        End Get
        Set(ByVal value As Boolean)
            _showAnswerUnits = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Lowercase", "Uppercase")>
    Public Property LiterFormat() As MetricLiterFormatEnumeration
        Get
            Return _literFormat
        End Get
        Set(ByVal value As MetricLiterFormatEnumeration)
            _literFormat = value
        End Set
    End Property
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Appends this set's options to the grid between the shared entries from GetInitialProperties
    ''' and GetFinalProperties. Every entry is tagged ExerciseSetGenerate except Show Answer Unit
    ''' Symbols, which is tagged Refresh; that matches the code, because ShowAnswerUnits is read
    ''' only in RefreshStructure while every other option feeds generation.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim initial As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim current As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        initial = GetInitialProperties(propGrid)

        current = propGrid.AppendProperty(initial, 12, "Units of Measure", Me, "SelectMeasures", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        current.Property.ImageIndex = 0
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Selects the active metric units."

        ' Formats both limits with the current culture's group separators, so in an English
        ' culture the text reads "1 to 9,999,999", matching the validator bounds on RangeHigh and
        ' RangeLow.
        Dim ValidRange As String = CLng(1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) _
            & " to " & CLng(9999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        current = propGrid.AppendProperty(initial, 1, "Range High", Me, "RangeHigh", "")
        current.Property.Comment = "Sets the high end of the value range. Valid values: " & ValidRange
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendProperty(initial, 1, "Range Low", Me, "RangeLow", "")
        current.Property.Comment = "Sets the low end of the value range. Valid values: " & ValidRange
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendProperty(initial, 3, "Distribution", Me, "Distribution", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Makes the row as tall as the number of displayed choices so each radio option gets its
        ' own line; for Distribution that is the two labels Normal and Balanced.
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
        current.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendProperty(initial, 8001, "Decimals", Me, "Decimals", "")
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the number of decimal places in each number."

        current = propGrid.AppendProperty(initial, 2, "Round", Me, "Round", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        current.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendProperty(initial, 3, "Conversion Direction", Me, "ConversionDirection", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Five displayed labels on ConversionDirection give this row five lines.
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the direction of the conversion."

        current = propGrid.AppendProperty(initial, 2, "Show Answer Unit Symbols", Me, "ShowAnswerUnits", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        current.Property.Comment = "Determines whether the unit symbols are shown for the answers."
        current.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        current = propGrid.AppendProperty(initial, 3, "Liter Symbol Format", Me, "LiterFormat", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the case of the symbol for liter."

        Me.GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' ElementName becomes the XML element name used by WriteElement, and LoadMeasures must run
    ''' here so Measures is populated before any generation, dialog or XML read touches it by index.
    ''' </summary>
    Public Sub New()
        ElementName = "MetricMeasure"
        Name = "Metric Weights and Measures"

        Instructions.Text = "Convert the given measures to new units."
        HasAnswerBank = True

        LoadMeasures()
    End Sub

    ''' <summary>
    ''' Units are added smallest first within each category, and GetUnitPair depends on that order:
    ''' a later position means a larger unit. Level counts powers of ten from the smallest unit, so
    ''' the tonne jumps from 6 to 9 (a tonne is 10^9 milligrams). Only the Length category, with its
    ''' mm and cm units, starts checked.
    ''' </summary>
    Private Sub LoadMeasures()
        Dim category As New MetricMeasuresCategory
        category.Name = "Length"
        category.Checked = True

        Dim unit As New MetricMeasuresUnit
        unit.Name = "mm (millimetre)"
        unit.Abbreviation = "mm"
        unit.Checked = True
        unit.Level = 0
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "cm (centimetre)"
        unit.Abbreviation = "cm"
        unit.Checked = True
        unit.Level = 1
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "dm (decimetre)"
        unit.Abbreviation = "dm"
        unit.Level = 2
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "m (metre)"
        unit.Abbreviation = "m"
        unit.Level = 3
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "dam (decametre)"
        unit.Abbreviation = "dam"
        unit.Level = 4
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "hm (hectometre)"
        unit.Abbreviation = "hm"
        unit.Level = 5
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "km (kilometre)"
        unit.Abbreviation = "km"
        unit.Level = 6
        category.Units.Add(unit)

        ' Length is index 0 of Measures; Mass follows at 1 and Capacity at 2.
        Me.Measures.Add(category)

        category = New MetricMeasuresCategory
        category.Name = "Mass"

        unit = New MetricMeasuresUnit
        unit.Name = "mg (milligram)"
        unit.Abbreviation = "mg"
        unit.Level = 0
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "cg (centigram)"
        unit.Abbreviation = "cg"
        unit.Level = 1
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "dg (decigram)"
        unit.Abbreviation = "dg"
        unit.Level = 2
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "g (gram)"
        unit.Abbreviation = "g"
        unit.Level = 3
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "dag (decagram)"
        unit.Abbreviation = "dag"
        unit.Level = 4
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "hg (hectogram)"
        unit.Abbreviation = "hg"
        unit.Level = 5
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "kg (kilogram)"
        unit.Abbreviation = "kg"
        unit.Level = 6
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        ' The tonne has no 7 or 8 level between it and kg, because there are no named metric mass
        ' units for those powers.
        unit.Name = "t (tonne)"
        unit.Abbreviation = "t"
        unit.Level = 9
        category.Units.Add(unit)

        Me.Measures.Add(category)

        category = New MetricMeasuresCategory
        category.Name = "Capacity"

        unit = New MetricMeasuresUnit
        unit.Name = "mL (millilitre)"
        unit.Abbreviation = "mL"
        unit.Level = 0
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "cL (centilitre)"
        unit.Abbreviation = "cL"
        unit.Level = 1
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "dL (decilitre)"
        unit.Abbreviation = "dL"
        unit.Level = 2
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "L (litre)"
        unit.Abbreviation = "L"
        unit.Level = 3
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "daL (decalitre)"
        unit.Abbreviation = "daL"
        unit.Level = 4
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "hL (hectolitre)"
        unit.Abbreviation = "hL"
        unit.Level = 5
        category.Units.Add(unit)

        unit = New MetricMeasuresUnit
        unit.Name = "kL (kilolitre)"
        unit.Abbreviation = "kL"
        unit.Level = 6
        category.Units.Add(unit)

        ' Capacity is added last, which puts it at index 2, the index ChangeLitreFormat reads.
        Me.Measures.Add(category)
    End Sub

    ''' <summary>
    ''' ChangeLitreFormat runs first so the abbreviations copied into new unit pairs already use the
    ''' chosen litre case. Solutions are computed before CreateExercises, so each exercise is built
    ''' from a value set that already holds its answer.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ChangeLitreFormat()

        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Used after loading from a file: value sets come from ReadElement, so only their formatted
    ''' text is rebuilt here instead of generating new data, and RefreshStructure then applies the
    ''' current fonts, colours and ShowAnswerUnits.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetFormattedValues()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first and RefreshStructure after it, so the layout is recomputed from
    ''' the current appearance settings without new data.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises entries. For each one it draws a value, optionally
    ''' rounds it, scales it by a random multiplier from the Decimals table and pairs it with a
    ''' random unit pair, retrying while the result matches an earlier entry.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Long = RangeLow
        Dim high As Long = RangeHigh
        Dim index As Integer
        Dim value As Long
        Dim newValue As Decimal
        Dim match As Boolean

        'Set decimal values
        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        'set unit pairs
        Dim unitPairs As MyCollections.TCollection(Of MetricUnitPair) = GetUnitPairs()

        'check min value
        low = Utilities.CheckMinValue(low, high)

        'set ranges
        Dim ranges As MyCollections.TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

        'clear existing data
        ValueSets.Clear()
        ' Reset with ValueSets so it only counts duplicates forced into this generation.
        DuplicateCount = 0

        Dim unitPair As MetricUnitPair

        Dim x As Integer
        Dim newValueSet As MetricMeasureValueSet
        For x = 0 To NumberOfExercises - 1
            ' Counts attempts for the current exercise, so the retry cap applies to each exercise
            ' separately.
            index = 0

            Do
                value = Utilities.GetRandomLong(low, high, Distribution, ranges)
                If Round Then value = Utilities.RoundToHighestValue(value)
                ' The rounding happens on the whole number before scaling, so Round and Decimals
                ' combine; for example, 289 rounds to 200, which a multiplier of 0.1 turns into
                ' 20.
                newValue = value * decimalMultipliers(Utilities.GetRandomCounter100())

                'get pair
                unitPair = unitPairs(Utilities.GetRandomCounter100())

                'check for duplicates
                For y As Integer = 0 To x - 1
                    ' When x is 0 this loop does not run and match keeps its initial False, so the
                    ' first exercise is always accepted; for later exercises the loop always sets
                    ' match before the test below.
                    If (newValue = ValueSets(y).OriginalUnit.Value) And
                        (unitPair.OriginalUnit.Abbreviation = ValueSets(y).OriginalUnit.Abbreviation) And
                        (unitPair.ConvertedUnit.Abbreviation = ValueSets(y).ConvertedUnit.Abbreviation) Then
                        match = True
                        Exit For
                    Else
                        match = False
                    End If
                Next

                If Not match Then
                    newValueSet = New MetricMeasureValueSet
                    newValueSet.OriginalUnit.Value = newValue
                    newValueSet.OriginalUnit.Abbreviation = unitPair.OriginalUnit.Abbreviation
                    newValueSet.OriginalUnit.Level = unitPair.OriginalUnit.Level
                    newValueSet.ConvertedUnit.Abbreviation = unitPair.ConvertedUnit.Abbreviation
                    newValueSet.ConvertedUnit.Level = unitPair.ConvertedUnit.Level
                    ValueSets.Add(newValueSet)
                    Exit Do

                Else
                    ' On the attempt with index 1000, the 1001st, a still-duplicated draw is added
                    ' anyway and counted, so each exercise adds exactly one value set and the Do
                    ' loop always ends.
                    If index = 1000 Then
                        newValueSet = New MetricMeasureValueSet
                        newValueSet.OriginalUnit.Value = newValue
                        newValueSet.OriginalUnit.Abbreviation = unitPair.OriginalUnit.Abbreviation
                        newValueSet.OriginalUnit.Level = unitPair.OriginalUnit.Level
                        newValueSet.ConvertedUnit.Abbreviation = unitPair.ConvertedUnit.Abbreviation
                        newValueSet.ConvertedUnit.Level = unitPair.ConvertedUnit.Level
                        ValueSets.Add(newValueSet)
                        DuplicateCount += 1
                    End If
                End If

                index += 1
                If index > 1000 Then Exit Do
            Loop

        Next

        ' ShowDuplicates is only ever set to True here, never cleared.
        If DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

#Region "Other Procedures"
    ''' <summary>
    ''' Returns the list of unit pairs that GenerateNewData samples from, normally 100 entries. Each
    ''' entry picks its own direction and a random category, skipping categories with no selected
    ''' units.
    ''' </summary>
    Private Function GetUnitPairs() As MyCollections.TCollection(Of MetricUnitPair)
        Dim unitPairs As New MyCollections.TCollection(Of MetricUnitPair)
        Dim unitPair As MetricUnitPair
        Dim y As Integer
        'Original unit includes the unit abbreviation and the original number including its unit level.
        'Converted unit includes the unit abbreviation and the corresponding level value.

        'get selected units
        Dim lengthUnits As MyCollections.TCollection(Of MetricMeasuresUnit) = Nothing
        Dim massUnits As MyCollections.TCollection(Of MetricMeasuresUnit) = Nothing
        Dim capacityUnits As MyCollections.TCollection(Of MetricMeasuresUnit) = Nothing

        'load units
        lengthUnits = GetSelectedUnits(MetricCategoryEnumeration.Length)
        massUnits = GetSelectedUnits(MetricCategoryEnumeration.Mass)
        capacityUnits = GetSelectedUnits(MetricCategoryEnumeration.Capacity)

        ' With nothing selected in any category, 100 identical empty pairs are returned, so
        ' generation still produces exercises, with blank unit abbreviations.
        If (lengthUnits.Count = 0) And (massUnits.Count = 0) And (capacityUnits.Count = 0) Then
            'If no units are selected empty unit pairs are used
            For y = 0 To 99
                unitPair = New MetricUnitPair()
                unitPair = GetEmptyUnitPair()
                unitPairs.Add(unitPair)
            Next
            Return unitPairs
        End If

        Dim x As Integer = 0
        Dim direction As Integer
        ' The variable y is still 0 here because the loop above runs only when this branch is
        ' skipped; it counts pairs added, while x counts tries.
        Do While y < 100
            'determine direction
            Select Case ConversionDirection
                Case MetricConversionDirectionEnumeration.SmallToLarge
                    direction = 0
                Case MetricConversionDirectionEnumeration.SmallToLargest
                    direction = 1
                Case MetricConversionDirectionEnumeration.LargeToSmall
                    direction = 2
                Case MetricConversionDirectionEnumeration.LargeToSmallest
                    direction = 3
                ' Mixed flips a coin for each pair between small-to-large and large-to-small; the
                ' "largest" and "smallest" forms are used only when chosen directly.
                Case MetricConversionDirectionEnumeration.Mixed
                    If MyRandom.Next(2) = 0 Then
                        direction = 0
                    Else
                        direction = 2
                    End If
            End Select

            unitPair = New MetricUnitPair()

            'get category
            Select Case MyRandom.Next(3)
                Case 0
                    If lengthUnits IsNot Nothing Then
                        If lengthUnits.Count > 0 Then
                            unitPair = New MetricUnitPair()
                            unitPair = GetUnitPair(direction, lengthUnits)
                            unitPairs.Add(unitPair)
                            y += 1
                        End If
                    End If
                Case 1
                    If massUnits IsNot Nothing Then
                        If massUnits.Count > 0 Then
                            unitPair = New MetricUnitPair()
                            unitPair = GetUnitPair(direction, massUnits)
                            unitPairs.Add(unitPair)
                            y += 1
                        End If
                    End If
                Case 2
                    If capacityUnits IsNot Nothing Then
                        If capacityUnits.Count > 0 Then
                            unitPair = New MetricUnitPair()
                            unitPair = GetUnitPair(direction, capacityUnits)
                            unitPairs.Add(unitPair)
                            y += 1
                        End If
                    End If
            End Select

            x += 1
            ' Caps the loop at 10,000 tries; with at least one non-empty category, a third of
            ' tries succeed on average, so 100 pairs are normally reached well before the cap.
            If x = 10000 Then
                Exit Do
            End If
        Loop

        Return unitPairs
    End Function

    ''' <summary>
    ''' Matches categories by comparing their Name with the enumeration member's name, so "Length",
    ''' "Mass" and "Capacity" must equal the MetricCategoryEnumeration names. A category that is
    ''' unchecked contributes nothing, even if its units are checked. The copies carry only
    ''' Abbreviation and Level and keep the smallest-first order.
    ''' </summary>
    Private Function GetSelectedUnits(ByVal categoryName As MetricCategoryEnumeration) As MyCollections.TCollection(Of MetricMeasuresUnit)
        Dim units As New MyCollections.TCollection(Of MetricMeasuresUnit)
        Dim unitTemp As MetricMeasuresUnit

        'get units
        For Each category As MetricMeasuresCategory In Measures
            If category.Name = categoryName.ToString Then
                If category.Checked Then
                    For Each unit As MetricMeasuresUnit In category.Units
                        If unit.Checked Then
                            unitTemp = New MetricMeasuresUnit
                            unitTemp.Abbreviation = unit.Abbreviation
                            unitTemp.Level = unit.Level
                            units.Add(unitTemp)
                        End If
                    Next
                End If

            End If
        Next
        Return units
    End Function

    ''' <summary>
    ''' Callers pass at least one unit. The direction codes are 0 small to large, 1 small to
    ''' largest, 2 large to small and 3 largest to small, and later list positions are larger units.
    ''' With one unit both sides are the same, so the conversion is trivial; with two, the pair is
    ''' fixed for each direction.
    ''' </summary>
    Private Function GetUnitPair(ByVal direction As Integer, ByVal units As MyCollections.TCollection(Of MetricMeasuresUnit)) As MetricUnitPair
        Dim x As Integer
        Dim y As Integer
        Dim unitPair As New MetricUnitPair

        Select Case direction
            Case 0 'small to large
                Select Case units.Count
                    Case 1
                        'first and last units are the same
                        unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                        unitPair.OriginalUnit.Level = units(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units(0).Level

                    Case 2
                        'first and last units are different but only 2 are available
                        unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                        unitPair.OriginalUnit.Level = units(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units(1).Abbreviation
                        unitPair.ConvertedUnit.Level = units(1).Level
                    Case Else
                        'select from more than 2 units - different units
                        'set first number to anything from the first level to the 2nd last level
                        'set second number to anything from the first number level to the last level
                        x = MyRandom.Next(units.Count - 1) 'first number
                        unitPair.OriginalUnit.Abbreviation = units(x).Abbreviation
                        unitPair.OriginalUnit.Level = units(x).Level
                        y = MyRandom.Next(x + 1, units.Count) 'second number
                        unitPair.ConvertedUnit.Abbreviation = units(y).Abbreviation
                        unitPair.ConvertedUnit.Level = units(y).Level

                End Select

            Case 1 'small to largest
                Select Case units.Count
                    Case 1
                        'first and last units are the same
                        unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                        unitPair.OriginalUnit.Level = units(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units(0).Level

                    Case 2
                        'first and last units are different but only 2 are available
                        unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                        unitPair.OriginalUnit.Level = units(0).Level
                        unitPair.ConvertedUnit.Abbreviation = units(1).Abbreviation
                        unitPair.ConvertedUnit.Level = units(1).Level
                    Case Else
                        'set first unit to anything from the first level to the 2nd last level
                        'set the second to the last unit
                        x = MyRandom.Next(units.Count - 1) 'first number
                        unitPair.OriginalUnit.Abbreviation = units(x).Abbreviation
                        unitPair.OriginalUnit.Level = units(x).Level
                        ' The converted unit is always the largest selected unit; with mm, cm, dm
                        ' and m selected, the target is always m and the source is mm, cm or dm.
                        y = units.Count - 1
                        unitPair.ConvertedUnit.Abbreviation = units(y).Abbreviation
                        unitPair.ConvertedUnit.Level = units(y).Level

                End Select

            Case 2 'large to small

                Select Case units.Count
                    Case 1
                        'first and last units are the same
                        unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units(0).Level
                        unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                        unitPair.OriginalUnit.Level = units(0).Level

                    Case 2
                        'first and last units are different but only 2 are available
                        unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units(0).Level
                        unitPair.OriginalUnit.Abbreviation = units(1).Abbreviation
                        unitPair.OriginalUnit.Level = units(1).Level
                    Case Else
                        'determine first and last unit levels
                        x = MyRandom.Next(units.Count - 1) 'first number
                        unitPair.ConvertedUnit.Abbreviation = units(x).Abbreviation
                        unitPair.ConvertedUnit.Level = units(x).Level
                        y = MyRandom.Next(x + 1, units.Count) 'second number
                        unitPair.OriginalUnit.Abbreviation = units(y).Abbreviation
                        unitPair.OriginalUnit.Level = units(y).Level
                End Select

            Case 3 'largest to small
                Select Case units.Count
                    Case 1
                        'first and last units are the same
                        unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units(0).Level
                        unitPair.OriginalUnit.Abbreviation = units(0).Abbreviation
                        unitPair.OriginalUnit.Level = units(0).Level

                    Case 2
                        'first and last units are different but only 2 are available
                        unitPair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                        unitPair.ConvertedUnit.Level = units(0).Level
                        unitPair.OriginalUnit.Abbreviation = units(1).Abbreviation
                        unitPair.OriginalUnit.Level = units(1).Level
                    Case Else
                        'determine first and last unit levels
                        'collect any two
                        x = 0 'first number
                        unitPair.ConvertedUnit.Abbreviation = units(x).Abbreviation
                        unitPair.ConvertedUnit.Level = units(x).Level
                        y = MyRandom.Next(x + 1, units.Count) 'second number
                        unitPair.OriginalUnit.Abbreviation = units(y).Abbreviation
                        unitPair.OriginalUnit.Level = units(y).Level
                End Select

        End Select

        Return unitPair

    End Function

    ''' <summary>
    ''' Uses level 1 on both sides, so the original and converted levels are equal, as in the
    ''' single-unit cases of GetUnitPair.
    ''' </summary>
    Private Shared Function GetEmptyUnitPair() As MetricUnitPair
        Dim unitPair As New MetricUnitPair
        unitPair.OriginalUnit.Abbreviation = String.Empty
        unitPair.OriginalUnit.Level = 1
        unitPair.ConvertedUnit.Abbreviation = String.Empty
        unitPair.ConvertedUnit.Level = 1
        Return unitPair
    End Function

    ''' <summary>
    ''' Each value set computes its own answer; this must follow GenerateNewData and precede
    ''' CreateExercises.
    ''' </summary>
    Private Sub SetSolutions()
        For Each item As MetricMeasureValueSet In ValueSets
            item.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Only reformats stored values; unlike SetSolutions it does not recompute answers, which is
    ''' why SetupAfterOpen uses it on loaded data.
    ''' </summary>
    Private Sub SetFormattedValues()
        For Each item As MetricMeasureValueSet In ValueSets
            item.FormatValues()
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Replaces all items with one exercise per value set, in list order, and ExerciseIndex records
    ''' that position, which EditItem later uses to address the answer bank.
    ''' </summary>
    Sub CreateExercises()
        Dim x As Integer
        Dim newExercise As MetricMeasureExercise

        Me.Items.Clear()
        For x = 0 To ValueSets.Count - 1
            newExercise = New MetricMeasureExercise(ValueSets.Item(x))
            newExercise.ExerciseIndex = x
            Me.Items.Add(newExercise)
        Next
    End Sub
    Sub CreateStructure()
        Dim item As Items.Exercise
        For Each item In Me.Items
            item.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formatting must run before the measuring passes. Answer line widths are made equal first,
    ''' each item's dimensions are then calculated, and finally every item gets the widest
    ''' OuterWidth so the exercises line up in columns.
    ''' </summary>
    Sub RefreshStructure()
        Dim item As MetricMeasureExercise
        Dim width As Integer

        For Each item In Me.Items
            item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ShowAnswerUnits)
            item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' All answer lines are given the width of the widest answer label before dimensions are
        ' calculated below.
        SetAnswerLines()

        For Each item In Me.Items
            item.CalculateDimensions()
        Next

        For Each item In Me.Items
            ' width starts at 0, so with no items nothing is assigned and the loop below does
            ' nothing.
            If width < item.OuterWidth Then width = item.OuterWidth
        Next

        For Each item In Me.Items
            item.MaxWidth = width
        Next
    End Sub

    ''' <summary>
    ''' Takes two passes: the first finds the widest answer label across all exercises, and the
    ''' second gives every exercise that width, so answer lines match even when units such as mm and
    ''' dam differ in length.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim x As Integer
        Dim width As Integer
        For Each item As Items.Exercise In Me.Items
            x = item.AcquireAnswerLabelWidth
            If x > width Then width = x
        Next

        For Each item As Items.Exercise In Me.Items
            item.AnswerLineWidth = width
            item.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    ''' <summary>
    ''' Rewrites the capacity units in place, using Measures index 2 and unit indexes 0 to 6 as
    ''' LoadMeasures laid them out. Only future generations pick up the new case, because value sets
    ''' hold their own copies of the abbreviations.
    ''' </summary>
    Private Sub ChangeLitreFormat()
        Dim category As MetricMeasuresCategory = Measures.Item(2)

        If LiterFormat = MetricLiterFormatEnumeration.Lowercase Then
            'lower case format
            category.Units.Item(0).Abbreviation = "ml"
            category.Units.Item(0).Name = "ml (millilitre)"
            category.Units.Item(1).Abbreviation = "cl"
            category.Units.Item(1).Name = "cl (centilitre)"
            category.Units.Item(2).Abbreviation = "dl"
            category.Units.Item(2).Name = "dl (decilitre)"
            category.Units.Item(3).Abbreviation = "l"
            category.Units.Item(3).Name = "l (litre)"
            category.Units.Item(4).Abbreviation = "dal"
            category.Units.Item(4).Name = "dal (decalitre)"
            category.Units.Item(5).Abbreviation = "hl"
            category.Units.Item(5).Name = "hl (hectolitre)"
            category.Units.Item(6).Abbreviation = "kl"
            category.Units.Item(6).Name = "kl (kilolitre)"
        Else
            'upper case format
            category.Units.Item(0).Abbreviation = "mL"
            category.Units.Item(0).Name = "mL (millilitre)"
            category.Units.Item(1).Abbreviation = "cL"
            category.Units.Item(1).Name = "cL (centilitre)"
            category.Units.Item(2).Abbreviation = "dL"
            category.Units.Item(2).Name = "dL (decilitre)"
            category.Units.Item(3).Abbreviation = "L"
            category.Units.Item(3).Name = "L (litre)"
            category.Units.Item(4).Abbreviation = "daL"
            category.Units.Item(4).Name = "daL (decalitre)"
            category.Units.Item(5).Abbreviation = "hL"
            category.Units.Item(5).Name = "hL (hectolitre)"
            category.Units.Item(6).Abbreviation = "kL"
            category.Units.Item(6).Name = "kL (kilolitre)"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ValueSets in a scrambled order from clones, then regenerates Items from them, so
    ''' exercise numbers and ExerciseIndex follow the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim valueSetClone As New MyCollections.TCollection(Of MetricMeasureValueSet)
        Dim exerciseClone As New Items.ItemCollection
        ' Returns a permutation of 0 to Count - 1, so each value set is taken exactly once.
        Dim number As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        Dim x As Integer
        'create clone values
        For x = 0 To ValueSets.Count - 1
            valueSetClone.Add(ValueSets.Item(number(x)).Clone())
            exerciseClone.Add(Items.Item(number(x)).Clone())
        Next

        'clear to regenerate
        ValueSets.Clear()
        Items.Clear()

        'get items
        For Each item As MetricMeasureValueSet In valueSetClone
            ' Added as clones of the clones, so the new list shares no value set objects with the
            ' old one.
            ValueSets.Add(item.Clone)
        Next
        CreateExercises()
        CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes one element holding the general properties, then the base class content, then every
    ''' category under Measures and every value set under ValueSets; ReadElement reads them back in
    ''' the same structure.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Measures", "http://www.zallalor.com")
        For Each catgeory As MetricMeasuresCategory In Me.Measures
            writer = catgeory.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As MetricMeasureValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes the settings only: the general properties, the base options and the unit selections,
    ''' without a wrapping element or any value sets, so saved options can be applied to a new set
    ''' without carrying its data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        writer.WriteStartElement("Measures", "http://www.zallalor.com")
        For Each catgeory As MetricMeasuresCategory In Me.Measures
            writer = catgeory.WriteXml(writer)
        Next
        writer.WriteEndElement()

        Return writer
    End Function
    ''' <summary>
    ''' Categories are read by position: each existing category takes the next child element of
    ''' Measures, so the saved order must match LoadMeasures. If Measures has no children, the
    ''' defaults stay. Value sets are appended to ValueSets without clearing it first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim iterator1 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
            iterator1.MoveNext()
            iterator1 = iterator1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iterator1.Count > 0 Then
                For Each catgeory As MetricMeasuresCategory In Me.Measures
                    iterator1.MoveNext()
                    catgeory.ReadMeasuresXml(iterator1)
                Next
            End If

            Dim iterator2 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iterator2.MoveNext()
            iterator2 = iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iterator2.Count > 0 Then
                Dim valueset As MetricMeasureValueSet
                Do While iterator2.MoveNext
                    valueset = New MetricMeasureValueSet
                    ' Each value set reads from its own element's children, not from the shared
                    ' iterator, so the outer loop moves exactly one value set per step.
                    valueset.ReadXml(iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element))
                    ValueSets.Add(valueset)
                Loop
            End If

        End If
    End Sub
    ''' <summary>
    ''' Mirrors ReadElement without the ValueSets section, matching what WriteOptions writes.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)

            Dim iterator1 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
            iterator1.MoveNext()
            iterator1 = iterator1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iterator1.Count > 0 Then
                For Each catgeory As MetricMeasuresCategory In Me.Measures
                    iterator1.MoveNext()
                    catgeory.ReadMeasuresXml(iterator1)
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the item is a MetricMeasureExercise and its own editor reports a
    ''' change. The answer bank entry at the exercise's index is then replaced with its new
    ''' formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As MetricMeasureExercise = TryCast(item, MetricMeasureExercise)
                If exercise Is Nothing = False Then
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' On OK, copies the tree's check states back by position: root node x maps to Measures(x) and
    ''' child y to that category's Units(y), so the dialog's tree must mirror Measures exactly. The
    ''' set is then regenerated with the new selection; on any other result nothing changes and
    ''' False is returned.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Using editor As New MetricMeasuresSelector(Measures)
        Dim result As Windows.Forms.DialogResult
        result = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then

            Dim parentNode As Windows.Forms.TreeNode
            Dim childNode As Windows.Forms.TreeNode
            Dim x As Integer
            Dim y As Integer

            For x = 0 To editor.TreeView1.Nodes.Count - 1
                parentNode = editor.TreeView1.Nodes.Item(x)
                ' Expansion state is kept too, so the dialog can reopen with the same nodes
                ' expanded.
                Measures.Item(x).Checked = parentNode.Checked
                Measures.Item(x).IsExpanded = parentNode.IsExpanded

                For y = 0 To parentNode.Nodes.Count - 1
                    childNode = parentNode.Nodes.Item(y)
                    Measures.Item(x).Units.Item(y).Checked = childNode.Checked
                Next
            Next

            ExerciseSetGenerate()

            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so _valueSets and _measures are given their own
        ' copies here. Without them, the clone and the original would share those lists.
        Dim item As MetricMeasure = DirectCast(Me.MemberwiseClone(), MetricMeasure)
        item._valueSets = DirectCast(Me.ValueSets.Clone(), MyCollections.TCollection(Of MetricMeasureValueSet))
        ' The categories and units are not cloneable, so each one is copied by hand.
        item._measures = New MyCollections.TCollection(Of MetricMeasuresCategory)
        For Each category As MetricMeasuresCategory In Me.Measures
            ' Expansion state is copied along with the selection so the clone's dialog opens the
            ' same way.
            Dim categoryCopy As New MetricMeasuresCategory With {.Name = category.Name, .Checked = category.Checked, .IsExpanded = category.IsExpanded}
            For Each unit As MetricMeasuresUnit In category.Units
                categoryCopy.Units.Add(New MetricMeasuresUnit With {.Name = unit.Name, .Abbreviation = unit.Abbreviation, .Checked = unit.Checked, .Level = unit.Level, .Value = unit.Value})
            Next
            item._measures.Add(categoryCopy)
        Next
        item = DirectCast(Clone(item), MetricMeasure)
        Return item
    End Function

#End Region

End Class
