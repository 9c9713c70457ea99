Imports System.ComponentModel
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of number patterns: each shows the first terms of a pattern that grows (or shrinks)
''' by the same step, and the student writes the next term. ValueSets(i) backs Items(i).
''' </summary>
Public Class NumberPatterns
    Inherits ValueSetExerciseSet(Of NumberPatternsValueSet, NumberPatternsExercise)

#Region " Properties "

    ''' <summary>
    ''' The high end of the first-term range; GenerateNewData draws up to StartRangeHigh + 1, so
    ''' this value itself can come up as a first term.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property StartRangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property StartRangeLow As Integer = 1

    ''' <summary>
    ''' A negative step makes each pattern count down: start 50 with step -5 shows "50, 45, 40, 35,"
    ''' and the answer is 30.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property StepRangeHigh As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property StepRangeLow As Integer = 2

    ''' <summary>
    ''' The number of terms shown. The answer is the term one place past these, at index
    ''' NumberOfTerms.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 10)>
    Public Property NumberOfTerms As Integer = 4

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator

        ' Number of Terms uses an up-down editor and carries the ExerciseSetGenerate tag, as the
        ' set's other value rows do.
        current = propGrid.AppendProperty(parent, 2, "Number of Terms", Me, "NumberOfTerms", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets how many terms of each pattern are shown. Valid values: 2 to 10."

        ' Each range is shown as a high and low pair. The last text is the valid range shown to
        ' the user, and it matches the validators on the properties above.
        AppendHighLow(propGrid, parent, "First Term", "StartRangeHigh", "StartRangeLow", "value range", "0 to 999")
        AppendHighLow(propGrid, parent, "Step", "StepRangeHigh", "StepRangeLow", "step range; a negative step counts down", "-99 to 99")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "NumberPatterns"
        Name = "Number Patterns"
        Instructions.Text = "Write the next number in each pattern."
        HasAnswerBank = True
        KeepsOrder = True
        NumberOfExercises = 10
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each pattern starts at a number from the first-term range and moves by a step from the step
    ''' range (never 0 while the range holds another step). Start 3, step 4 and four terms give
    ''' "3, 7, 11, 15," with 19 as the answer.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Each low end goes through CheckMinValue with its high end before any values are drawn,
        ' and the draws below use the result.
        Dim startLow As Integer = MyMath.Utilities.CheckMinValue(StartRangeLow, StartRangeHigh)
        Dim stepLow As Integer = MyMath.Utilities.CheckMinValue(StepRangeLow, StepRangeHigh)

        ValueSets.Clear()
        For i As Integer = 0 To NumberOfExercises - 1
            Dim start As Integer = MyRandom.Next(startLow, StartRangeHigh + 1)
            Dim increment As Integer = MyRandom.Next(stepLow, StepRangeHigh + 1)
            Dim tries As Integer = 0
            ' A zero step would repeat one number, so it is drawn again, up to 100 times. A range
            ' of only 0 still ends with a zero step.
            Do While increment = 0 AndAlso tries < 100
                increment = MyRandom.Next(stepLow, StepRangeHigh + 1)
                tries += 1
            Loop
            Dim terms As New List(Of String)
            For term As Integer = 0 To NumberOfTerms - 1
                ' Term k is start + k * step. "N0" in the current culture groups digits, so 1000
                ' is shown as "1,000" in English cultures.
                terms.Add((start + term * increment).ToString("N0", CultureInfo.CurrentCulture))
            Next
            Dim valueSet As New NumberPatternsValueSet
            ' The terms are joined with ", " and end in a trailing comma where the student writes
            ' the answer. Start 20, step -5 and three terms give "20, 15, 10,".
            valueSet.Pattern = String.Join(", ", terms) & ","
            ' The answer is the term after the last one shown: 20 + 3 * -5 = 5 in that example. It
            ' uses the same format as the terms.
            valueSet.Solution = (start + NumberOfTerms * increment).ToString("N0", CultureInfo.CurrentCulture)
            ValueSets.Add(valueSet)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal valueSet As NumberPatternsValueSet) As NumberPatternsExercise
        Return New NumberPatternsExercise(valueSet)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As NumberPatternsExercise)
        ' The exercise takes the appearance's font, its color and its key color.
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

#End Region

End Class
