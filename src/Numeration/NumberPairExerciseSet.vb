Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace Numeration
''' <summary>
''' Worksheet of exercises on pairs of numbers drawn from one range (Greatest Common Factor, Lowest
''' Common Multiple). ValueSets(i) backs Items(i). The two sets' exercise classes share no base
''' beyond Exercise, so their own members (RefreshStructureFormat and the like) are called late-bound.
''' </summary>
Public MustInherit Class NumberPairExerciseSet(Of TValueSet As {NumberPairValueSet, New}, TExercise As Exercise)
    Inherits ValueSetExerciseSet(Of TValueSet, TExercise)

#Region " Properties "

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

    ''' <summary>Only the two numbers are read from the file; the solutions are worked out again.</summary>
    Protected Overrides Sub ApplyOptions(ByVal drawAgain As Boolean)
        If drawAgain Then Exit Sub
        For Each valueSet As TValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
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

    Protected Overrides Function CreateExercise(ByVal valueSet As TValueSet) As TExercise
        Return CType(Activator.CreateInstance(GetType(TExercise), valueSet), TExercise)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As TExercise)
        CObj(exercise).RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

    ''' <summary>The exercises take their answer lines when they are fitted to the column.</summary>
    Protected Overrides Sub MeasureExercise(ByVal exercise As TExercise)
        exercise.CalculateDimensions()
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

    ''' <summary>The shuffled exercises are formatted at once.</summary>
    Public Overrides Sub Shuffle()
        MyBase.Shuffle()
        RefreshStructure()
    End Sub

#End Region

End Class
End Namespace
