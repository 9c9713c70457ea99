' Roots exercise set: generates pairs of a value and a root degree within a configured range,
' turns each pair into a RootsExercise, and saves or restores them as XML. The property grid edits
' the generation settings. Settings tagged ExerciseSetGenerate lead to ExerciseSetGenerate, which
' rebuilds ValueSets, solutions, exercises and layout in that order. RoundAnswersTo is tagged
' ExerciseSetUpdate and only recomputes solutions. ValueSets is the shared state: generation, file
' loading and Shuffle fill it, and CreateExercises derives Items from it by position, so Items and
' ValueSets stay index-aligned.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Globalization
Public Class Roots
    Inherits DocData.ExerciseSet

#Region "Properties"
    ''' <summary>
    ''' Holds one value/root pair per exercise; its order matches Items and the exercise indexes
    ''' assigned in CreateExercises.
    ''' </summary>
    Private _valueSets As New TCollection(Of RootsValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of RootsValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' Read as a bit set by GetSelectedRootsArray, one bit per root from 2 to 6; the checkbox feel
    ''' given in GetProperties lets several roots be ticked at once.
    ''' </summary>
    Private _roots As RootTypeEnumerations = RootTypeEnumerations.Two
    <Browsable(True)> _
    <PropertyValueDisplayedAs("2 - Square", "3 - Cube", "4", "5", "6")> _
    Public Property Roots() As RootTypeEnumerations
        Get
            Return _roots
        End Get
        Set(ByVal value As RootTypeEnumerations)
            _roots = value
        End Set
    End Property
    ''' <summary>
    ''' The validator holds this to 0 through 999999, but nothing here keeps it above RangeLow;
    ''' GenerateNewData passes both bounds through Utilities.CheckMinValue before use.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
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
    ''' When True, GenerateNewData draws each value with Utilities.GetNonFractionalRootValue for the
    ''' chosen root instead of taking any distributed integer in range.
    ''' </summary>
    Private _nonFractional As Boolean = True
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property NonFractional() As Boolean
        Get
            Return _nonFractional
        End Get
        Set(ByVal value As Boolean)
            _nonFractional = value
        End Set
    End Property
    ''' <summary>
    ''' Copied into each value set as RoundSolutionTo by SetSolutions; limited to 0 through 12
    ''' decimal places.
    ''' </summary>
    Private _roundAnswersTo As Integer = 3
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 12)> _
    Public Property RoundAnswersTo() As Integer
        Get
            Return _roundAnswersTo
        End Get
        Set(ByVal value As Integer)
            _roundAnswersTo = value
        End Set
    End Property
#End Region

