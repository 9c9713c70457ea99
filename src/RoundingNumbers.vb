' Builds a set of rounding exercises. Random whole numbers are drawn within a range, scaled into
' decimals or currency, and split into digits. Each one is given a place to round to from the
' active round-to choices, rounded by the chosen method, and wrapped in its own exercise.
' ValueSets holds the data for each problem and Items holds the exercises built from it, so the
' generate, update, open and shuffle paths all end by rebuilding Items through CreateExercises and
' CreateStructure. Each property grid option is tagged with the update path it triggers: full
' regeneration, an update that keeps the drawn numbers, or a secondary pass that only re-rounds.
Imports ZallaLor.MathResourceStudio6.DocUtilities
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' The defaults are four-digit numbers, common rounding, and rounding to tens, hundreds or
''' thousands.
''' </summary>
Public Class RoundingNumbers
   Inherits DocData.ExerciseSet

    Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left
    <System.ComponentModel.Browsable(True)> _
  Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property

    ''' <summary>
    ''' There is one value set per exercise, in exercise order. CreateExercises uses a set's index
    ''' here as its exercise's ExerciseIndex, and EditItem later uses that index to update the
    ''' answer bank.
    ''' </summary>
    Private _valueSets As New TCollection(Of RoundingNumbersValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of RoundingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _selectRounding As String = String.Empty
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property SelectRounding() As String
        Get
            Return _selectRounding
        End Get
        Set(ByVal value As String)
            value = String.Empty
            _selectRounding = value
        End Set
    End Property

    ''' <summary>
    ''' The list of thirteen place values is filled once by LoadRoundToCollection, and this class
    ''' afterwards changes only the Active flags. The XML selections and the selector dialog both
    ''' map onto it by index, so its order has to stay the same.
    ''' </summary>
    Private _roundToCollection As New TCollection(Of PatternItem)
    Public ReadOnly Property RoundToCollection() As TCollection(Of PatternItem)
        Get
            Return _roundToCollection
        End Get
    End Property

    Private _roundingMethod As RoundingMethodEnumeration = RoundingMethodEnumeration.Common
    <System.ComponentModel.Browsable(True)> _
    Public Property RoundingMethod() As RoundingMethodEnumeration
        Get
            Return _roundingMethod
        End Get
        Set(ByVal value As RoundingMethodEnumeration)
            _roundingMethod = value
        End Set
    End Property

    ''' <summary>
    ''' The default of 9999 pairs with RangeLow's 1000 to give four-digit numbers. The validator
    ''' bounds match the range text shown in the grid comment.
    ''' </summary>
    Private _rangeHigh As Long = 9999
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999L, 9999999999L), _
     System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 1000
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999L, 9999999999L), _
   System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAsAttribute("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' The value is held as a string and passed to Utilities.GetDecimalPlaces, which turns it into
    ''' the list of decimal place counts that SetDecimalPlaces picks from.
    ''' </summary>
    Private _decimals As String = 0
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' When this is set, SetDecimalPlaces ignores Decimals and gives every value exactly two
    ''' decimal places.
    ''' </summary>
    Private _currency As Boolean
    <System.ComponentModel.Browsable(True), _
       PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim objChild As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim objProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' The base class supplies the shared leading properties and the parent node that the
        ' options below are appended under.
        objProperty = GetInitialProperties(propGrid)

        objChild = propGrid.AppendProperty(objProperty, 3, "Rounding Method", Me,
          "RoundingMethod", "")
        objChild.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        objChild.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is sized to the number of enum choices, so every radio button is visible without
        ' scrolling.
        objChild.Property.HeightMultiplier = objChild.Property.Value.GetDisplayedValues().Length
        ' This tag routes the change to the secondary path, which re-rounds the existing values
        ' without drawing new numbers or changing decimal places.
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdateSecondary
        objChild.Property.Comment = "Sets the rounding method. Common rounding rounds the midpoint value (5) away from zero. Unbiased rounding, also known as statistician's or banker's rounding, rounds the midpoint value (5) to the nearest even number."

        objChild = propGrid.AppendProperty(objProperty, 12, "Round To", Me, "RoundToCollection", "")
        objChild.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        objChild.Property.ImageIndex = 0
        ' Changing the round-to choices is tagged for full regeneration. EditElement1 also calls
        ' ExerciseSetGenerate after the dialog closes with OK.
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        objChild.Property.Comment = "Selects the number values to round to."

        ' The text is formatted with the current culture so it reads like the numbers the user
        ' types. In an English culture it is "-9,999,999,999 to 9,999,999,999".
        Dim validRange As String = (-9999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        objChild = propGrid.AppendProperty(objProperty, 1, "Range High", Me, "RangeHigh", "")
        objChild.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        objChild = propGrid.AppendProperty(objProperty, 1, "Range Low", Me, "RangeLow", "")
        objChild.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        objChild = propGrid.AppendProperty(objProperty, 3, "Distribution", Me, _
      "Distribution", "")
        objChild.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        objChild.Property.Value.Look = New PropertyRadioButtonLook
        objChild.Property.HeightMultiplier = objChild.Property.Value.GetDisplayedValues().Length
        objChild.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Decimals and Currency are tagged for an update, which keeps the drawn whole numbers but
        ' rescales them and recomputes digits, round-to points and rounding.
        objChild = propGrid.AppendProperty(objProperty, 8001, "Decimals", Me, _
         "Decimals", "")
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        objChild.Property.Comment = "Sets the number of decimal places in each number."

        objChild = propGrid.AppendProperty(objProperty, 6, "Currency", Me, "Currency", "")
        objChild.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        objChild.Property.Value.Look = New PropertyCheckboxLook
        objChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        objChild.Property.Comment = "Determines whether exercises are formatted as currency."

        ' The base class appends its trailing properties after the rounding options.
        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "RoundingNumbers"
        Name = "Rounding Numbers"
        Instructions.Text = "Round to the underlined digit."
        HasAnswerBank = True
        ' The round-to list has to exist before any generation, because SetRoundToPoints reads its
        ' Active flags.
        LoadRoundToCollection()
    End Sub

    ''' <summary>
    ''' The entries are added from smallest to largest place value. Their positions are what
    ''' WriteRoundTosCollection, ReadRoundTosCollection and the selector dialog rely on.
    ''' </summary>
    Private Sub LoadRoundToCollection()
        Dim patternItem As New PatternItem
        patternItem.Value = "Thousandth (0.001)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Hundredth (0.01)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Tenth (0.1)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "One (1)"
        RoundToCollection.Add(patternItem)

        ' Only Ten, Hundred and Thousand start active, which fits the default range of 1000 to
        ' 9999.
        patternItem = New PatternItem
        patternItem.Value = "Ten (10)"
        patternItem.Active = True
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Hundred (100)"
        patternItem.Active = True
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Thousand (1000)"
        patternItem.Active = True
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Ten Thousand (10000)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Hundred Thousand (100000)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Million (1000000)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Ten Million (10000000)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Hundred Million (100000000)"
        RoundToCollection.Add(patternItem)

        patternItem = New PatternItem
        patternItem.Value = "Billion (1000000000)"
        RoundToCollection.Add(patternItem)
    End Sub

    ''' <summary>
    ''' A full regeneration draws new numbers and then rebuilds the exercises from them before the
    ''' base class finishes the set.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After a file is opened, the value sets already carry their numbers, decimal places and
    ''' round-to points from XML. So this skips drawing and scaling, reapplies each set's stored
    ''' RoundTo instead of picking a new one, and rebuilds the exercises and their layout.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetDigits()
        SetRoundToPoint()
        RoundValues()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' This runs on Items, so it must follow CreateExercises, which replaces Items.
    ''' </summary>
    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' The steps depend on each other in order. Decimal scaling sets DecimalPlaces and the value
    ''' that SetDigits splits, and the round-to points are assigned before RoundValues rounds each
    ''' set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        GenerateValues()
        SetDecimalPlaces()
        SetDigits()
        SetRoundToPoints()
        RoundValues()
    End Sub

    ''' <summary>
    ''' This path keeps the existing whole numbers and redoes everything that depends on Decimals
    ''' and Currency, then rebuilds the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetDecimalPlaces()
        SetDigits()
        SetRoundToPoints()
        RoundValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Only the rounding method can differ here, so digits and round-to points are left as they are
    ''' and just the rounded result is recomputed.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdateSecondary()
        RoundValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    Private Sub GenerateValues()
        Dim roundingValueSet As RoundingNumbersValueSet
        Dim randNumber As Long, loopCount As Integer
        Dim isDuplicate As Boolean, i As Integer

        'validate low value
        Dim rangeLo As Long = RangeLow
        Dim rangeHi As Long = RangeHigh

        ' The low end is passed through Utilities.CheckMinValue with the high end before either is
        ' used to build digit ranges or draw numbers.
        rangeLo = Utilities.CheckMinValue(rangeLo, rangeHi)

        'create the digit ranges
        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLo, rangeHi)

        '************************************
        'initialize variables
        '************************************
        ValueSets.Clear()

        DuplicateCount = 0

        ' Each exercise gets up to 1001 draws to find a number not already in ValueSets. If the
        ' 1001st draw, with loopCount equal to 1000, is still a duplicate, it is kept anyway and
        ' counted in DuplicateCount, and loopCount then reaches 1001 and ends the loop.
        For i = 0 To NumberOfExercises - 1
            loopCount = 0

            Do
                randNumber = Utilities.GetRandomLong(rangeLo, rangeHi, Distribution, digitRanges)

                ' The check compares only against the sets added for earlier exercises, indexes 0
                ' to i - 1. For the first exercise the loop body never runs, and isDuplicate keeps
                ' its initial False.
                For j As Integer = 0 To i - 1
                    If randNumber = ValueSets(j).Number Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next

                If Not isDuplicate Then
                    roundingValueSet = New RoundingNumbersValueSet()
                    roundingValueSet.Number = randNumber
                    ValueSets.Add(roundingValueSet)
                    Exit Do
                Else
                    If loopCount = 1000 Then
                        roundingValueSet = New RoundingNumbersValueSet()
                        roundingValueSet.Number = randNumber
                        ValueSets.Add(roundingValueSet)
                        DuplicateCount += 1
                    End If
                End If
                loopCount += 1
            Loop Until loopCount > 1000
        Next

        ' DuplicateCount is reset at the start of each generation, but this only ever turns
        ' ShowDuplicates on.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Each whole number is scaled down by 0.1 raised to the number of decimal places. For example,
    ''' 4567 with two places becomes 45.67, and with zero places stays 4567.
    ''' </summary>
    Private Sub SetDecimalPlaces()
        Dim decimalList() As Integer = Utilities.GetDecimalPlaces(Decimals, 100)
        Dim factor As Decimal
        Dim decimalPlaces As Integer

        If Currency Then
            For Each vs As RoundingNumbersValueSet In ValueSets
                ' In currency mode every value gets two places, whatever Decimals says.
                decimalPlaces = 2
                factor = CType(0.1 ^ decimalPlaces, Decimal)
                vs.DecimalValue = CType(vs.Number * factor, Decimal)
                vs.DecimalPlaces = decimalPlaces
                vs.IsCurrency = True
            Next
        Else
            For Each vs As RoundingNumbersValueSet In ValueSets
                ' The number of places for each value comes from the list built from Decimals, at
                ' the position given by Utilities.GetDecimalCounter.
                decimalPlaces = decimalList(Utilities.GetDecimalCounter())
                factor = CType(0.1 ^ decimalPlaces, Decimal)
                vs.DecimalValue = CType(vs.Number * factor, Decimal)
                vs.DecimalPlaces = decimalPlaces
                vs.IsCurrency = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each value is split into digits from its formatted text and its decimal places, so this must
    ''' run after SetDecimalPlaces or after those values are read from XML.
    ''' </summary>
    Private Sub SetDigits()
        For Each vs As RoundingNumbersValueSet In ValueSets
            vs.DigitizedNumber.NumberToDigits(vs.FormattedValue(), vs.DecimalPlaces)
        Next
    End Sub

    ''' <summary>
    ''' The Value strings of the active round-to entries are collected, for example "Ten (10)", and
    ''' each value set chooses its point from them. If no entry is active, the method returns early
    ''' and every set keeps its previous round-to point.
    ''' </summary>
    Private Sub SetRoundToPoints()
        Dim patterns As New ArrayList()
        For Each pattern As PatternItem In RoundToCollection
            If pattern.Active Then patterns.Add(pattern.Value)
        Next
        If patterns.Count < 1 Then Return
        For Each vs As RoundingNumbersValueSet In ValueSets
            vs.SetRoundToPoint(patterns)
        Next
    End Sub

    ''' <summary>
    ''' This differs from SetRoundToPoints: it reapplies each set's saved RoundTo rather than
    ''' choosing from the active list, so reopened worksheets keep their original round-to places.
    ''' </summary>
    Private Sub SetRoundToPoint()
        For Each vs As RoundingNumbersValueSet In ValueSets
            vs.SetRoundToPoint(vs.RoundTo)
        Next
    End Sub

    Private Sub RoundValues()
        Dim methodName As String = String.Empty
        ' Any method other than Common is passed to the value sets as "Unbiased".
        If RoundingMethod = RoundingMethodEnumeration.Common Then
            methodName = "Common"
        Else
            methodName = "Unbiased"
        End If

        For Each vs As RoundingNumbersValueSet In ValueSets
            vs.RoundingMethod = methodName
            vs.RoundValue()
        Next
    End Sub

    ''' <summary>
    ''' Items is cleared and rebuilt, one exercise per value set, in the same order. Any
    ''' exercise-level state not held in the value set is therefore lost whenever this runs.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New RoundingNumbersExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim exercise As GeneralExercise
        ' The currency alignment factor is computed once and shared by every exercise, so their
        ' currency formatting lines up.
        Dim alignmentFactor As Integer = AcquireCurrencyAlignmentFactor()
        For Each exercise In Items
            exercise.CurrencyAlignmentFactor = alignmentFactor
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Answer line widths are set after each exercise's format is refreshed and before
        ' dimensions are calculated, so the sizes include the final answer lines.
        SetAnswerLines()
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' This works in two passes: the first finds the widest answer label across all exercises,
    ''' starting from zero, and the second gives every exercise that same line width so the lines
    ''' match. An empty Items leaves nothing to set.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim exercise As Exercise, maxLineWidth As Integer, lineWidth As Integer
        For Each exercise In Items
            lineWidth = exercise.AcquireAnswerLabelWidth()
            If lineWidth > maxLineWidth Then maxLineWidth = lineWidth
        Next

        For Each exercise In Items
            exercise.AnswerLineWidth = maxLineWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection(Of RoundingNumbersValueSet)
        Dim shuffledItems As New ItemCollection()

        ' A scrambled order of indexes from 0 to Count - 1 is taken, and the value sets are cloned
        ' into that new order.
        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(CType(ValueSets(scrambledIntegers(i)).Clone, RoundingNumbersValueSet))
            shuffledItems.Add(CType(Me.Items(scrambledIntegers(i)).Clone, Exercise))
        Next

        ' The shuffled clones replace the originals, and the exercises are rebuilt from them,
        ' which gives each exercise a new ExerciseIndex matching its new position.
        ValueSets.Clear()
        Me.Items.Clear()

        For Each vs As RoundingNumbersValueSet In shuffledValueSets
            ValueSets.Add(CType(vs.Clone, RoundingNumbersValueSet))
        Next

        Me.CreateExercises()
        Me.CreateStructure()
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' The layout is the general properties, then the base class content, then the round-to
        ' selections, then one child per value set. ReadElement looks these up by element name.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer = WriteRoundTosCollection(writer)

        'write value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As RoundingNumbersValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement() 'end ExerciseSet element
        Return writer
    End Function

    ''' <summary>
    ''' Options hold only the settings and round-to selections, with no value sets, so they can be
    ''' applied to another set without carrying over its numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        writer = WriteRoundTosCollection(writer)

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A missing iterator leaves the set unchanged rather than failing.
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        'read round tos
        Dim iteratorRoundToSelections As XPathNodeIterator = iterator.Current.SelectDescendants("RoundToSelections", "http://www.zallalor.com", True)
        ReadRoundTosCollection(iteratorRoundToSelections)

        'read value sets
        Dim iteratorValueSets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        'move to the value sets node
        iteratorValueSets.MoveNext()

        'get children nodes
        iteratorValueSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)

        ' If the ValueSets node has no children, the method returns with ValueSets as it was.
        If iteratorValueSets.Count <= 0 Then Return
        Dim iteratorValueSet As XPathNodeIterator
        'iterate through each child node
        While iteratorValueSets.MoveNext()
            'create a new value set
            Dim vs As New RoundingNumbersValueSet()
            iteratorValueSet = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
            vs.ReadXml(iteratorValueSet)
            ValueSets.Add(vs)
        End While
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        Dim iteratorRoundToSelections As XPathNodeIterator = iterator.Current.SelectDescendants("RoundToSelections", "http://www.zallalor.com", True)
        ReadRoundTosCollection(iteratorRoundToSelections)
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only each entry's Active flag is written, with no name. Readers match selections to
    ''' RoundToCollection by position, which is why the entry order must stay the same.
    ''' </summary>
    Private Function WriteRoundTosCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
        'write round-tos
        writer.WriteStartElement("RoundToSelections", "http://www.zallalor.com")
        For Each round As PatternItem In RoundToCollection
            writer.WriteStartElement("Selection")
            ' The Boolean is written as text, which ReadRoundTosCollection turns back into a
            ' Boolean with CBool.
            writer.WriteAttributeString("selected", round.Active)
            writer.WriteEndElement() 'end Selection element
        Next
        writer.WriteEndElement() 'end RoundToSelections element
        Return writer
    End Function

    Private Sub ReadRoundTosCollection(ByVal iteratorRoundToSelections As XPathNodeIterator)
        If iteratorRoundToSelections Is Nothing Then Return

        'move to the selections node
        iteratorRoundToSelections.MoveNext()
        'get children nodes
        iteratorRoundToSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
        ' If there are no selection elements, every Active flag keeps its current value.
        If iteratorRoundToSelections.Count <= 0 Then Return

        Dim iteratorSelection As XPathNodeIterator
        Dim i As Integer
        'iterate through each selection node
        While iteratorRoundToSelections.MoveNext()
            iteratorSelection = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
            ' The value of the first attribute on the selection is read, which
            ' WriteRoundTosCollection writes as the only attribute.
            iteratorSelection.Current.MoveToFirstAttribute()

            ' Selections beyond the thirteen entries in RoundToCollection are ignored. If there
            ' are fewer selections, the remaining entries keep their current flags.
            If i >= RoundToCollection.Count Then Exit While
            RoundToCollection(i).Active = CBool(iteratorSelection.Current.Value)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' This returns True only when an exercise of this set's type was edited and confirmed. In that
    ''' case the answer bank entry at the exercise's index is replaced with its new formatted
    ''' solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
        Dim exercise As RoundingNumbersExercise = TryCast(item, RoundingNumbersExercise)
        If exercise Is Nothing Then Return False
        If Not exercise.Edit() Then Return False
        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
        Return True
    End Function

    Public Overrides Function EditElement1() As Boolean
        Using dialog As New RoundToSelector(RoundToCollection)
        Dim result As DialogResult = dialog.ShowDialog()
        If result = DialogResult.OK Then
            ' Checklist rows are matched to RoundToCollection by index. A row in the indeterminate
            ' state leaves that entry's Active flag unchanged.
            For i As Integer = 0 To dialog.checkList.Items.Count - 1
                If dialog.checkList.GetItemCheckState(i) = CheckState.Checked Then
                    RoundToCollection(i).Active = True
                ElseIf dialog.checkList.GetItemCheckState(i) = CheckState.Unchecked Then
                    RoundToCollection(i).Active = False
                End If
            Next
            ' Confirming the dialog regenerates the whole set, which draws new numbers as well as
            ' applying the new round-to choices.
            ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so the value set collection is replaced with
        ' its own clone, and the base Clone overload then finishes copying the shared state.
        Dim copy As RoundingNumbers = DirectCast(Me.MemberwiseClone(), RoundingNumbers)
        copy._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of RoundingNumbersValueSet))
        copy = DirectCast(Me.Clone(copy), RoundingNumbers)
        Return copy
    End Function

End Class
