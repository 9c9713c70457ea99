' Builds a "place value" exercise set. It picks random numbers within a configured range,
' optionally scales them to decimals, and turns each into an exercise asking for the place value
' of an underlined digit. Generation runs a fixed pipeline: new values, digit splitting, digit
' selection, place-value lookup, exercise creation, then structure building. Update and open rerun
' only the later steps, so existing values are kept. The chosen values are saved to and restored
' from XML together with the round-to selections and the general properties. This lets a saved set
' reopen with the same numbers.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Public Class PlaceValue
    Inherits ExerciseSet
    Private _textAlignment As Enumerations.AlignmentEnumeration = Enumerations.AlignmentEnumeration.Left
    ''' <summary>
    ''' One value set per exercise, kept in the same order as Items so that position x in both
    ''' refers to the same number.
    ''' </summary>
    Private _valueSets As New TCollection(Of PlaceValueValueSet)
    ''' <summary>
    ''' Round-to selections are stored only by their Active flags and matched back by position on
    ''' load.
    ''' </summary>
    Private _roundToCollection As New TCollection(Of PatternItem)
    Private _rangeHigh As Long = 9999
    Private _rangeLow As Long = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    ''' <summary>
    ''' Stored as text rather than a number; it is handed to Utilities.AcquireDecimalMultipliers to
    ''' build the scaling factors used in GenerateNewData.
    ''' </summary>
    Private _decimals As String = "0"

    <Browsable(True)>
    Public Property TextAlignment As Enumerations.AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(value As Enumerations.AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property
    Public ReadOnly Property ValueSets As TCollection(Of PlaceValueValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public ReadOnly Property RoundToCollection() As TCollection(Of PatternItem)
        Get
            Return _roundToCollection
        End Get
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0L, 9999999999999L)>
    Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0L, 9999999999999L)>
    Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True)>
    <TypeConverter(GetType(ZallaLor.MathResourceStudio6.Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(ZallaLor.MathResourceStudio6.Properties.Editors.EditorDecimals), GetType(UITypeEditor))>
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's own options between the base class's initial and final grid properties, so
    ''' the calls must stay in that order.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If

        Dim pe As PropertyEnumerator = Nothing
        Dim peChild As PropertyEnumerator = Nothing

        pe = GetInitialProperties(propGrid)

        ' Formats the validator bounds with group separators in the current culture, for example
        ' "0 to 9,999,999,999,999" in an English culture.
        Dim rangeMessage = CType(0, Long).ToString("N0", CultureInfo.CurrentCulture) & " to " &
                           CType(9999999999999, Long).ToString("N0", CultureInfo.CurrentCulture)
        peChild = propGrid.AppendProperty(pe, 1, "Range High", Me, "RangeHigh", "")
        peChild.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeMessage
        peChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        peChild = propGrid.AppendProperty(pe, 1, "Range Low", Me, "RangeLow", "")
        peChild.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeMessage
        peChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        peChild = propGrid.AppendProperty(pe, 3, "Distribution", Me, "Distribution", "")
        peChild.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        peChild.Property.Value.Look = New PropertyRadioButtonLook()
        ' The row is made as tall as the number of displayed values (two), so each radio button
        ' gets its own line.
        peChild.Property.HeightMultiplier = peChild.Property.Value.GetDisplayedValues().Length
        peChild.Property.Comment =
            "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        peChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        peChild = propGrid.AppendProperty(pe, 8001, "Decimals", Me, "Decimals", "")
        peChild.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        peChild.Property.Comment = "Sets the number of decimal places in each number."

        GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Defaults give a range of 1 to 9999, balanced distribution, whole numbers and an answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "PlaceValue"
        Name = "Place Value"
        Instructions.Text = "Determine the place value of the underlined digit."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Full regeneration; each step depends on the one before it, from fresh values to digits,
    ''' selected digit, place value, exercises and layout.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        ValueToDigits()
        GetSelectedDigitIndex()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Same pipeline as generation but keeps the current values, rebuilding only what is derived
    ''' from them.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ValueToDigits()
        GetSelectedDigitIndex()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' The selected-digit step is not rerun here, unlike in generation and update; exercises and
    ''' layout are rebuilt and refreshed before the base class sees the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        ValueToDigits()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Delegates layout creation to each exercise; called after CreateExercises, since that
    ''' replaces Items.
    ''' </summary>
    Public Sub CreateStructure()
        For Each itmExercise As Items.Exercise In Items
            itmExercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim lowVal As Long = RangeLow
        Dim highVal As Long = RangeHigh
        ' Adjusts the low end against the high end through Utilities.CheckMinValue before any
        ' ranges are built from them.
        lowVal = Utilities.CheckMinValue(lowVal, highVal)

        Dim ranges As TCollection(Of MyMath.DigitRange) = Utilities.SetRanges(lowVal, highVal)
        ' Produces a table of scaling factors indexed by Utilities.GetRandomCounter100, so each
        ' value is scaled by a randomly chosen entry.
        Dim multipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)
        Dim digits As Integer
        Dim isDuplicate As Boolean

        ValueSets.Clear()
        DuplicateCount = 0
        For x As Integer = 0 To NumberOfExercises - 1
            digits = 0
            ' Each exercise gets up to 1001 attempts, counted in digits, to find a value not
            ' already used.
            Do
                Dim newValue As New Decimal(Utilities.GetRandomLong(lowVal, highVal, Distribution, ranges))
                newValue *= multipliers(Utilities.GetRandomCounter100())
                ' Compares against earlier value sets only; when x is 0 the loop is skipped and
                ' isDuplicate keeps its initial False, so the first value is always accepted.
                For y As Integer = 0 To x - 1
                    If newValue = ValueSets(y).DecimalValue Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next
                If isDuplicate = False Then
                    Dim itm As New PlaceValueValueSet()
                    itm.DecimalValue = newValue
                    ValueSets.Add(itm)
                    Exit Do
                Else
                    ' On the final attempt a duplicate is kept anyway and counted. For example, if
                    ' the range holds only 3 distinct values and 5 exercises are requested, the
                    ' last 2 end up as counted duplicates.
                    If digits = 1000 Then
                        Dim itm As New PlaceValueValueSet()
                        itm.DecimalValue = newValue
                        ValueSets.Add(itm)
                        DuplicateCount += 1
                    End If
                End If
                digits += 1
            Loop Until digits > 1000
        Next

        ' Turns the duplicate notice on only when at least one forced duplicate was added.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Sub ValueToDigits()
        For Each itm As PlaceValueValueSet In ValueSets
            itm.ValueToDigits()
        Next
    End Sub

    Private Sub GetSelectedDigitIndex()
        For Each itm As PlaceValueValueSet In ValueSets
            itm.DetermineSelectedDigitIndex()
        Next
    End Sub

    Private Sub SetPlaceValue()
        For Each itm As PlaceValueValueSet In ValueSets
            itm.SetPlaceValue()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch so that each exercise's ExerciseIndex equals the position of its
    ''' value set, which EditItem relies on when updating the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For x As Integer = 0 To ValueSets.Count - 1
            Dim newExercise As New PlaceValueExercise(ValueSets(x))
            newExercise.ExerciseIndex = x
            Items.Add(newExercise)
        Next
    End Sub

    ''' <summary>
    ''' Formatting and numbering come first, then the shared answer-line width, and dimensions last,
    ''' so they are measured with the width just assigned.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each itmExcercise As GeneralExercise In Items
            itmExcercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            itmExcercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each itmExcercise As GeneralExercise In Items
            itmExcercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Gives every answer line the widest label width found. For example, widths of 40, 55 and 30
    ''' all become 55, so the lines align; with no exercises nothing is set.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim maxValue As Integer
        For Each itmExercise As Items.Exercise In Items
            Dim val As Integer = itmExercise.AcquireAnswerLabelWidth()
            If val > maxValue Then maxValue = val
        Next
        For Each itmExercise As Items.Exercise In Items
            itmExercise.AnswerLineWidth = maxValue
            itmExercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders the value sets in a random permutation and then rebuilds the exercises from them,
    ''' so numbering and ExerciseIndex follow the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of PlaceValueValueSet)
        Dim newItemCollection As New Items.ItemCollection
        ' A scrambled list of the indices 0 to Count-1; newValueSets(x) takes the value set at
        ' index(x).
        Dim index As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For x As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(DirectCast(ValueSets(index(x)).Clone(), PlaceValueValueSet))
            newItemCollection.Add(DirectCast(Items(index(x)).Clone(), Items.Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        ' The original collection object is refilled rather than replaced, so anything holding
        ' ValueSets sees the new order.
        For Each itm As PlaceValueValueSet In newValueSets
            ValueSets.Add(DirectCast(itm.Clone(), PlaceValueValueSet))
        Next
        CreateExercises()
        CreateStructure()
    End Sub

#Region " XML Methods "
    ''' <summary>
    ''' Writes a PlaceValue element containing the general properties, the base class content, the
    ''' round-to selections and then every value set, in that order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer = WriteRoundTosCollection(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PlaceValueValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options carry the settings and round-to selections but no value sets, so a reload of options
    ''' alone does not restore specific numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer = WriteRoundTosCollection(writer)
        Return writer
    End Function

    ''' <summary>
    ''' The round-to selections and value sets are located by element name among descendants, not by
    ''' their position in the file.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        Dim iteratorRoundToSelections As XPathNodeIterator
        iteratorRoundToSelections = iterator.Current.SelectDescendants("RoundToSelections",
                                                                        "http://www.zallalor.com", True)
        ReadRoundTosCollection(iteratorRoundToSelections)
        Dim iteratorValueSets As XPathNodeIterator
        iteratorValueSets = iterator.Current.SelectDescendants("ValueSets",
                                                               "http://www.zallalor.com", True)
        ' SelectDescendants starts before its first match; MoveNext lands on the ValueSets
        ' element, and its element children are the individual value sets.
        iteratorValueSets.MoveNext()
        iteratorValueSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
        ' Each value set's own child elements are passed to ReadXml, and the loaded set is
        ' appended to ValueSets.
        If iteratorValueSets.Count > 0 Then
            Do While iteratorValueSets.MoveNext()
                Dim iteratorValueSet As XPathNodeIterator
                Dim valueSet As New PlaceValueValueSet
                iteratorValueSet = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iteratorValueSet)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Reads the round-to selections before the general properties; the lookup is by name, so this
    ''' order need not match the write order in WriteOptions.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Dim iteratorRoundToSelections As XPathNodeIterator
        iteratorRoundToSelections = iterator.Current.SelectDescendants("RoundToSelections",
                                                                       "http://www.zallalor.com", True)
        ReadRoundTosCollection(iteratorRoundToSelections)
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Writes one Selection element per round-to item, holding only its Active flag as "True" or
    ''' "False".
    ''' </summary>
    Private Function WriteRoundTosCollection(writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("RoundToSelections", "http://www.zallalor.com")
        For Each itm As PatternItem In RoundToCollection
            writer.WriteStartElement("Selection")
            writer.WriteAttributeString("selected", CStr(itm.Active))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Restores Active flags by position, so RoundToCollection must already contain at least as
    ''' many items as there are saved Selection elements.
    ''' </summary>
    Private Sub ReadRoundTosCollection(iteratorRoundToSelections As XPathNodeIterator)
        If iteratorRoundToSelections Is Nothing Then Exit Sub
        ' Moves onto the RoundToSelections element so that its children, the Selection elements,
        ' can be enumerated.
        iteratorRoundToSelections.MoveNext()
        iteratorRoundToSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
        If iteratorRoundToSelections.Count > 0 Then
            Dim selectionNodes As XPathNodeIterator
            Dim index As Integer
            Do While iteratorRoundToSelections.MoveNext()
                selectionNodes = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
                ' The unmoved child iterator's Current is the Selection element itself; its first
                ' attribute is "selected", and CBool reads back the text that CStr wrote.
                selectionNodes.Current.MoveToFirstAttribute()
                RoundToCollection(index).Active = CBool(selectionNodes.Current.Value)
                index += 1
            Loop
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns True only when a place value exercise is edited and accepted. In that case the
    ''' answer bank entry at the exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim pvExercise As PlaceValueExercise = TryCast(item, PlaceValueExercise)
                If pvExercise IsNot Nothing Then
                    If pvExercise.Edit() = True Then
                        AnswerBank.ChangeAnswerBank(pvExercise.ExerciseIndex, pvExercise.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim pv As PlaceValue = DirectCast(MemberwiseClone(), PlaceValue)
        ' MemberwiseClone copies field references, so the value set collection is replaced with a
        ' clone to keep the copy's values separate from this set.
        pv._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of PlaceValueValueSet))
        ' Hands the partial copy to the base class Clone overload to finish copying the inherited
        ' state.
        pv = DirectCast(Clone(pv), PlaceValue)
        Return pv
    End Function
End Class