#Region "OptionsPane"
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim initialpe As PropertyEnumerator = GetInitialProperties(propGrid)
        ' Row height equals the number of displayed choices (five), so every root degree shows as
        ' its own checkbox.
        Dim pe As PropertyEnumerator = propGrid.AppendProperty(initialpe, 2, "Roots", Me, "Roots", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook()
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets the root values to find. NOTE: If no roots are selected, the activity will default to the square root."
        ' Built once for both range comments; in an en-US culture it reads "0 to 999,999",
        ' matching the validator limits on RangeHigh and RangeLow.
        Dim rangeText As String = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", CultureInfo.CurrentCulture)
        pe = propGrid.AppendProperty(initialpe, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe = propGrid.AppendProperty(initialpe, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe = propGrid.AppendProperty(initialpe, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New PropertyRadioButtonLook()
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe = propGrid.AppendProperty(initialpe, 2, "Non Fractional Solutions", Me, "NonFractional", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New PropertyCheckboxLook()
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe.Property.Comment = "Sets whether questions will resolve to decimal values."
        pe = propGrid.AppendProperty(initialpe, 1, "Round Answers To", Me, "RoundAnswersTo", "")
        ' Tagged ExerciseSetUpdate rather than ExerciseSetGenerate, so changing the rounding keeps
        ' the current values and only recalculates solutions.
        pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Determines the maximum number of decimal places solution values should be rounded to. Valid values are 0 to 12."
        GetFinalProperties(propGrid)
    End Sub
#End Region
#Region "Methods"
    Public Sub New()
        ElementName = "Roots"
        Name = "Roots"
        Instructions.Text = "Calculate the root of each value."
        HasAnswerBank = True
    End Sub
    ''' <summary>
    ''' New data must exist before SetSolutions runs, and exercises must be rebuilt from the new
    ''' ValueSets before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already comes from ReadElement, so no new data is generated;
    ''' solutions are recalculated and the exercises rebuilt and formatted for display.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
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
    ''' Keeps the existing values and only reapplies RoundAnswersTo to each solution.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub
    Public Overrides Sub GenerateNewData()
        ' Each exercise gets up to maxAttempts + 1 draws (x runs 0 through 1000) to find a
        ' value/root pair not already used.
        Const maxAttempts As Integer = 1000
        Dim valueSet As RootsValueSet
        Dim n As Integer
        Dim x As Integer
        Dim isDuplicate As Boolean
        Dim lowEnd As Integer = RangeLow
        Dim highEnd As Integer = RangeHigh
        Dim aroots As New ArrayList()
        aroots = GetSelectedRootsArray()
        If aroots.Count = 0 Then Exit Sub
        lowEnd = Utilities.CheckMinValue(lowEnd, highEnd)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(lowEnd, highEnd)
        ValueSets.Clear()
        DuplicateCount = 0
        ' Exactly one value set is added per pass, either the first unique pair or the pair from
        ' the final draw, so ValueSets(i) exists for every i below index.
        For index As Integer = 0 To NumberOfExercises - 1
            x = 0
            Do
                ' Used as an index into aroots, so the result must lie from 0 to aroots.Count - 1.
                Dim rootSelect As Integer = Utilities.GetRandomInteger(0, aroots.Count)
                Dim root As Integer = CInt(aroots(rootSelect))
                If NonFractional = False Then
                    n = Utilities.GetDistributedRandomInteger(lowEnd, highEnd, Distribution, ranges)
                Else
                    n = Utilities.GetNonFractionalRootValue(lowEnd, highEnd, Distribution, ranges, root)
                End If
                ' A pair is a duplicate only if both value and root match an earlier set, so 64 as
                ' a square root and 64 as a cube root are distinct. At index 0 this loop does not
                ' run and isDuplicate keeps its initial False.
                For i As Integer = 0 To index - 1
                    If n = ValueSets(i).NumericValue And root = ValueSets(i).Root Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next
                If isDuplicate = False Then
                    valueSet = New RootsValueSet
                    valueSet.NumericValue = n
                    valueSet.Root = root
                    ValueSets.Add(valueSet)
                    Exit Do
                ElseIf x = maxAttempts Then
                    valueSet = New RootsValueSet
                    valueSet.NumericValue = n
                    valueSet.Root = root
                    ValueSets.Add(valueSet)
                    DuplicateCount += 1
                End If
                x += 1
            Loop While x <= maxAttempts
        Next
        ' Any forced duplicate switches ShowDuplicates on; it is never switched off here.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Each Select tests one bit of Roots: odd values give root 2, bit value 2 gives 3, 4 gives 4,
    ''' 8 gives 5 and 16 gives 6. For example, Roots = 5 (binary 101) yields 2 and 4. Values with
    ''' none of these bits, such as 0, fall back to square roots only, as the grid comment states.
    ''' </summary>
    Private Function GetSelectedRootsArray() As ArrayList
        Dim aroots As New ArrayList
        Select Case CInt(Roots)
            Case 1, 3, 5, 7, 9, 11, 13, 15, 17, 19, 21, 23, 25, 27, 29, 31
                aroots.Add(2)
        End Select
        Select Case CInt(Roots)
            Case 2, 3, 6, 7, 10, 11, 14, 15, 18, 19, 22, 23, 26, 27, 30, 31
                aroots.Add(3)
        End Select
        Select Case CInt(Roots)
            Case 4, 5, 6, 7, 12, 13, 14, 15, 20, 21, 22, 23, 28, 29, 30, 31
                aroots.Add(4)
        End Select
        Select Case CInt(Roots)
            Case 8, 9, 10, 11, 12, 13, 14, 15, 24, 25, 26, 27, 28, 29, 30, 31
                aroots.Add(5)
        End Select
        Select Case CInt(Roots)
            Case 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31
                aroots.Add(6)
        End Select
        If aroots.Count = 0 Then aroots.Add(2)
        Return aroots
    End Function

    ''' <summary>
    ''' Must run after any change to ValueSets or RoundAnswersTo, because the rounding is stored on
    ''' each value set before its solution is computed.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueset As RootsValueSet In ValueSets
            valueset.RoundSolutionTo = RoundAnswersTo
            valueset.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Discards all current items and builds one RootsExercise per value set, setting ExerciseIndex
    ''' by position; EditItem relies on that index to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New RootsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub
    
    Public Sub CreateStructure()
        For Each item As Exercise In Items
            item.CreateStructure()
        Next
    End Sub
    
    ''' <summary>
    ''' Assumes every item is a RootsExercise; applies appearance and numbering fonts and colors,
    ''' then computes dimensions and answer-line settings.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each item As Exercise In Items
            CType(item, RootsExercise).RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            CType(item, RootsExercise).RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            CType(item, RootsExercise).CalculateDimensions()
            CType(item, RootsExercise).SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' Reorders ValueSets by a scrambled index list, then rebuilds Items from the new order so
    ''' exercises and value sets stay aligned.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim tempValueSet As New TCollection(Of RootsValueSet)
        Dim tempItems As New ItemCollection
        Dim ia As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            tempValueSet.Add(CType(ValueSets(ia(i)).Clone, RootsValueSet))
            tempItems.Add(CType(Items(ia(i)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()
        ' The temporary clones are cloned again when copied back, so ValueSets holds no objects
        ' shared with tempValueSet.
        For Each item As RootsValueSet In tempValueSet
            ValueSets.Add(CType(item.Clone, RootsValueSet))
        Next
        CreateExercises()
        CreateStructure()
    End Sub
#End Region

#Region "Serialization"
    ''' <summary>
    ''' Writes the set element, its General properties, the base content and then a ValueSets
    ''' element with one child per value set; ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each pair As RootsValueSet In ValueSets
            writer = pair.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves settings only; unlike WriteElement, no value sets are written.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            ' Only the first ValueSets descendant is used; each of its child elements becomes one
            ' RootsValueSet, appended to ValueSets in document order.
            Dim exeI As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            exeI.MoveNext()
            exeI = exeI.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If exeI.Count > 0 Then
                While exeI.MoveNext
                    Dim valueSetIterator As Xml.XPath.XPathNodeIterator = exeI.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    Dim valueset As New RootsValueSet
                    valueset.ReadXml(valueSetIterator)
                    ValueSets.Add(valueset)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Returns True only when the item is a RootsExercise whose edit was confirmed; the answer bank
    ''' entry at that exercise's index is then replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As RootsExercise = TryCast(item, RootsExercise)
                If exercise Is Nothing = False Then
                    If exercise.Edit() = True Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
#Region "Cloning"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so the copy is given its own collection from
        ' ValueSets.Clone before the base class finishes cloning it.
        Dim tRoots As Roots = CType(MemberwiseClone(), Roots)
        tRoots._valueSets = CType(ValueSets.Clone, TCollection(Of RootsValueSet))
        tRoots = CType(MyBase.Clone(tRoots), Roots)
        Return tRoots
    End Function
#End Region
End Class
