Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace Numeration
''' <summary>
''' Worksheet of exercises on pairs of numbers drawn from one range (Greatest Common Factor, Lowest
''' Common Multiple). ValueSets(i) backs Items(i). The two sets' exercise classes share no base
''' beyond Exercise, so their own members (RefreshStructureFormat and the like) are called late-bound.
''' </summary>
Public MustInherit Class NumberPairExerciseSet(Of TValueSet As {NumberPairValueSet, New}, TExercise As Exercise)
    Inherits ExerciseSet

#Region " Class Variables "

    Private _valueSets As New TCollection(Of TValueSet)

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of TValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeHigh() As Integer

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeLow() As Integer = 2

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim level1 As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim enumerator As PropertyEnumerator

        enumerator = propGrid.AppendProperty(level1, 1, "Range High", Me, "RangeHigh", "")
        enumerator.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 9,999."
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(level1, 2, "Range Low", Me, "RangeLow", "")
        enumerator.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 9,999."
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Protected Sub New(ByVal elementName As String, ByVal name As String, ByVal instructions As String, ByVal rangeHigh As Integer)
        Me.ElementName = elementName
        MyBase.Name = name
        Me.Instructions.Text = instructions
        Me.RangeHigh = rangeHigh
        HasAnswerBank = True
        NumberOfExercises = 10
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Only the two numbers are read from the file; the solutions are worked out again.
        For Each valueSet As TValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim min As Integer = RangeLow
        Dim max As Integer = RangeHigh
        min = Utilities.CheckMinValue(min, max)

        ValueSets.Clear()
        DuplicateCount = 0
        Dim valueSet As TValueSet
        Dim counter As Integer
        For i As Integer = 0 To NumberOfExercises - 1
            counter = 0
            Do
                valueSet = New TValueSet
                valueSet.Value1 = MyRandom.Next(min, max + 1)
                valueSet.Value2 = MyRandom.Next(min, max + 1)
                ' A pair is a duplicate of another in either order; after 100 redraws it is kept.
                If Not IsDuplicate(valueSet) OrElse counter = 100 Then
                    If counter = 100 Then DuplicateCount += 1
                    valueSet.CalculateSolution()
                    ValueSets.Add(valueSet)
                    Exit Do
                End If
                counter += 1
            Loop
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Function IsDuplicate(ByVal valueSet As TValueSet) As Boolean
        For Each existing As TValueSet In ValueSets
            If (existing.Value1 = valueSet.Value1 AndAlso existing.Value2 = valueSet.Value2) OrElse
               (existing.Value1 = valueSet.Value2 AndAlso existing.Value2 = valueSet.Value1) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As TExercise = CType(Activator.CreateInstance(GetType(TExercise), ValueSets(i)), TExercise)
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        For Each exercise As Object In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As Exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        ' The lists wrap in what the column leaves beside the numbers and the solution.
        For Each exercise As Object In Items
            exercise.ReCalculateDimensions(columnWidth - 4 - exercise.MaxValuesWidth - 15 - 15 - exercise.MaxSolutionWidth)
        Next
        For Each exercise As Object In Items
            exercise.CreateExpandedLines()
        Next
        SetAnswerLines()
    End Sub

    Public Sub SetAnswerLines()
        For Each exercise As Exercise In Items
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim shuffledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim tempList As New TCollection(Of TValueSet)
        For i As Integer = 0 To ValueSets.Count - 1
            tempList.Add(ValueSets(shuffledIntegers(i)))
        Next
        ValueSets.Clear()
        For Each valueSet As TValueSet In tempList
            ValueSets.Add(valueSet)
        Next
        ' The exercises are rebuilt on the shuffled value sets, so an edit reaches the saved values.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

#End Region

#Region " Xml "

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As TValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Dim valueSet As TValueSet
        Do While iter.MoveNext
            valueSet = New TValueSet
            valueSet.ReadXml(iter.Current.SelectChildren(XPathNodeType.Element))
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As TExercise = TryCast(item, TExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As NumberPairExerciseSet(Of TValueSet, TExercise) = CType(MemberwiseClone(), NumberPairExerciseSet(Of TValueSet, TExercise))
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of TValueSet))
        cln = CType(MyBase.Clone(cln), NumberPairExerciseSet(Of TValueSet, TExercise))
        Return cln
    End Function

#End Region

End Class
End Namespace
