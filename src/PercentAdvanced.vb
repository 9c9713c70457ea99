' Builds worksheet exercises that ask for a percent of a number, with one of the three values
' (percent, number or answer) hidden. GenerateNewData fills ValueSets with number/percent pairs
' and tries to keep them unique. SetSolutions and SetHiddenValues then stamp each set with its
' answer and its hidden part. CreateExercises turns each set into one exercise whose ExerciseIndex
' equals its position, and RefreshStructure formats, aligns and sizes those exercises. Settings
' are saved and read as XML together with the value sets, and opening a file rebuilds the
' exercises from the stored sets instead of drawing new numbers.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class PercentAdvanced
    Inherits ExerciseSet

#Region " Fields "

    'Main Properties
    Private _hiddenValue As PercentAdvancedHiddenValueType = PercentAdvancedHiddenValueType.Answer
    ''' <summary>
    ''' Copied onto every value set by SetSolutions, so a change only needs ExerciseSetUpdate and
    ''' not new numbers.
    ''' </summary>
    Private _hiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line

    'Value Sets
    Private _valueSets As New TCollection(Of PercentAdvancedValueSet)

    'Percent Properties
    Private _percents As String = 10
    ''' <summary>
    ''' Bounds for the whole-number percents drawn by AcquirePercentValues; the grid validator
    ''' limits each one to 0 through 9999.
    ''' </summary>
    Private _percentRangeHigh As Integer = 100
    Private _percentRangeLow As Integer = 10
    ''' <summary>
    ''' Kept as a string and handed to Utilities.AcquireDecimalMultipliers, which turns it into the
    ''' multipliers that scale each drawn percent.
    ''' </summary>
    Private _percentDecimals As String = 0

    'Number Properties
    Private _rangeHigh As Integer = 999
    ''' <summary>
    ''' Widened to Long in GenerateNewData and passed through Utilities.CheckMinValue against the
    ''' high bound before any number is drawn.
    ''' </summary>
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Shared by both draws: it shapes the numbers in GenerateNewData and also the percent pool in
    ''' AcquirePercentValues.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Same string format as _percentDecimals, but it scales the numbers. It is ignored when
    ''' _currency is set.
    ''' </summary>
    Private _decimals As String = 0
    ''' <summary>
    ''' Applied to the raw drawn integer before any decimal or currency scaling.
    ''' </summary>
    Private _round As Boolean
    ''' <summary>
    ''' When set, each number is divided by 100 instead of using the Decimals multipliers, and the
    ''' flag is also passed to each value set before its solution is calculated.
    ''' </summary>
    Private _currency As Boolean

#End Region

#Region " Properties "

    '******* Main Properties *******

    <System.ComponentModel.Browsable(True)>
