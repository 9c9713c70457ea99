' Builds a set of percent-and-decimal conversion exercises from randomly drawn mixed numbers.
' GenerateNewData fills myFractions, CreateValueSets wraps each number in a
' PercentDecimalsValueSet, and UpdateValueSets applies rounding and conversion direction.
' CreateExercises then makes one exercise per value set, and CreateStructure and RefreshStructure
' lay them out. Position i in myFractions, ValueSets and Items refers to the same exercise, and
' ExerciseIndex records that position. Value sets are what gets saved; after loading,
' SetupAfterOpen rebuilds the exercises from them instead of drawing new numbers.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Fractions
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Public Class PercentDecimals
    Inherits ExerciseSet

    ''' <summary>
    ''' Raw numbers from the last GenerateNewData, in draw order; CreateValueSets copies them into
    ''' ValueSets in the same order.
    ''' </summary>
    Private myFractions As New TCollection(Of Fraction)

    ''' <summary>
    ''' Persisted source of every exercise; CreateExercises rebuilds Items from this collection, so
    ''' reordering or replacing it changes the exercises.
    ''' </summary>
    Private _valueSets As New TCollection(Of PercentDecimalsValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of PercentDecimalsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Only UpdateValueSets reads this, turning it into each value set's PercentToDecimal flag.
    ''' </summary>
    Private _conversion As PercentDecimalConversionType = PercentDecimalConversionType.FractionToDecimal
    <Browsable(True),
     PropertyValueDisplayedAs(New String() {"Percent to Decimal", "Decimal to Percent", "Mixed"})>
    Public Property Conversion() As PercentDecimalConversionType
        Get
            Return _conversion
        End Get
        Set(value As PercentDecimalConversionType)
            _conversion = value
        End Set
    End Property

    ''' <summary>
    ''' Delimited list of candidate denominators, as in the default; an entry of 0 makes
    ''' GenerateNewData produce a whole-number percent with no fractional part.
    ''' </summary>
    Private _denominators As String = "0|2|4|5|10"
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDenominatorsWith0), GetType(UITypeEditor))>
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    ''' <summary>
    ''' Inclusive upper bound for the whole part drawn in GenerateNewData.
    ''' </summary>
    Private _rangeHigh As Integer = 100
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Inclusive lower bound for the whole part; GenerateNewData passes it through CheckMinValue
    ''' against RangeHigh before drawing.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 1000)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property


    ''' <summary>
    ''' UpdateValueSets sets MaxDecimalPlaces to this enum's integer value plus 2, and RoundTo2 also
    ''' makes GenerateNewData drop fractional parts.
    ''' </summary>
    Private _roundDecimalsTo As DecimalRoundingPercentEnumeration = DecimalRoundingPercentEnumeration.RoundTo3
    <Browsable(True), PropertyValueDisplayedAs(New String() {"2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals"})>
    Public Property RoundDecimalsTo() As DecimalRoundingPercentEnumeration
        Get
            Return _roundDecimalsTo
        End Get
        Set(ByVal Value As DecimalRoundingPercentEnumeration)
            _roundDecimalsTo = Value
        End Set
    End Property

    ''' <summary>
    ''' Conversion is tagged ExerciseSetUpdate because only UpdateValueSets reads it; the range,
    ''' denominator and rounding entries feed GenerateNewData and are tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim entExerciseSet As PropertyEnumerator = Nothing
        Dim entProp As PropertyEnumerator = Nothing
        entExerciseSet = Me.GetInitialProperties(propGrid)
        ' Conversion
        entProp = propGrid.AppendProperty(entExerciseSet, 3, "Conversion", Me, "Conversion", "")
        entProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        entProp.Property.Value.Look = New PropertyRadioButtonLook
        ' One row per radio button, so the row count follows the number of displayed values (three
        ' names here).
        entProp.Property.HeightMultiplier = entProp.Property.Value.GetDisplayedValues.Length
        entProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        entProp.Property.Comment = "Sets the conversion type."
        ' Percent
        Dim entSubProp As PropertyEnumerator = Nothing
        entProp = propGrid.AppendSubCategory(entExerciseSet, 1, "Percent")
        ' range high value
        entSubProp = propGrid.AppendProperty(entProp, 1, "Range High", Me, "RangeHigh", "")
        entSubProp.Property.Comment = "Sets the high end of the percent cardinal numbers range. Valid values: 1 to 1000."
        entSubProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' range low value
        entSubProp = propGrid.AppendProperty(entProp, 1, "Range Low", Me, "RangeLow", "")
        entSubProp.Property.Comment = "Sets the low end of the percent cardinal numbers range. Valid values: 1 to 1000."
        entSubProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' denominators
        entSubProp = propGrid.AppendProperty(entProp, 1, "Denominators", Me, "Denominators", "")
        entSubProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        entSubProp.Property.Comment = "Sets the possible denominator values. A value of 0 results in no fractional values."
        ' RoundToDecimals
        entProp = propGrid.AppendProperty(entExerciseSet, 1, "Round Decimal Values", Me, "RoundDecimalsTo", "")
        entProp.Property.Feel = propGrid.GetRegisteredFeel("list")
        entProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        entProp.Property.Comment = "Determines the maximum number of places decimal values should be rounded to."
        ' GetInitialProperties supplied the parent entry used above; GetFinalProperties is called
        ' last, after this class's entries.
        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "PercentDecimals"
        Name = "Percent and Decimals"
        Instructions.Text = "Convert."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: value sets need myFractions, exercises need updated value sets, and
    ''' CreateStructure needs the filled Items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateValueSets()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Reapplies rounding and direction to the existing value sets without drawing new numbers;
    ''' under Mixed, each call draws every direction again.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' ValueSets were filled by ReadElement, so the exercises and their layout are rebuilt from the
    ''' saved numbers.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' For each exercise, retries until the drawn number differs from every earlier one. For
    ''' example, whole 37 with denominator 4 gives a numerator of 1 to 3, such as Fraction(3, 4,
    ''' 37).
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim intNum As Integer
        Dim intDen As Integer
        Dim intWhl As Integer
        Dim newFraction As Fraction
        ' Denominators are expanded into a 200-entry array, which GetRandomCounter200 indexes.
        Dim denArray() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
        Dim rangeLow1 As Integer = RangeLow
        Dim rangeHigh1 As Integer = RangeHigh
        rangeLow1 = MyMath.Utilities.CheckMinValue(rangeLow1, rangeHigh1)
        myFractions.Clear()
        DuplicateCount = 0
        Dim duplicatedFound As Boolean
        For i As Integer = 0 To NumberOfExercises - 1
            Dim counter As Integer = 0
            Do
                ' The upper bound is exclusive in Random.Next, so adding 1 makes RangeHigh
                ' reachable: with 1 and 100, wholes run from 1 to 100.
                intWhl = MyRandom.Next(rangeLow1, rangeHigh1 + 1)
                intDen = denArray(MyMath.Utilities.GetRandomCounter200)
                ' A 0 denominator, or rounding to two places, gives a whole-number percent only.
                If intDen = 0 Then
                    newFraction = New Fraction(0, 0, intWhl)
                Else
                    If Me.RoundDecimalsTo = DecimalRoundingPercentEnumeration.RoundTo2 Then
                        newFraction = New Fraction(0, 0, intWhl)
                    Else
                        ' Numerator is 1 to intDen - 1, so the fraction part is never zero and
                        ' always less than one.
                        intNum = MyRandom.Next(1, intDen)
                        newFraction = New Fraction(intNum, intDen, intWhl)
                    End If
                End If
                ' Check for duplicates
                For j As Integer = 0 To i - 1
                    ' The flag is overwritten on each comparison until a match exits the loop, so
                    ' it ends True only if some earlier number is equal.
                    If newFraction = myFractions(j) Then
                        duplicatedFound = True
                        Exit For
                    Else
                        duplicatedFound = False
                    End If
                Next
                If duplicatedFound = False Then
                    myFractions.Add(newFraction)
                    Exit Do
                Else
                    ' Attempts 0 through 1000 give 1001 tries; on the last, the duplicate is kept
                    ' and counted, and counter then reaches 1001, which ends the loop.
                    If counter = 1000 Then
                        myFractions.Add(newFraction)
                        DuplicateCount += 1
                    End If
                    counter += 1
                End If
            Loop While counter <= 1000
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Sub CreateValueSets()
        ValueSets.Clear()
        Dim valueSet As PercentDecimalsValueSet
        For Each element As Fraction In myFractions
            valueSet = New PercentDecimalsValueSet
            valueSet.Percent = element
            ValueSets.Add(valueSet)
        Next
    End Sub

    Private Sub UpdateValueSets()
        For Each element As PercentDecimalsValueSet In ValueSets
            ' Stored before CalculateSolution, which runs right after.
            element.MaxDecimalPlaces = CInt(RoundDecimalsTo) + 2
            element.CalculateSolution()
            Select Case Conversion
                Case PercentDecimalConversionType.FractionToDecimal
                    element.PercentToDecimal = True
                Case PercentDecimalConversionType.DecimalToFraction
                    element.PercentToDecimal = False
                Case PercentDecimalConversionType.Mixed
                    ' Next(2) returns 0 or 1, so each value set independently gets False or True.
                    element.PercentToDecimal = CBool(MyRandom.Next(2))
            End Select
        Next
    End Sub

    Public Sub CreateExercises()
        Items.Clear()
        Dim count As Integer
        Dim newExercise As PercentDecimalsExercise
        For count = 0 To ValueSets.Count - 1
            newExercise = New PercentDecimalsExercise(ValueSets(count))
            ' EditItem later uses this index to update the matching answer bank entry.
            newExercise.ExerciseIndex = count
            Me.Items.Add(newExercise)
        Next
    End Sub

    Private Sub CreateStructure()
        Dim currentExercise As Exercise
        For Each listItem As Item In Me.Items
            currentExercise = CType(listItem, Exercise)
            currentExercise.CreateStructure()
        Next
    End Sub

    Private Sub RefreshStructure()
        Dim currentExercise As PercentDecimalsExercise
        Dim primaryFont As Font = Appearance.MyFont
        ' Secondary font at 70% of the main size: a 20 pt font gives 14 pt.
        Dim numFontSize As Single = CSng(primaryFont.Size * 0.7)
        Dim numFont As New Font(primaryFont.FontFamily, numFontSize, primaryFont.Style)
        For Each listItem As Item In Me.Items
            currentExercise = CType(listItem, PercentDecimalsExercise)
            currentExercise.RefreshStructureFormat(primaryFont, numFont, Appearance.MyColor, Appearance.MyKeyColor)
            currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Answer line widths must be set before CalculateDimensions measures each exercise in the
        ' loop below.
        SetAnswerLines()
        For Each listItem As Item In Me.Items
            currentExercise = CType(listItem, PercentDecimalsExercise)
            currentExercise.CalculateDimensions()
        Next
        ' Only the font created here is disposed; primaryFont belongs to Appearance.
        numFont.Dispose()
    End Sub

    ''' <summary>
    ''' Two passes: first find the widest answer label, then give every exercise that width so all
    ''' answer lines match. With no items, the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim currentExercise As Exercise
        Dim maxLabelWidth As Integer
        Dim labelWidth As Integer
        For Each listItem As Item In Me.Items
            currentExercise = CType(listItem, Exercise)
            labelWidth = currentExercise.AcquireAnswerLabelWidth()
            If labelWidth > maxLabelWidth Then maxLabelWidth = labelWidth
        Next
        For Each listItem As Item In Me.Items
            currentExercise = CType(listItem, Exercise)
            currentExercise.AnswerLineWidth = maxLabelWidth
            currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim tempCollection As New TCollection(Of PercentDecimalsValueSet)
        Dim tempItems As New ItemCollection
        Dim scrambledArray As TCollection(Of Integer)
        ' Permutation of 0 to Count - 1; value set k of the new order is clone number
        ' scrambledArray(k) of the old order.
        scrambledArray = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        For count As Integer = 0 To ValueSets.Count - 1
            tempCollection.Add(CType(ValueSets(scrambledArray(count)).Clone, PercentDecimalsValueSet))
            tempItems.Add(CType(Items(scrambledArray(count)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()
        For Each value As PercentDecimalsValueSet In tempCollection
            ValueSets.Add(CType(value.Clone, PercentDecimalsValueSet))
        Next
        ' Exercises are rebuilt from the reordered value sets, so ExerciseIndex follows the new
        ' order.
        CreateExercises()
        CreateStructure()
    End Sub

    ''' <summary>
    ''' Layout: this element, then General properties, then base content, then a ValueSets element
    ''' with one child per value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each element As PercentDecimalsValueSet In ValueSets
            writer = element.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options carry only settings, no value sets, so reading them never changes the numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            ' Takes the first ValueSets descendant; each of its element children becomes one value
            ' set, read from that child's own elements.
            Dim metaIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            metaIterator.MoveNext()
            metaIterator = metaIterator.Current.SelectChildren(XPathNodeType.Element)
            If metaIterator.Count > 0 Then
                Dim input As XPathNodeIterator
                Dim valueSet As PercentDecimalsValueSet
                Do While metaIterator.MoveNext
                    valueSet = New PercentDecimalsValueSet
                    input = metaIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(input)
                    ' Added after any value sets already in the collection.
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the item is this exercise type and its edit was accepted; the answer
    ''' bank entry at ExerciseIndex then gets the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim editedExercise As PercentDecimalsExercise = TryCast(item, PercentDecimalsExercise)
            If editedExercise IsNot Nothing Then
                If editedExercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(editedExercise.ExerciseIndex, editedExercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the value set collection is replaced by its
        ' own clone.
        Dim newItem As PercentDecimals = CType(Me.MemberwiseClone(), PercentDecimals)
        newItem._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of PercentDecimalsValueSet))
        newItem = CType(Clone(newItem), PercentDecimals)
        Return newItem
    End Function

End Class
