Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace BasicNumberOperations
''' <summary>
''' Worksheet of match-ups: each exercise lists operations on the left and their answers, scrambled
''' and lettered, on the right. ValueSets(i) backs Items(i).
''' </summary>
Public Class MatchUp
    Inherits DocData.ValueSetExerciseSet(Of MatchUpValueSet, MatchUpExercise)

#Region " Class Variables "


    ''' <summary>
    ''' The width the exercises take: the column width once the set is laid out.
    ''' </summary>
    Private _matchUpWidth As Integer = 300

#End Region

#Region " Properties "

    ''' <summary>
    ''' Operations is treated as a set of flags: GenerateNewData tests each of the four bits on its
    ''' own, so any mix can be chosen at once.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")>
    Public Property Operations As OperationEnumerations = OperationEnumerations.Addition

    ''' <summary>
    ''' The grid keeps NumberOfMatches between 2 and 10; it is the number of operations drawn for
    ''' each exercise.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 10)>
    Public Property NumberOfMatches As Integer = 5

    <Browsable(True), PropertyValueDisplayedAs("Lines", "Letters", "Letters and Lines")>
    Public Property Matching As MatchingEnumeration = MatchingEnumeration.LettersAndLines

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)>
    Public Property FirstValueRangeHigh As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)>
    Public Property FirstValueRangeLow As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)>
    Public Property SecondValueRangeHigh As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)>
    Public Property SecondValueRangeLow As Integer = 1

#End Region

#Region " Properties Window Methods "

    ''' <summary>
    ''' Every row is appended between GetInitialProperties and GetFinalProperties, so the shared
    ''' rows come before and after this set's own rows.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator

        current = propGrid.AppendProperty(parent, 2, "Operations", Me, "Operations", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook
        ' The row is made as tall as its list of displayed values, so each of the four operation
        ' checkboxes gets its own line.
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Selects the operations for the activity. NOTE: If no operation is selected, the activity will default to addition."

        current = propGrid.AppendProperty(parent, 3, "Number of Matches", Me, "NumberOfMatches", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the number of operations to match in each exercise. Valid values: 2 to 10."

        current = propGrid.AppendProperty(parent, 4, "Matching", Me, "Matching", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("list")
        ' Matching is tagged Refresh instead of ExerciseSetGenerate because it only reaches
        ' RefreshStructureFormat and never changes the drawn values.
        current.Property.Tag = PropertyTagEnumeration.Refresh
        current.Property.Comment = "Sets how each operation is matched to its answer: by drawing a line, writing the letter, or both."

        ' Each call appends a high/low pair bound to the named range properties; GenerateNewData
        ' reads these ranges when it draws values.
        AppendHighLow(propGrid, parent, "First Value", "FirstValueRangeHigh", "FirstValueRangeLow", "value range", "0 to 99")
        AppendHighLow(propGrid, parent, "Second Value", "SecondValueRangeHigh", "SecondValueRangeLow", "value range", "0 to 99")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Two exercises by default; KeepsOrder is set and there is no answer bank, because the answers
    ''' are listed inside each exercise.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicNumberOperations.MatchUp"
        Name = "Match-Up"
        Instructions.Text = "Match each problem to its answer."
        HasAnswerBank = False
        KeepsOrder = True
        Appearance.HasAnswerLines = False
        NumberOfExercises = 2
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each exercise gets NumberOfMatches operations drawn from the selected ones. A division's
    ''' first value is the product of the two drawn values, so its answer is whole; a subtraction
    ''' takes the larger value first.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' The selected flags are turned into a list so that one operation can be picked at random
        ' by index for each match.
        Dim selectedOperations As New List(Of OperationEnumeration)
        If (Operations And OperationEnumerations.Addition) = OperationEnumerations.Addition Then selectedOperations.Add(OperationEnumeration.Addition)
        If (Operations And OperationEnumerations.Subtraction) = OperationEnumerations.Subtraction Then selectedOperations.Add(OperationEnumeration.Subtraction)
        If (Operations And OperationEnumerations.Multiplication) = OperationEnumerations.Multiplication Then selectedOperations.Add(OperationEnumeration.Multiplication)
        If (Operations And OperationEnumerations.Division) = OperationEnumerations.Division Then selectedOperations.Add(OperationEnumeration.Division)
        If selectedOperations.Count = 0 Then selectedOperations.Add(OperationEnumeration.Addition)

        ' Each low bound is passed through CheckMinValue together with its high bound before any
        ' value is drawn.
        Dim firstLow As Integer = MyMath.Utilities.CheckMinValue(FirstValueRangeLow, FirstValueRangeHigh)
        Dim secondLow As Integer = MyMath.Utilities.CheckMinValue(SecondValueRangeLow, SecondValueRangeHigh)

        ' Clearing first and adding one value set per pass keeps ValueSets(i) lined up with
        ' exercise i.
        ValueSets.Clear()
        For i As Integer = 0 To NumberOfExercises - 1
            Dim collection As New TCollection(Of OperationValues)
            For j As Integer = 0 To NumberOfMatches - 1
                Dim values As New OperationValues
                values.Operation = selectedOperations(MyRandom.Next(0, selectedOperations.Count))
                values.Value1 = MyRandom.Next(firstLow, FirstValueRangeHigh + 1)
                values.Value2 = MyRandom.Next(secondLow, SecondValueRangeHigh + 1)
                Select Case values.Operation
                    Case OperationEnumeration.Subtraction
                        ' Swapping puts the larger value first so the difference is never
                        ' negative: drawing 3 and 7 gives 7 − 3 = 4.
                        If values.Value2 > values.Value1 Then
                            Dim larger As Integer = values.Value2
                            values.Value2 = values.Value1
                            values.Value1 = larger
                        End If
                    Case OperationEnumeration.Division
                        ' A zero divisor becomes 1. The first value is then replaced by the
                        ' product, so the quotient is the first value that was drawn: drawing 4
                        ' and 6 gives 24 ÷ 6 = 4. Because of this the dividend can go above
                        ' FirstValueRangeHigh, up to 99 × 99.
                        If values.Value2 = 0 Then values.Value2 = 1
                        values.Value1 = values.Value1 * values.Value2
                End Select
                collection.Add(values)
            Next
            ' Each exercise's value set gets its operations, then its solutions and then its
            ' matching indexes, all before it is added to ValueSets.
            Dim valueSet As New MatchUpValueSet
            valueSet.AddOperationValuesCollection(collection)
            valueSet.CalculateSolution()
            valueSet.SetMatchingIndexes()
            ValueSets.Add(valueSet)
        Next
    End Sub

    ''' <summary>
    ''' Each exercise wraps exactly one value set, the one at the same index.
    ''' </summary>
    Protected Overrides Function CreateExercise(ByVal valueSet As MatchUpValueSet) As MatchUpExercise
        Return New MatchUpExercise(valueSet)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As MatchUpExercise)
        ' The current _matchUpWidth is passed every time, so a width stored by
        ' AdjustQuestionsToFitColumnWidth takes effect on the next refresh.
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _matchUpWidth, Matching, 8)
    End Sub

    ''' <summary>
    ''' A match-up spreads its two lists across the whole column it is given.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        ' With several item columns, 8 is taken off the width: a 400-wide column in a two-column
        ' layout gives 392.
        If numberOfItemColumns > 1 Then columnWidth -= 8
        ' When the width is unchanged, the method returns early and the exercises are not rebuilt.
        If columnWidth = _matchUpWidth Then Exit Sub
        _matchUpWidth = columnWidth
        ' RefreshStructure runs RefreshExerciseFormat again, which hands the new width to every
        ' exercise.
        RefreshStructure()
    End Sub

#End Region

End Class
End Namespace