<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Percent", "Number", "Answer", "Random"})>
    Public Property HiddenValue() As PercentAdvancedHiddenValueType
        Get
            Return _hiddenValue
        End Get
        Set(value As PercentAdvancedHiddenValueType)
            _hiddenValue = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Line", "Box", "Blank"})>
    Public Property HiddenValueStyle() As HiddenValueDisplayStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(value As HiddenValueDisplayStyleEnumeration)
            _hiddenValueStyle = value
        End Set
    End Property

    '******* Value Sets *******

    Public ReadOnly Property ValueSets() As TCollection(Of PercentAdvancedValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    '******* Percent Properties *******

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorPercent), GetType(System.Drawing.Design.UITypeEditor))>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property Percents() As String
        Get
            Return _percents
        End Get
        Set(value As String)
            _percents = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)>
    Public Property PercentRangeHigh() As Integer
        Get
            Return _percentRangeHigh
        End Get
        Set(value As Integer)
            _percentRangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)>
    Public Property PercentRangeLow() As Integer
        Get
            Return _percentRangeLow
        End Get
        Set(value As Integer)
            _percentRangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property PercentDecimals() As String
        Get
            Return _percentDecimals
        End Get
        Set(value As String)
            _percentDecimals = value
        End Set
    End Property

    '******* Number Properties *******

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999999999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999999999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(value As Boolean)
            _round = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(value As Boolean)
            _currency = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Fills the property grid with this set's options under the shared initial and final groups.
    ''' Each option is bound by property name, so renaming a property here without renaming its
    ''' string breaks the binding.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim catEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Initial
        propEnum = GetInitialProperties(propGrid)

        'Main Properties
        catEnum = propGrid.AppendProperty(propEnum, 1, "Hidden Value", Me, "HiddenValue", "")
        ' The "list" feel shows the values named in the PropertyValueDisplayedAs attribute on the
        ' property.
        catEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        catEnum.Property.Comment = "Sets the hidden values in the questions."
        ' Only the two hidden-value options carry the ExerciseSetUpdate tag, whose name matches
        ' the override that reapplies solutions and hidden values without drawing new numbers.
        ' Every other option here carries ExerciseSetGenerate.
        catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        catEnum = propGrid.AppendProperty(propEnum, 1, "Hidden Value Style", Me, "HiddenValueStyle", "")
        catEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        catEnum.Property.Comment = "Sets the display style of the hidden values."
        catEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        'Percent Properties
        Dim validValues As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim valueEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        catEnum = propGrid.AppendSubCategory(propEnum, 1, "Percent")
        valueEnum = propGrid.AppendProperty(catEnum, 1, "Range High", Me, "PercentRangeHigh", "")
        ' validValues is formatted with "N0" in the current culture, so 9999 shows as "9,999"
        ' under an English culture. The range matches the 0 to 9999 validator on the property.
        valueEnum.Property.Comment = "Sets the high end of the percent value range. Valid values: " & validValues
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum = propGrid.AppendProperty(catEnum, 1, "Range Low", Me, "PercentRangeLow", "")
        valueEnum.Property.Comment = "Sets the low end of the percent value range. Valid values: " & validValues
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum = propGrid.AppendProperty(catEnum, 1, "Decimals", Me, "PercentDecimals", "")
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum.Property.Comment = "Sets the number of decimal places in the percent value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

        'Number Properties
        validValues = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        catEnum = propGrid.AppendSubCategory(propEnum, 1, "Number")
        valueEnum = propGrid.AppendProperty(catEnum, 1, "Range High", Me, "RangeHigh", "")
        valueEnum.Property.Comment = "Sets the high end of the number value range. Valid values: " & validValues
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum = propGrid.AppendProperty(catEnum, 1, "Range Low", Me, "RangeLow", "")
        valueEnum.Property.Comment = "Sets the low end of the number value range. Valid values: " & validValues
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum = propGrid.AppendProperty(catEnum, 3, "Distribution", Me, "Distribution", "")
        valueEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        valueEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Gives the radio-button row one line per displayed value: "Normal" and "Balanced" make a
        ' multiplier of 2.
        valueEnum.Property.HeightMultiplier = valueEnum.Property.Value.GetDisplayedValues.Length
        valueEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum = propGrid.AppendProperty(catEnum, 8001, "Decimals", Me, "Decimals", "")
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum.Property.Comment = "Sets the number of decimal places in each number."
        valueEnum = propGrid.AppendProperty(catEnum, 2, "Round", Me, "Round", "")
        valueEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        valueEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' The comment text describes Utilities.RoundToHighestValue, which GenerateNewData calls on
        ' the raw integer.
        valueEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        valueEnum = propGrid.AppendProperty(catEnum, 6, "Currency", Me, "Currency", "")
        valueEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        valueEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        valueEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        valueEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        'Final
        GetFinalProperties(propGrid)

    End Sub

    'Constructor
    Public Sub New()

        ' ElementName is the XML element name used by WriteElement, so stored files depend on this
        ' exact string.
        ElementName = "PercentAdvanced"
        Name = "Percent - Advanced"
        Instructions.Text = "Calculate the given percent of each value."
        ' EditItem relies on this flag, because it rewrites an entry in AnswerBank after each
        ' edit.
        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' The order matters. Solutions need the new value sets, hidden values are stamped after them,
    ''' and exercises and their structure are built from the finished sets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()
        SetHiddenValues()
        CreateExercises()
        CreateStructure()

        'Relay Message
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Runs after ReadElement has loaded the value sets. It skips GenerateNewData and
    ''' SetHiddenValues so the saved numbers and hidden parts are kept, then rebuilds and refreshes
    ''' the exercises at the given width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)

        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        'Relay Message
        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, and the exercise structure is then reformatted from the current
    ''' appearance and numbering settings.
    ''' </summary>
    Public Overrides Sub Refresh()

        'Relay Message
        MyBase.Refresh()

        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Reached for the hidden-value options: solutions and hidden values are restamped onto the
    ''' existing value sets without replacing any numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        'Update Solutions and Hidden Values
        SetSolutions()
        SetHiddenValues()

        'Relay Message
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Builds NumberOfExercises value sets. Each attempt draws a number, scales it, pairs it with a
    ''' percent from a pool of 101 values, and compares the pair against every set already added. A
    ''' pair that matches an earlier one is redrawn, up to 1001 attempts in all. If attempt 1001
    ''' still matches, the pair is added anyway and DuplicateCount is raised.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim VS As PercentAdvancedValueSet
        Dim eachNumber As Long

        Dim eachNumerator As Decimal
        Dim denominator As Decimal
        Dim percent As Decimal

        Dim iCount As Integer
        Dim discontinue As Boolean

        Dim low As Long = RangeLow
        Dim high As Long = RangeHigh

        'Acquire Decimals
        Dim percentDecArray() As Decimal = Utilities.AcquireDecimalMultipliers(PercentDecimals, 100)
        Dim numDecArray() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        'Acquire Values
        'Round Values Not Needed Since Integers
        Dim values() As Integer = AcquirePercentValues(PercentRangeLow, PercentRangeHigh)

        'Check Ranges
        low = Utilities.CheckMinValue(low, high)
        'Set Ranges
        Dim range As TCollection(Of MyMath.DigitRange) = Utilities.SetRanges(low, high)

        'Generate new array
        ValueSets.Clear()
        ' DuplicateCount is reset for this generation, but ShowDuplicates below is only ever set
        ' to True here and never cleared.
        DuplicateCount = 0

        'Add X Values To CP
        For C As Integer = 0 To NumberOfExercises - 1

            'Reset Uniquneness Counter
            iCount = 0

            'Generate Set
            Do

                'Get Random Numbers
                eachNumber = Utilities.GetRandomLong(low, high, Distribution, range)

                ' Rounding runs before scaling, so it works on the whole number drawn from the
                ' range and not on the decimal value.
                If Round Then eachNumber = Utilities.RoundToHighestValue(eachNumber)

                'Determine Numerator
                If Currency Then
                    'Special Currency Treatment
                    eachNumerator = eachNumber * 0.01
                Else
                    'Normal
                    eachNumerator = eachNumber * numDecArray(Utilities.GetRandomCounter100)
                End If

                'Determine Denominator
                denominator = values(Utilities.GetRandomCounter100)

                'Determine Percent and Adjust for Decimals
                percent = denominator * percentDecArray(Utilities.GetRandomCounter100)

                'Check For Existing Solution
                For I As Integer = 0 To C - 1

                    'Check To See If Number Was Previously Selected
                    If eachNumerator = ValueSets(I).Number And percent = ValueSets(I).Percent Then
                        ' The first match ends the scan. Otherwise the flag stays False after the
                        ' last comparison, so it records whether any earlier set matched.
                        discontinue = True
                        Exit For
                    Else
                        discontinue = False
                    End If

                Next

                'Determine Whether to Add Newly Generated V or Figure Out New V
                If Not discontinue Then
                    ' A unique pair is stored and Exit Do moves on to the next exercise.
                    VS = New PercentAdvancedValueSet
                    VS.Number = eachNumerator
                    VS.Percent = percent
                    ValueSets.Add(VS)
                    Exit Do
                Else
                    ' This branch is reached only on the final attempt (iCount is 1000), so after
                    ' 1001 failed tries a duplicate is kept and every exercise still gets exactly
                    ' one value set.
                    If iCount = 1000 Then
                        VS = New PercentAdvancedValueSet
                        VS.Number = eachNumerator
                        VS.Percent = percent
                        ValueSets.Add(VS)
                        'Increment Duplicate Count
                        DuplicateCount += 1
                    End If
                End If

                ' After this step iCount reaches 1001 on the final attempt, which ends the Do loop
                ' whether or not a set was added.
                iCount += 1

            Loop Until iCount > 1000

        Next

        'Determine Whether to Show Duplicate Label Message
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Fills a pool of 101 integers (indices 0 to 100) drawn from the percent range with the number
    ''' Distribution setting. GenerateNewData picks percents from this pool by random index, so a
    ''' narrow range such as 17 to 17 gives 17 in every slot.
    ''' </summary>
    Private Function AcquirePercentValues(rangeLow As Integer, rangeHigh As Integer) As Integer()

        Dim rValue As Integer
        Dim low As Integer = rangeLow
        Dim high As Integer = rangeHigh
        ' Declared with upper bound 100, so the array holds 101 elements.
        Dim values(100) As Integer

        'Check Ranges
        low = Utilities.CheckMinValue(low, high)
        'Set Ranges
        Dim range As TCollection(Of MyMath.DigitRange) = Utilities.SetRanges(low, high)

        'Get Each Value
        For I As Integer = 0 To 100

            'Get Random Number Based Upon Distribution
            rValue = Utilities.GetDistributedRandomInteger(low, high, Distribution, range)

            values(I) = rValue

        Next

        Return values

    End Function

    ''' <summary>
    ''' Currency is copied before CalculateSolution runs, so the solution sees the current setting.
    ''' The display style is copied onto each set in the same pass.
    ''' </summary>
    Private Sub SetSolutions()

        For Each vs As PercentAdvancedValueSet In ValueSets
            vs.Currency = Currency
            vs.CalculateSolution()
            vs.HiddenValueStyle = HiddenValueStyle
        Next

    End Sub

    Private Sub SetHiddenValues()

        For Each vs As PercentAdvancedValueSet In ValueSets
            If HiddenValue = PercentAdvancedHiddenValueType.Random Then
                ' Next(3) yields 0, 1 or 2, the same codes SetHiddenValueLabelWidths treats as
                ' percent, number and answer, so Random never stores the Random choice itself.
                vs.HiddenValue = MyRandom.Next(3)
            Else
                vs.HiddenValue = HiddenValue
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per value set, and ExerciseIndex is set to the
    ''' position EditItem later uses for the answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()

        Dim eachIndex As Integer
        Dim exercise As PercentAdvancedExercise

        Items.Clear()

        For eachIndex = 0 To ValueSets.Count - 1
            exercise = New PercentAdvancedExercise(ValueSets(eachIndex))
            exercise.ExerciseIndex = eachIndex
            Items.Add(exercise)
        Next
    End Sub

  ''' <summary>
  ''' Each exercise builds its own layout objects. RefreshStructure must still run afterwards to
  ''' apply fonts, widths and sizes.
  ''' </summary>
  Public Sub CreateStructure()


    For Each Item As Exercise In Items
      Item.CreateStructure()

    Next


  End Sub

  ''' <summary>
  ''' Formatting and numbering are applied to every exercise before the label widths are set, so any
  ''' width measurement reflects the just-applied fonts. CalculateDimensions runs last, after widths
  ''' and answer lines are known.
  ''' </summary>
  Public Sub RefreshStructure()

    ' Computed once for the whole set so every exercise shares the same currency alignment.
    Dim CurrencyAlignment As Integer = AcquireCurrencyAlignmentFactor()
    For Each Item As PercentAdvancedExercise In Items

      'Set Currency
      Item.CurrencyAlignmentFactor = CurrencyAlignment

      'Set Appearance
      Item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)

      'Set Numbering
      Item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

    Next

    'Set Hidden Value Label Width
    SetHiddenValueLabelWidths()

    'Set Answer Line Options
    For Each Item As PercentAdvancedExercise In Items
      ' Answer line options are set after the label widths and before the final sizing.
      Item.SetAnswerLineOptions(Appearance.AnswerLines)
    Next

    'Resize
    For Each Item As PercentAdvancedExercise In Items
      ' Sizing comes last because it depends on the fonts, widths and answer lines set above.
      Item.CalculateDimensions()
    Next
  End Sub

    ''' <summary>
    ''' Finds the widest percent, number and answer label across all exercises, then gives each
    ''' exercise that width only for the label it hides, so the blanks line up. For example, number
    ''' labels 30, 45 and 38 wide give every exercise with a hidden number a width of 45. With no
    ''' items, nothing is set.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()

        Dim lWidth1 As Integer
        Dim lWidth2 As Integer
        Dim lWidth3 As Integer
        Dim width As Integer

        'Acquire Widths
        For Each pE As PercentAdvancedExercise In Items
            'Get Actual Length
            width = pE.AcquirePercentLabelWidth()
            ' The maxima start at 0, so only positive widths can raise them.
            If width > lWidth1 Then lWidth1 = width

            'Get Actual Length
            width = pE.AcquireNumberLabelWidth()
            If width > lWidth2 Then lWidth2 = width

            'Get Actual Length
            width = pE.AcquireAnswerLabelWidth()
            If width > lWidth3 Then lWidth3 = width

        Next

        'Apply Values
        For Each pE As PercentAdvancedExercise In Items
            ' The codes 0, 1 and 2 stand for a hidden percent, number and answer. Any other value
            ' leaves that exercise's label widths unchanged.
            Select Case pE.AcquireHiddenValue()
                Case 0
                    pE.SetPercentLabelWidth(lWidth1)
                Case 1
                    pE.SetNumberLabelWidth(lWidth2)
                Case 2
                    pE.SetAnswerLabelWidth(lWidth3)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Reorders the value sets by a scrambled list of indices and then rebuilds the exercises from
    ''' them, so each ExerciseIndex matches the new position.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim sVSets As New TCollection(Of PercentAdvancedValueSet)
        Dim sItems As New ItemCollection
        Dim suffleArray As TCollection(Of Integer)

        'Retrieve Unique Elements of Array
        suffleArray = Utilities.GetScrambledIntegers(ValueSets.Count)

        'Assign Shuffled Contents
        For X As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken before the clear below, so the reordered copies do not share
            ' references with the collections being emptied.
            sVSets.Add(ValueSets(suffleArray(X)).Clone)
            sItems.Add(Items.Item(suffleArray(X)).Clone)
        Next

        'Clear
        ValueSets.Clear()
        Items.Clear()

        'Update New Content
        For Each pVS As PercentAdvancedValueSet In sVSets
            ValueSets.Add(pVS.Clone)
        Next
        ' Only the structure is rebuilt here, and formatting and sizing are left to a later
        ' RefreshStructure.
        CreateExercises()
        CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the settings, then the base exercise-set data, then a ValueSets element with one
    ''' child per set. ReadElement reads them back in this same order.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write Element Values
        writer.WriteStartElement(ElementName, "http://www.publisher.example")
        'General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write ExerciseSet Data
        writer = MyBase.WriteElement(writer)

        'ValueSets
        writer.WriteStartElement("ValueSets", "http://www.publisher.example")
        For Each vs As PercentAdvancedValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        ' Closes the ValueSets wrapper, and the WriteEndElement that follows closes the outer
        ' element opened with ElementName.
        writer.WriteEndElement()

        'Relay Commands
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings and base options with no value sets, so reading them back does not
    ''' change the stored exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write Element Values
        'General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Write ExerciseSet Data
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the settings and base data, then finds the first ValueSets element at or below the
    ''' current node. Each child element of it becomes one value set, built from that child's own
    ''' element children. Loaded sets are appended to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            'General
            XmlUtilities.ReadProperties(iterator, Me, "General")
            'Read ExerciseSet Data
            MyBase.ReadElement(iterator)

            'Set Iterator
            Dim eachIterator As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.publisher.example", True)
            Dim childIterator As XPath.XPathNodeIterator
            Dim VS As PercentAdvancedValueSet
            ' Moves to the first matching ValueSets element; the True argument above lets the
            ' current node itself match.
            eachIterator.MoveNext()

            'Read PercentValueSet
            eachIterator = eachIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If eachIterator.Count > 0 Then
                While eachIterator.MoveNext
                    VS = New PercentAdvancedValueSet

                    'Set Iterator
                    childIterator = eachIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                    'Read
                    VS.ReadXml(childIterator)
                    'Add
                    ValueSets.Add(VS)
                End While
            End If

        End If

    End Sub

    ''' <summary>
    ''' The mirror of WriteOptions: only settings and base options are read, and the value sets are
    ''' left untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            'General
            XmlUtilities.ReadProperties(iterator, Me, "General")
            'Read ExerciseSet Data
            MyBase.ReadOptions(iterator)
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the item is one of this set's exercises and its Edit call reports a
    ''' change. The answer bank entry at that exercise's index is then replaced with its newly
    ''' formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As MathResourceStudio6.Items.Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim pC As PercentAdvancedExercise = TryCast(item, PercentAdvancedExercise)

            If Not pC Is Nothing Then
                'Modify Exercise
                If pC.Edit() Then
                    'Remove Previous Solution
                    AnswerBank.ChangeAnswerBank(pC.ExerciseIndex, pC.AcquireFormattedSolution)
                    Return True
                Else
                    Return False
                End If
            End If

        End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing this instance's value set collection, so that
    ''' field is replaced with a clone before the base class finishes copying its own state into C.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim C As PercentAdvanced = DirectCast(MemberwiseClone(), PercentAdvanced)

        'Value Sets
        C._valueSets = ValueSets.Clone

        'Relay Command
        C = DirectCast(MyBase.Clone(C), PercentAdvanced)

        Return C

    End Function

#End Region

End Class
