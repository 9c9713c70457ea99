' Generates and manages a set of one-step fact exercises from two pipe-separated value lists and a
' flags value that selects addition, subtraction, multiplication and division. Generation runs in
' a fixed order: GenerateNewData fills ValueSets, SetSolutions computes each answer,
' CreateExercises wraps each value set in a QuickFactsExercise, and CreateStructure lays them out.
' Opening from XML skips the first step because ReadElement has already filled ValueSets. Shuffle
' and CreateExercises rebuild Items from ValueSets, and the index kept on each item links edits
' back to the answer bank. RefreshStructure restyles the items and makes every answer line as wide
' as the widest answer label.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Items
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Public Class QuickFacts
    Inherits ExerciseSet

#Region " Member Variables "
    ''' <summary>
    ''' Each entry holds one fact's two operands and its operation; Items is rebuilt from this list
    ''' in the same order.
    ''' </summary>
    Private _valueSets As New TCollection(Of QuickFactsValueSet)
    ''' <summary>
    ''' GetSelectedOperationArray treats this value as bit flags, so several operations can be on at
    ''' once.
    ''' </summary>
    Private _operation As QuickFactsOperationEnumerations = QuickFactsOperationEnumerations.Addition
    ''' <summary>
    ''' Holds pipe-separated integers. GetLimitedValuesArray converts each entry with CInt, and the
    ''' random draw passes the same string to Utilities.GetRandomIntegerArray.
    ''' </summary>
    Private _firstValue As String = "1|2|3|4|5|6|7|8|9"
    Private _secondValue As String = "1|2|3|4|5|6|7|8|9"
#End Region


#Region " Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of QuickFactsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")>
    Public Property Operation() As QuickFactsOperationEnumerations
        Get
            Return _operation
        End Get
        Set(ByVal value As QuickFactsOperationEnumerations)
            _operation = value
        End Set
    End Property

    <Browsable(True), TypeConverter(GetType(TypeConverters.ConverterGeneric))>
    <Editor(GetType(Editors.EditorQuickFacts), GetType(UITypeEditor))>
    Public Property FirstValue() As String
        Get
            Return _firstValue
        End Get
        Set(ByVal value As String)
            _firstValue = value
        End Set
    End Property

    <Browsable(True), TypeConverter(GetType(TypeConverters.ConverterGeneric))>
    <Editor(GetType(Editors.EditorQuickFacts), GetType(UITypeEditor))>
    Public Property SecondValue() As String
        Get
            Return _secondValue
        End Get
        Set(ByVal value As String)
            _secondValue = value
        End Set
    End Property
#End Region

