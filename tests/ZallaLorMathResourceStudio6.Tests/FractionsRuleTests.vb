Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Fractions

''' <summary>
''' The rules the fraction, percent and ratio activities keep when they make exercises.
''' </summary>
Public Class FractionsRuleTests

    Public Sub New()
        NumberFactsRuleTests.StartWorkspace()
    End Sub

    ''' <summary>The value as an improper fraction {numerator, denominator}; a whole number has denominator 1.</summary>
    Private Shared Function Improper(f As Fraction) As Long()
        ' A whole number is stored with denominator 0, so 1 is used in its place; for example
        ' Fraction(0, 0, 2) gives {2, 1} and Fraction(1, 2, 2) gives {5, 2}.
        Dim d As Long = If(f.Denominator = 0, 1, f.Denominator)
        Return {f.CardinalNumber * d + f.Numerator, d}
    End Function

    ''' <summary>The answer has the value n/d and is a mixed number in lowest terms.</summary>
    Private Shared Sub AssertAnswer(answer As Fraction, n As Long, d As Long)
        ' The values are compared by cross-multiplying, so any equal form passes the first check:
        ' an answer of 3/8 checked against n = 6, d = 16 gives 6 * 8 = 3 * 16.
        Dim a As Long() = Improper(answer)
        Assert.Equal(n * a(1), a(0) * d)
        ' A whole-number answer has numerator 0 and skips the lowest-terms checks.
        If answer.Numerator <> 0 Then
            ' The fraction part must be proper, below one whole, so 5/4 left without its whole
            ' part fails.
            Assert.InRange(answer.Numerator, 1, answer.Denominator - 1)
            ' Counts the shared divisors k from 2 up to the denominator plus one, and there must
            ' be none, so 2/4 fails at k = 2 while 3/8 passes.
            Assert.Equal(0, CInt(Enumerable.Range(2, answer.Denominator).Count(Function(k) answer.Numerator Mod k = 0 AndAlso answer.Denominator Mod k = 0)))
        End If
    End Sub

    <Fact>
    Public Sub DivisionWithWholeNumbersKeepsItsRangesAndOrderAndDivides()
        ' These are fraction-by-whole exercises: first numbers take their denominators from the
        ' list "5|8", and the divisors are wholes from 2 to 4.
        Dim division As New DivisionWholeNumbers With {.NumberOfExercises = 20, .Task = TaskEnumeration.FractionsByWholeNumbers,
            .Denominators = "5|8", .RangeLow = 2, .RangeHigh = 4}
        division.ExerciseSetGenerate()
        Assert.Equal(20, division.Items.Count)
        For Each vs As DivisionWholeNumbersValueSet In division.ValueSets
            Assert.Contains(vs.Fraction1.Denominator, {5, 8})
            Assert.InRange(vs.Fraction1.Numerator, 1, vs.Fraction1.Denominator - 1)
            ' A whole number is a fraction with numerator 0 and its value in CardinalNumber.
            Assert.Equal(0, vs.Fraction2.Numerator)
            Assert.InRange(vs.Fraction2.CardinalNumber, 2, 4)
            ' Dividing n/d by a whole w gives n/(d * w); for example 3/5 divided by 4 is 3/20.
            AssertAnswer(vs.Solution, vs.Fraction1.Numerator, vs.Fraction1.Denominator * vs.Fraction2.CardinalNumber)
        Next
        ' With the task reversed the whole number comes first, and w divided by n/d is w * d / n,
        ' so 2 divided by 3/8 is 16/3, shown as 5 1/3.
        division.Task = TaskEnumeration.WholeNumbersByFractions
        division.ExerciseSetGenerate()
        For Each vs As DivisionWholeNumbersValueSet In division.ValueSets
            Assert.Equal(0, vs.Fraction1.Numerator)
            AssertAnswer(vs.Solution, vs.Fraction1.CardinalNumber * vs.Fraction2.Denominator, vs.Fraction2.Numerator)
        Next
    End Sub

    <Fact>
    Public Sub FractionsWithSignsOrWholeNumbersWorkOutByValue()
        ' The constructor takes numerator, denominator and whole part in that order, so whole is 2
        ' and mixed is 2 1/2.
        Dim whole As New Fraction(0, 0, 2), mixed As New Fraction(1, 2, 2)
        ' 2 - 1/2 = 3/2: a whole minus a fraction.
        Assert.Equal({3L, 2L}, Improper(whole - New Fraction(1, 2, 0)))
        ' A negative whole part makes the whole mixed number negative, so -1 1/2 - 1/2 is -2,
        ' which reads back as -4 over 2.
        Assert.Equal({-4L, 2L}, Improper(New Fraction(1, 2, -1) - New Fraction(1, 2, 0)))
        ' 1/60000 times 30000/60000 is 30000/3600000000 = 1/120000. The product of the
        ' denominators is beyond the Int32 range, so the result is checked through Long.
        Assert.Equal({1L, 120000L}, Improper(New Fraction(1, 60000, 0) * New Fraction(30000, 60000, 0)))
        Dim negative As New Fraction(-7, 2, 0)
        ' -7/2 becomes -3 1/2, with the sign held by the whole part and the fraction part left
        ' positive.
        negative.ToMixedNumber()
        Assert.Equal({-3, 1, 2}, {negative.CardinalNumber, negative.Numerator, negative.Denominator})
        Assert.Equal(-1.5D, New Fraction(-1.5D).ToDecimal())
        ' 2 is below 2 1/2, so both operators and Compare agree.
        Assert.True(whole < mixed)
        Assert.False(whole > mixed)
        Assert.Equal(-1, Fraction.Compare(whole, mixed))
        ' 1 1/2 and 3/2 have the same value, so both <= and >= hold.
        Assert.True(New Fraction(1, 2, 1) <= New Fraction(3, 2, 0))
        Assert.True(New Fraction(1, 2, 1) >= New Fraction(3, 2, 0))
    End Sub

    <Fact>
    Public Sub MixedOperationsSubtractTheSmallerNumberAndDefaultToAddition()
        ' Only subtraction is drawn here, and by default the two numbers share a denominator.
        Dim mixed As New MixedOperations With {.NumberOfExercises = 20, .Operations = OperationEnumerations.Subtraction,
            .Denominators = "3|4|6", .RangeLow = 1, .RangeHigh = 5}
        mixed.ExerciseSetGenerate()
        For Each vs As MixedOperationsValueSet In mixed.ValueSets
            Assert.Equal("subtraction", vs.Operation)
            Assert.Equal(vs.Fraction1.Denominator, vs.Fraction2.Denominator)
            Dim a As Long() = Improper(vs.Fraction1), b As Long() = Improper(vs.Fraction2)
            ' Cross-multiplied, the first number is strictly larger, so no answer is zero or
            ' below.
            Assert.True(a(0) * b(1) > b(0) * a(1))
            ' a/b - c/d is (a*d - c*b)/(b*d), worked on the improper forms.
            AssertAnswer(vs.Solution, a(0) * b(1) - b(0) * a(1), a(1) * b(1))
        Next
        ' With both flags set, each exercise may take either operation, and turning
        ' CommonDenominators off lets the denominators differ.
        mixed.Operations = OperationEnumerations.Multiplication Or OperationEnumerations.Division
        mixed.CommonDenominators = False
        mixed.ExerciseSetGenerate()
        For Each vs As MixedOperationsValueSet In mixed.ValueSets
            Dim a As Long() = Improper(vs.Fraction1), b As Long() = Improper(vs.Fraction2)
            ' Multiplication is a0*b0 over a1*b1; division inverts the second number, giving a0*b1
            ' over a1*b0.
            If vs.Operation = "multiplication" Then AssertAnswer(vs.Solution, a(0) * b(0), a(1) * b(1)) Else AssertAnswer(vs.Solution, a(0) * b(1), a(1) * b(0))
        Next
        ' With no operation flag set, each exercise falls back to addition.
        mixed.Operations = 0
        mixed.ExerciseSetGenerate()
        Assert.All(mixed.ValueSets, Sub(vs) Assert.Equal("addition", vs.Operation))
    End Sub

    <Fact>
    Public Sub MultiplicationWithWholeNumbersRoundsAndLeavesNoRemainders()
        ' Rounding to tens keeps the whole numbers at multiples of 10, so with a high of 94 the
        ' largest is 90.
        Dim multiplication As New MultiplicationXWholeNumbers With {.NumberOfExercises = 20, .Denominators = "3|4",
            .RangeLow = 10, .RangeHigh = 94, .Rounding = RoundingEnumerations.Tens}
        multiplication.ExerciseSetGenerate()
        For Each vs As MultiplicationXWholeNumbersValueSet In multiplication.ValueSets
            Assert.Equal(0, vs.Task)
            Assert.Equal(0, vs.Fraction2.CardinalNumber Mod 10)
            Assert.InRange(vs.Fraction2.CardinalNumber, 10, 90)
            ' A fraction n/d times a whole w is n*w/d; for example 3/4 times 20 is 60/4, which is
            ' 15.
            AssertAnswer(vs.Solution, vs.Fraction1.Numerator * vs.Fraction2.CardinalNumber, vs.Fraction1.Denominator)
        Next
        ' With NoRemainders set, every answer must be a whole number, which shows as a numerator
        ' of 0.
        multiplication.NoRemainders = True
        multiplication.Task = MultiplicationTaskEnumeration.WholeNumbersXFractions
        multiplication.ExerciseSetGenerate()
        For Each vs As MultiplicationXWholeNumbersValueSet In multiplication.ValueSets
            ' Task is stored as a number: 0 for the default task above and 1 for the reversed one.
            Assert.Equal(1, vs.Task)
            Assert.Equal(0, vs.Solution.Numerator)
        Next
    End Sub

    <Fact>
    Public Sub ComparingFractionsAnswersWithTheSignOfTheirValues()
        Dim comparing As New ComparingFractions With {.NumberOfExercises = 30, .IncludeOptions = CType(15, IncludeEnumerations)}
        comparing.ExerciseSetGenerate()
        For Each exercise As ComparingFractionsExercise In comparing.Items
            Dim a As Long() = Improper(exercise.FractionValueGroup.Fractions(0)), b As Long() = Improper(exercise.FractionValueGroup.Fractions(1))
            ' The sign of a0*b1 - b0*a1, shifted up by one, indexes the symbol. For 1/2 against
            ' 2/3 this gives 3 - 4 = -1 and so "<"; equal values give index 1, which is "=".
            Assert.Equal({"<", "=", ">"}(Math.Sign(a(0) * b(1) - b(0) * a(1)) + 1), exercise.AcquireFormattedSolution())
        Next
    End Sub

    <Fact>
    Public Sub FractionGridsGiveLowestTermsOnlyWhenAsked()
        ' Lowest terms is on unless turned off, so grid fractions over 100 come back reduced, for
        ' example 25/100 as 1/4.
        Dim grids As New FractionGrids With {.NumberOfExercises = 20, .Denominators = "100"}
        grids.ExerciseSetGenerate()
        For Each vs As FractionGridsValueSet In grids.ValueSets
            AssertAnswer(vs.Fraction, vs.Fraction.Numerator, vs.Fraction.Denominator)
            ' The answer key shows the fraction exactly as its own ToString does.
            Assert.Equal(vs.Fraction.ToString(), vs.AcquireFormattedSolution())
        Next
        ' Without lowest terms, each fraction keeps the 100 it was drawn over.
        grids.LowestTerms = False
        grids.ExerciseSetGenerate()
        Assert.All(grids.ValueSets, Sub(vs) Assert.Equal(100, vs.Fraction.Denominator))
    End Sub

    <Fact>
    Public Sub TooFewDistinctExercisesAreFilledWithCountedDuplicates()
        ' A low bound above the high bound and a single denominator leave the assertions expecting
        ' one distinct exercise, so two of the three are filled in as duplicates and counted.
        Dim division As New DivisionWholeNumbers With {.NumberOfExercises = 3, .Denominators = "2", .RangeLow = 7, .RangeHigh = 3}
        ' GenerateNewData fills the value sets, and the solutions are calculated in the loop
        ' before their text is read.
        division.GenerateNewData()
        Assert.Equal(3, division.ValueSets.Count)
        Assert.Equal(2, division.DuplicateCount)
        For Each vs As DivisionWholeNumbersValueSet In division.ValueSets
            vs.CalculateSolution()
            Assert.Equal("6", vs.AcquireFormattedSolution())
        Next
    End Sub

    ''' <summary>What the answer key shows after a document is opened comes from what was written.</summary>
    <Fact>
    Public Sub AnswersReadBackAsWritten()
        ' No CalculateSolution runs on this value set, so the 1/3 read back must come from the
        ' written 2/6 together with LowestTerms.
        Dim rectangle As New FractionRectanglesValueSet With {.Fraction = New Fraction(2, 6, 0), .LowestTerms = True}
        ' 20 percent of 46 is 9.2.
        Dim percent As New PercentBasicValueSet With {.NumericValue = 46, .Percent = 20}
        percent.CalculateSolution()
        Dim readRectangle As New FractionRectanglesValueSet, readPercent As New PercentBasicValueSet
        readRectangle.ReadXml(RoundTrip(AddressOf rectangle.WriteXml))
        readPercent.ReadXml(RoundTrip(AddressOf percent.WriteXml))
        Assert.Equal("1/3", readRectangle.AcquireFormattedSolution())
        ' The last argument makes the comparison to six decimal places.
        Assert.Equal(9.2, readPercent.Solution, 6)
    End Sub

    ''' <summary>In lowest terms 4/2 is 2/1, and a subtraction below zero keeps -2/1 after Normalize.</summary>
    <Fact>
    Public Sub AnswersOverOneShowTheirWholeValue()
        Dim improperRectangle As New FractionRectanglesValueSet With {.Fraction = New Fraction(4, 2, 0), .LowestTerms = True}
        ' 4/2 reduces to 2/1, which shows as the whole number 2.
        improperRectangle.CalculateSolution()
        Assert.Equal("2", improperRectangle.AcquireFormattedSolution())
        ' 1/2 - 5/2 is -4/2, which is -2 in lowest terms and shows with no fraction part.
        Dim belowZero As New MixedOperationsValueSet With {.Operation = "subtraction", .Fraction1 = New Fraction(1, 2, 0), .Fraction2 = New Fraction(5, 2, 0)}
        belowZero.CalculateSolution()
        Assert.Equal("-2", belowZero.AcquireFormattedSolution())
    End Sub

    ''' <summary>
    ''' Runs EditItem on the first exercise while a timer types the values into the editor's boxes
    ''' (in the order they sit in its group box) and presses OK, as a person would.
    ''' </summary>
    Private Shared Function EditFirst(exerciseSet As DocData.ExerciseSet, values As String()) As Boolean
        ' Every 100 ms the timer looks for the editor. EditItem shows it modally, and the modal
        ' loop still runs the timer's Tick on this thread.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The most recently opened modal form is taken to be the
                                   ' editor; nothing happens until it exists.
                                   Dim editor As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                   If editor Is Nothing Then Exit Sub
                                   ' The timer is stopped before filling in, so a later tick
                                   ' cannot type into the form a second time.
                                   timer.Stop()
                                   ' These are the text boxes of the first group box in the order
                                   ' of its control collection, and the values must be given in
                                   ' that order.
                                   Dim boxes As List(Of TextBox) = editor.Controls.OfType(Of GroupBox)().First().Controls.OfType(Of TextBox)().ToList()
                                   For i As Integer = 0 To values.Length - 1
                                       boxes(i).Text = values(i)
                                   Next
                                   ' Pressing the accept button closes the editor as OK.
                                   CType(editor.AcceptButton, Button).PerformClick()
                               End Sub
        timer.Start()
        Try
            ' EditItem returns only after the dialog closes, and its Boolean is what the tests
            ' assert.
            Return exerciseSet.EditItem(exerciseSet.Items(0))
        Finally
            ' The timer is disposed in Finally, so a failed edit leaves no timer running into the
            ' next test.
            timer.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub EditingAnExerciseChangesItsNumbersAndAnswer()
        Dim division As New DivisionWholeNumbers With {.NumberOfExercises = 4, .Task = TaskEnumeration.FractionsByWholeNumbers}
        division.ExerciseSetGenerate()
        ' The typed numbers make 3/4 divided by the whole 2, which is 3/8.
        Assert.True(EditFirst(division, {"2", "4", "3"}))
        Assert.Equal("3/8", CType(division.Items(0), Items.Exercise).AcquireFormattedSolution())
        Assert.Equal(2, division.ValueSets(0).Fraction2.CardinalNumber)

        Dim mixed As New MixedOperations With {.NumberOfExercises = 4}
        mixed.ExerciseSetGenerate()
        ' Each number is given as whole part, numerator and denominator, and the default addition
        ' gives 1 1/2 + 2 1/4 = 3 3/4.
        Assert.True(EditFirst(mixed, {"1", "1", "2", "2", "1", "4"}))
        Assert.Equal("3 3/4", CType(mixed.Items(0), Items.Exercise).AcquireFormattedSolution())

        Dim comparing As New ComparingFractions With {.NumberOfExercises = 4}
        comparing.ExerciseSetGenerate()
        ' Blank whole parts leave plain 1/2 and 2/3; 1/2 is the smaller, so the answer is "<".
        Assert.True(EditFirst(comparing, {"", "1", "2", "", "2", "3"}))
        Assert.Equal("<", CType(comparing.Items(0), Items.Exercise).AcquireFormattedSolution())
    End Sub

    ''' <summary>A mixed-number answer typed in the editor is shown in lowest terms, as a generated one is.</summary>
    <Fact>
    Public Sub EditedMixedNumberAnswerIsInLowestTerms()
        ' Setting MixedToImproper to False asks for mixed-number answers.
        Dim mixed As New MixedToImproper With {.NumberOfExercises = 4, .MixedToImproper = False, .AnswersInLowestTerms = True}
        mixed.ExerciseSetGenerate()
        Assert.True(EditFirst(mixed, {"6", "4", "2"}))
        ' The answer must come out reduced, as 2 2/3 and not an equal form such as 2 4/6.
        Assert.Equal("2 2/3", CType(mixed.Items(0), Items.Exercise).AcquireFormattedSolution())
    End Sub

    ''' <summary>A copy of a set (as Copy and Move up/down make it) is edited without changing what the original saves.</summary>
    <Fact>
    Public Sub EditingACopiedSetLeavesTheOriginalAsItWas()
        ' Each set is paired with the values for its first exercise's editor, in box order.
        Dim edits As New Dictionary(Of DocData.ExerciseSet, String()) From {
            {New MultiplicationXWholeNumbers, {"2", "4", "3"}},
            {New DivisionWholeNumbers With {.Task = TaskEnumeration.FractionsByWholeNumbers}, {"2", "4", "3"}},
            {New FractionRectangles, {"9", "7"}},
            {New PercentDecimals, {"9", "7", "3"}},
            {New FractionGrids, {"9", "7"}},
            {New FractionsDecimals, {"9", "7", "3"}},
            {New MixedToImproper, {"9", "7", "3"}}
        }
        For Each edit As KeyValuePair(Of DocData.ExerciseSet, String()) In edits
            edit.Key.ExerciseSetGenerate()
            Dim saved As New StringWriter(), savedAfter As New StringWriter()
            ' The set's XML before the edit, kept to compare against afterward.
            edit.Key.WriteElement(New XmlTextWriter(saved)).Flush()
            ' Only the clone is edited, and the original is written again afterward.
            Assert.True(EditFirst(CType(edit.Key.Clone(), DocData.ExerciseSet), edit.Value))
            edit.Key.WriteElement(New XmlTextWriter(savedAfter)).Flush()
            ' Identical XML means the edit to the clone changed nothing the original saves.
            Assert.Equal(saved.ToString(), savedAfter.ToString())
        Next
    End Sub

    ''' <summary>
    ''' Writes with the given method, parses the text back and returns the element children of the
    ''' written top element, which is the node set ReadXml reads.
    ''' </summary>
    Private Shared Function RoundTrip(write As Func(Of XmlTextWriter, XmlTextWriter)) As Xml.XPath.XPathNodeIterator
        Dim sw As New StringWriter()
        ' The write method returns its writer, which is flushed so that the StringWriter holds all
        ' the text.
        write(New XmlTextWriter(sw)).Flush()
        Dim iterator = New Xml.XPath.XPathDocument(New StringReader(sw.ToString())).CreateNavigator().SelectChildren(Xml.XPath.XPathNodeType.Element)
        ' MoveNext places the iterator on the top element, and its children are returned.
        iterator.MoveNext()
        Return iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
    End Function

End Class