#Region " Methods - I Interface "
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim ehGeneral As PropertyEnumerator = Nothing
        Dim ehLast As PropertyEnumerator = Nothing

        ehGeneral = GetInitialProperties(propGrid)
        ' append exercise set properties
        ehLast = propGrid.AppendProperty(ehGeneral, 3, "Exercise Orientation", Me, "Orientation", "")
        ehLast.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        ehLast.Property.Value.Look = New PropertyRadioButtonLook
        ' The row grows to one line per displayed choice so that every radio option is visible.
        ehLast.Property.HeightMultiplier = ehLast.Property.Value.GetDisplayedValues.Length
        ehLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ehLast.Property.Comment = "Sets the exercise orientation."

        ehLast = propGrid.AppendProperty(ehGeneral, 2, "Operation", Me, "Operation", "")
        ehLast.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        ehLast.Property.Value.Look = New PropertyCheckboxLook
        ' The row gets one line per displayed operation, four with the names listed on the
        ' Operation property.
        ehLast.Property.HeightMultiplier = ehLast.Property.Value.GetDisplayedValues.Length
        ehLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ehLast.Property.Comment = "Sets the operations. NOTE: If no operations are selected, the activity will default to the addition operation."

        ehLast = propGrid.AppendProperty(ehGeneral, 1, "First Value", Me, "FirstValue", "")
        ehLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ehLast.Property.Comment = "Specifies the range of first values."

        ehLast = propGrid.AppendProperty(ehGeneral, 1, "Second Value", Me, "SecondValue", "")
        ehLast.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ehLast.Property.Comment = "Specifies the range of second values."

        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        MyBase.New()
        ElementName = "QuickFacts"
        Name = "Quick Facts"
        Instructions.Text = "Calculate."
        ' Enables the answer bank that EditItem updates when an exercise's answer changes.
        HasAnswerBank = True
    End Sub

    Public Overrides Sub ExerciseSetGenerate()
        ' The order matters: solutions need value sets, exercises need solved value sets, and
        ' layout needs exercises.
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' ValueSets already came from ReadElement, so only the solutions and exercises are rebuilt
        ' before restyling.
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

    Public Overrides Sub ExerciseSetUpdate()
        ' Recomputes the answers for the existing value sets without drawing new ones.
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub


    Public Overrides Sub GenerateNewData()

        Dim newValueSet As QuickFactsValueSet
        Dim firstValue As Integer
        Dim secondValue As Integer
        Dim myOperations As ArrayList = New ArrayList
        ' This list holds at least one entry, because GetSelectedOperationArray falls back to
        ' addition.
        myOperations = GetSelectedOperationArray()
        If myOperations.Count = 0 Then Return
        Dim operationCount As Integer
        Dim limitCounter As Integer
        Dim limitTest As Boolean
        Dim myOperation As QuickFactsOperationEnumeration
        Dim indexChoice As Integer
        ' Each array is indexed with draws below 100, so it must hold at least 100 entries built
        ' from the pipe-separated string.
        Dim firstValues As Integer() = Utilities.GetRandomIntegerArray(Me.FirstValue, 100)
        Dim secondValues As Integer() = Utilities.GetRandomIntegerArray(Me.SecondValue, 100)
        ValueSets.Clear()
        DuplicateCount = 0
        ' Up to 1001 attempts are made for each exercise. A fact not yet in ValueSets is added at
        ' once. On the attempt where limitCounter is 1000, the fact is added even if it repeats
        ' and is counted in DuplicateCount; the counter then passes 1000 and the loop ends.
        For i As Integer = 0 To NumberOfExercises - 1
            limitCounter = 0
            Do
                ' get operation
                operationCount = Utilities.GetRandomInteger(0, myOperations.Count)
                myOperation = CType(myOperations(operationCount), QuickFactsOperationEnumeration)
                Select Case myOperation
                    Case QuickFactsOperationEnumeration.Addition
                        indexChoice = MyRandom.Next(100)
                        firstValue = firstValues(indexChoice)
                        indexChoice = MyRandom.Next(100)
                        secondValue = secondValues(indexChoice)
                    Case QuickFactsOperationEnumeration.Subtraction
                        ' Subtraction ignores the 100-entry arrays and scans freshly scrambled
                        ' copies of both lists. It takes the first first value and the first
                        ' second value that does not exceed it. For example, with scrambled firsts
                        ' {3, 7} and seconds {5, 2}, 3 against 5 fails and 3 against 2 passes,
                        ' giving 3 − 2.
                        Dim myFirstValues As Integer() = GetLimitedValuesArray(Me.FirstValue)
                        Dim mySecondValues As Integer() = GetLimitedValuesArray(Me.SecondValue)
                        For a As Integer = 0 To myFirstValues.Length - 1
                            firstValue = myFirstValues(a)
                            For b As Integer = 0 To mySecondValues.Length - 1
                                secondValue = mySecondValues(b)
                                If firstValue >= secondValue Then Exit For
                            Next
                            ' The test is repeated so the outer loop stops as soon as the inner
                            ' loop has found a pair.
                            If firstValue >= secondValue Then Exit For
                        Next
                    Case QuickFactsOperationEnumeration.Multiplication
                        indexChoice = MyRandom.Next(100)
                        firstValue = firstValues(indexChoice)
                        indexChoice = MyRandom.Next(100)
                        secondValue = secondValues(indexChoice)
                    Case QuickFactsOperationEnumeration.Division
                        indexChoice = MyRandom.Next(100)
                        firstValue = firstValues(indexChoice)
                        indexChoice = MyRandom.Next(100)
                        secondValue = secondValues(indexChoice)
                        ' A zero divisor becomes 1. The dividend is then the product of the two
                        ' values, so the quotient equals the drawn first value: drawn 7 and 3 give
                        ' 21 ÷ 3 = 7.
                        If secondValue = 0 Then
                            secondValue = 1
                        End If
                        firstValue *= secondValue
                End Select
                'Create ValueSet with First and Second Values and Operation
                For Each myValueSet As QuickFactsValueSet In ValueSets
                    If firstValue = myValueSet.FirstValue And _
                    secondValue = myValueSet.SecondValue And _
                    myOperation = myValueSet.Operation Then
                        limitTest = True
                        Exit For
                    Else
                        limitTest = False
                    End If
                Next
                If Not limitTest Then
                    newValueSet = New QuickFactsValueSet
                    newValueSet.FirstValue = firstValue
                    newValueSet.SecondValue = secondValue
                    newValueSet.Operation = myOperation
                    ValueSets.Add(newValueSet)
                    Exit Do
                ElseIf limitCounter = 1000 Then
                    newValueSet = New QuickFactsValueSet
                    newValueSet.FirstValue = firstValue
                    newValueSet.SecondValue = secondValue
                    newValueSet.Operation = myOperation
                    ValueSets.Add(newValueSet)
                    DuplicateCount += 1
                End If
                limitCounter += 1
            Loop While limitCounter <= 1000
        Next
        ' ShowDuplicates is set when some facts repeat because no new combination was found within
        ' the attempt limit.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    Private Function GetSelectedOperationArray() As ArrayList
        Dim myOperations As New ArrayList
        ' Each Select tests one bit of the Operation value: 1 is addition, 2 subtraction, 4
        ' multiplication and 8 division. For example, 6 matches only the subtraction and
        ' multiplication cases. A value with none of these bits, such as 0, ends up with addition
        ' alone.
        Select Case CInt(Operation)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                myOperations.Add(QuickFactsOperationEnumeration.Addition)
        End Select
        Select Case CInt(Operation)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                myOperations.Add(QuickFactsOperationEnumeration.Subtraction)
        End Select
        Select Case CInt(Operation)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                myOperations.Add(QuickFactsOperationEnumeration.Multiplication)
        End Select
        Select Case CInt(Operation)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                myOperations.Add(QuickFactsOperationEnumeration.Division)
        End Select
        'If nothing selected, default to addition only
        If myOperations.Count = 0 Then
            myOperations.Add(QuickFactsOperationEnumeration.Addition)
        End If
        Return myOperations
    End Function

    Private Shared Function GetLimitedValuesArray(ByVal valuesString As String) As Integer()

        Dim arrayChceSize As Integer
        Dim valuesArray() As String

        Dim CharArray(0) As Char
        CharArray(0) = "|"c
        ' For example, "1|2|3" splits into three strings, and scrambled indices 2, 0, 1 give the
        ' result {3, 1, 2}. Any entry that CInt cannot convert raises an exception.
        valuesArray = valuesString.Split(CharArray)
        arrayChceSize = valuesArray.Length
        Dim choice As Integer
        Dim values(arrayChceSize - 1) As Integer
        Dim myScrambledIntegerCollection As TCollection(Of Integer) = Utilities.GetScrambledIntegers(arrayChceSize)
        For i As Integer = 0 To values.Length - 1
            choice = myScrambledIntegerCollection(i)
            values(i) = CInt(valuesArray(choice))
        Next
        Return values
    End Function

    Private Sub SetSolutions()
        For Each myValueSet As QuickFactsValueSet In ValueSets
            myValueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Clears Items and creates one exercise per value set, in ValueSets order. ExerciseIndex
    ''' records the position that EditItem uses for the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim exerciseItem As QuickFactsExercise
        For i As Integer = 0 To ValueSets.Count - 1
            exerciseItem = New QuickFactsExercise(ValueSets(i))
            exerciseItem.ExerciseIndex = i
            Items.Add(exerciseItem)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure(Me.Orientation)
        Next
    End Sub


    ''' <summary>
    ''' This loop casts every item to QuickFactsExercise. Formatting comes first so that answer
    ''' label widths are current before SetAnswerLines compares them. Dimensions are calculated
    ''' last, after the answer line widths are set.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exerciseItem As QuickFactsExercise
        For Each exerciseItem In Items
            exerciseItem.Orientation = Me.Orientation
            exerciseItem.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exerciseItem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each exerciseItem In Items
            exerciseItem.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Works in two passes: it finds the widest answer label, then gives every exercise that width.
    ''' For example, label widths 30, 45 and 38 give all three answer lines a width of 45.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim exerciseItem As Exercise
        Dim largestLabel As Integer
        Dim specificLabelSize As Integer
        For Each exerciseItem In Items
            specificLabelSize = exerciseItem.AcquireAnswerLabelWidth()
            If specificLabelSize > largestLabel Then largestLabel = specificLabelSize
        Next
        For Each exerciseItem In Items
            exerciseItem.AnswerLineWidth = largestLabel
            exerciseItem.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders ValueSets by a scrambled index list and rebuilds Items from it, so the new
    ''' exercises get an ExerciseIndex that matches the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim cloneValueSets As New TCollection(Of QuickFactsValueSet)
        Dim cloneItems As New ItemCollection

        Dim myScrambledIntegers As TCollection(Of Integer)
        myScrambledIntegers = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim indexChoice As Integer
        For i As Integer = 0 To ValueSets.Count - 1
            indexChoice = myScrambledIntegers(i)
            cloneValueSets.Add(CType(ValueSets(indexChoice).Clone, QuickFactsValueSet))
            cloneItems.Add(CType(Items(indexChoice).Clone, Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()
        For Each myValueSet As QuickFactsValueSet In cloneValueSets
            ValueSets.Add(CType(myValueSet.Clone, QuickFactsValueSet))
        Next
        CreateExercises()
        CreateStructure()
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The outer element holds the General properties, then the base class content, then a
        ' ValueSets element with one child per value set. The two closing calls end ValueSets and
        ' then the outer element.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Call parent nodes method
        writer = MyBase.WriteElement(writer)
        'Write Elemental Data here
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each myValueSet As QuickFactsValueSet In ValueSets
            writer = myValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        Dim baseNavigator As System.Xml.XPath.XPathNodeIterator
        ' Reads the first ValueSets element found under the current node. Each of its element
        ' children becomes one QuickFactsValueSet, read from that child's own element children and
        ' appended in document order.
        baseNavigator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        baseNavigator.MoveNext()
        baseNavigator = baseNavigator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If baseNavigator.Count > 0 Then
            While baseNavigator.MoveNext
                Dim nav2 As System.Xml.XPath.XPathNodeIterator = baseNavigator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Dim ValueSet As New QuickFactsValueSet
                ValueSet.ReadXml(nav2)
                ValueSets.Add(ValueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Exit Function returns the default False when item is Nothing. For a QuickFacts exercise
        ' whose Edit returns True, the answer bank entry at its ExerciseIndex gets the new
        ' formatted solution.
        If item Is Nothing Then Exit Function
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim qfExercise As QuickFactsExercise = TryCast(item, QuickFactsExercise)
            If qfExercise IsNot Nothing Then
                If qfExercise.Edit Then
                    AnswerBank.ChangeAnswerBank(qfExercise.ExerciseIndex, qfExercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so ValueSets is replaced by its own clone
        ' before the Clone overload that takes the copy fills in the remaining parts.
        Dim cloneMe As QuickFacts = CType(MemberwiseClone(), QuickFacts)
        cloneMe._valueSets = CType(Me._valueSets.Clone(), TCollection(Of QuickFactsValueSet))
        Return CType(Clone(cloneMe), Object)
    End Function
#End Region

End Class
