Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' More exercise families, as a user takes them: chosen from
''' the Activities menu, written as a saved document holds them and read back.
''' </summary>
Public Class ExerciseFamiliesEndTests

    ''' <summary>
    ''' Each row gives the caption picked from the Activities menu and the element name the new set
    ''' must report.
    ''' </summary>
    <Theory>
    <InlineData("Rectangular Coordinates", "Coordinates.RectangularCoordinates")>
    <InlineData("Single Rectangular Coordinates", "Coordinates.SingleRectangularCoordinates")>
    <InlineData("Volume", "Geometry.Volume")>
    <InlineData("Word Problems - Addition", "WordProblems.ProblemsAddition")>
    <InlineData("Word Problems - Subtraction", "WordProblems.ProblemsSubtraction")>
    <InlineData("Word Problems - Multiplication", "WordProblems.ProblemsMultiplication")>
    <InlineData("Word Problems - Division", "WordProblems.ProblemsDivision")>
    <InlineData("Simple Interest", "ConsumerMath.SimpleInterest")>
    <InlineData("Compound Interest", "ConsumerMath.CompoundInterest")>
    <InlineData("Wages", "ConsumerMath.Wages")>
    <InlineData("Shopping Problems", "Money.ShoppingProblems")>
    <InlineData("Measuring Rectangles", "Geometry.MeasuringRectangles")>
    <InlineData("Pythagorean Theorem", "Geometry.Pythagorean.PythagoreanTheorem")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        ' Each test starts its own workspace and disposes it in Finally, so a failed assertion
        ' still closes it.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)
            ' The serialized element is both the input to reading back and the reference the
            ' reread set must reproduce.
            Dim saved As String = NumbersActivitiesTests.ElementXml(added)

            Dim opened As ExerciseSet = ExerciseFamiliesTests.ReadBack(added, saved)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            ' An identical re-serialization shows that the round trip through the saved form lost
            ' or changed nothing.
            Assert.Equal(saved, NumbersActivitiesTests.ElementXml(opened))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each exercise has the asked number of different points, inside the axes: from -max to max
    ''' on four quadrants, from 0 to max on a single one.
    ''' </summary>
    <Theory>
    <InlineData("Rectangular Coordinates", -7)>
    <InlineData("Single Rectangular Coordinates", 0)>
    Public Sub PointsAreDifferentAndInsideTheAxes(listName As String, low As Integer)
        ' The low bound is -7 for four quadrants and 0 for a single quadrant. The high bound is 7
        ' in both cases.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim document As New XmlDocument()
            document.LoadXml(NumbersActivitiesTests.ElementXml(added))
            ' Matching on local-name() finds value sets whatever namespace the writer puts on
            ' them.
            Dim valueSets As XmlNodeList = document.SelectNodes("//*[local-name()='valueSet']")
            Assert.Equal(added.Items.Count, valueSets.Count)
            For Each valueSet As XmlNode In valueSets
                ' Each coordinate element becomes an (x, y) value tuple. CInt throws if an
                ' attribute holds no number.
                Dim points = valueSet.SelectNodes(".//*[local-name()='coordinate']").Cast(Of XmlNode)().
                    Select(Function(e) (CInt(e.Attributes("coordinateX").Value), CInt(e.Attributes("coordinateY").Value))).ToList()
                Assert.Equal(6, points.Count)
                ' Distinct on value tuples compares both components, so a repeated point shrinks
                ' the count below six.
                Assert.Equal(points.Count, points.Distinct().Count())
                Assert.All(points, Sub(p) Assert.InRange(p.Item1, low, 7))
                Assert.All(points, Sub(p) Assert.InRange(p.Item2, low, 7))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Every triangle is a right triangle with whole sides, none longer than the maximum; with a
    ''' maximum below 5 the 3-4-5 triangle stands in.
    ''' </summary>
    <Theory>
    <InlineData(13, 13)>
    <InlineData(30, 30)>
    <InlineData(4, 5)>
    Public Sub PythagoreanSidesAreWholeAndWithinTheMaximum(maximumSide As Integer, longest As Integer)
        ' With a maximum of 4, no right triangle with whole sides fits, so the longest side
        ' allowed is 5.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As Geometry.Pythagorean.PythagoreanTheorem = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Pythagorean Theorem"), Geometry.Pythagorean.PythagoreanTheorem)
            added.MaximumSide = maximumSide
            added.NumberOfExercises = 20
            added.ExerciseSetGenerate()
            Assert.Equal(20, added.Items.Count)
            For Each valueSet As Geometry.Pythagorean.PythagoreanTheoremValueSet In added.ValueSets
                ' A hypotenuse equal to its rounded value is whole.
                Assert.Equal(Math.Round(valueSet.Hypotenuse), valueSet.Hypotenuse)
                ' The lower bound is 5 because 3-4-5 is the smallest right triangle with whole
                ' sides.
                Assert.InRange(valueSet.Hypotenuse, 5D, CDec(longest))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sides are whole quarter inches within their range (a minimum above the maximum comes down
    ''' to it), drawn at that size, with the perimeter and area the key gives.
    ''' </summary>
    <Theory>
    <InlineData(100, 300, 50, 60)>
    <InlineData(400, 200, 80, 80)>
    Public Sub RectanglesAreQuarterInchesWithinTheirRange(minWidth As Integer, maxWidth As Integer, minHeight As Integer, maxHeight As Integer)
        ' The second row has each minimum above its maximum, so the width range collapses to 200
        ' and the height range to 80.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As Geometry.MeasuringRectangles = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Measuring Rectangles"), Geometry.MeasuringRectangles)
            added.MinWidth = minWidth
            added.MaxWidth = maxWidth
            added.MinHeight = minHeight
            added.MaxHeight = maxHeight
            added.NumberOfExercises = 20
            added.ExerciseSetGenerate()
            For Each valueSet As Geometry.MeasuringRectanglesValueSet In added.ValueSets
                ' Width is stored in hundredths of BaseWidth, so a multiple of 25 is a whole
                ' quarter.
                Assert.Equal(0, valueSet.Width Mod 25)
                Assert.InRange(valueSet.Width, Math.Min(minWidth, maxWidth), maxWidth)
                ' Height may run up to 24 past the maximum, enough for the next multiple of 25.
                ' For example, a maximum of 60 admits 75, and 80 admits 100.
                Assert.InRange(valueSet.Height, Math.Min(minHeight, maxHeight), maxHeight + 24)
                Assert.Equal(valueSet.BaseWidth * 100, CDec(valueSet.Width))
                Dim width As New Fractions.Fraction(valueSet.BaseWidth)
                width.Normalize(True)
                ' The key's width must be BaseWidth as a normalized fraction, compared through
                ' ToString.
                Assert.Equal(width.ToString(), valueSet.SolutionWidth.ToString())
                ' Perimeter and area are turned back into decimals by the helper below and
                ' compared with values computed from the base sides.
                Assert.Equal(2 * (valueSet.BaseWidth + valueSet.BaseHeight), Fraction(valueSet.SolutionPerimeter))
                Assert.Equal(valueSet.BaseWidth * valueSet.BaseHeight, Fraction(valueSet.SolutionArea))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the whole part to numerator over denominator. A zero denominator counts as no
    ''' fractional part, so 4 1/2 gives 4.5.
    ''' </summary>
    Private Shared Function Fraction(value As Fractions.Fraction) As Decimal
        Return value.CardinalNumber + If(value.Denominator = 0, 0D, CDec(value.Numerator) / value.Denominator)
    End Function

    ''' <summary>
    ''' The rectangle editor stays open, with a message, while a box holds no number ("1.2.3", then
    ''' an empty height), then takes 4.5 by 1.25 inches.
    ''' </summary>
    <Fact>
    Public Sub RectangleEditorStaysOpenUntilBothSidesAreNumbers()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' Three width/height attempts, fed in order: an unreadable width, then an empty height,
        ' then 4.5 by 1.25.
        Dim entries As New Queue(Of String())({New String() {"1.2.3", "1"}, New String() {"4.5", ""}, New String() {"4.5", "1.25"}})
        Dim messages As Integer = 0
        ' A Windows Forms timer ticks on the UI thread, so it keeps answering while a modal dialog
        ' runs its message loop.
        Dim answerer As New Timer With {.Interval = 200}
        AddHandler answerer.Tick, Sub()
                                      ' Takes the most recently opened modal form, if any.
                                      Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                      If TypeOf dialog Is Geometry.MeasuringRectanglesEditor AndAlso entries.Count > 0 Then
                                          Dim entry As String() = entries.Dequeue()
                                          dialog.Controls.Find("TextBox1", True)(0).Text = entry(0)
                                          dialog.Controls.Find("TextBox2", True)(0).Text = entry(1)
                                          ' The click is posted so it runs after this tick handler
                                          ' returns, not inside it.
                                          dialog.BeginInvoke(New Action(AddressOf CType(dialog.AcceptButton, Button).PerformClick))
                                      ElseIf dialog IsNot Nothing AndAlso Not TypeOf dialog Is Geometry.MeasuringRectanglesEditor Then
                                          messages += 1
                                          dialog.Close()
                                      End If
                                  End Sub
        answerer.Start()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, "Measuring Rectangles")
            Dim exercise As Items.Exercise = CType(added.Items(0), Items.Exercise)
            ' EditItem must report success once the valid entry is accepted.
            Assert.True(added.EditItem(exercise))
            ' Each of the two bad entries must raise exactly one message.
            Assert.Equal(2, messages)
            ' 4.5 by 1.25 gives a perimeter of 2 × 5.75 = 11.5 and an area of 5.625, shown as 11
            ' 1/2 and 5 5/8.
            Assert.Equal("W=4 1/2 H=1 1/4 P=11 1/2 A=5 5/8", exercise.AcquireFormattedSolution())
        Finally
            ' The timer is disposed first so it cannot tick against a workspace that is being
            ' disposed.
            answerer.Dispose()
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each simple-interest problem's answer is the value its template leaves out, worked out as
    ''' principal times rate times time; every unknown comes up in turn.
    ''' </summary>
    <Fact>
    Public Sub SimpleInterestAnswersTheValueItsProblemLeavesOut()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ConsumerMath.SimpleInterest = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Simple Interest"), ConsumerMath.SimpleInterest)
            ' The default set holds exactly five problems, each solving for a different unknown in
            ' order 0 to 4.
            Assert.Equal({0, 1, 2, 3, 4}, added.ValueSets.Select(Function(v) v.SolveFor).ToArray())
            For Each valueSet As ConsumerMath.SimpleInterestValueSet In added.ValueSets
                ' The rate is a percentage. Principal 1000 at rate 5 for time 2 gives 1000 × 5 /
                ' 100 × 2 = 100 interest.
                Assert.Equal(valueSet.Principal * valueSet.Rate / 100 * valueSet.Time, valueSet.Interest)
                Assert.Equal(valueSet.Principal + valueSet.Interest, valueSet.Balance)
                Assert.DoesNotContain("<", valueSet.ProblemText)
                ' The answer must not appear in the problem text, and no "<" may remain in it.
                Assert.DoesNotContain(valueSet.Solution, valueSet.ProblemText)
            Next
            ' Set 0 answers with the interest as currency to two places. Set 3 answers with the
            ' rate followed by "%".
            Assert.Equal(FormatCurrency(added.ValueSets(0).Interest, 2), added.ValueSets(0).Solution)
            Assert.Equal(added.ValueSets(3).Rate & "%", added.ValueSets(3).Solution)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A volume answer names its cubic unit once (the volume label already carries it).
    ''' </summary>
    <Fact>
    Public Sub VolumeAnswersNameTheirUnitOnce()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, "Volume")
            For Each exercise As Items.Exercise In added.Items.OfType(Of Items.Exercise)()
                Dim answer As String = exercise.AcquireFormattedSolution()
                ' Character 179 must occur exactly once in each formatted answer.
                Assert.Equal(1, answer.Count(Function(character) character = Chr(179)))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A division problem's dividend is its divisor times its quotient, even when the quotient's
    ''' minimum is above its maximum.
    ''' </summary>
    <Fact>
    Public Sub DivisionProblemsDivideExactly()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim division As WordProblems.ProblemsDivision = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Word Problems - Division"), WordProblems.ProblemsDivision)
            ' The minimum of 12 is above the maximum of 9, so every quotient must come out as 9.
            division.FirstValueMin = 12
            division.FirstValueMax = 9
            division.NumberOfExercises = 20
            division.ExerciseSetGenerate()
            For Each valueSet As WordProblems.ProblemsDivisionValueSet In division.ValueSets
                ' Value2 is the dividend and Value1 the divisor: a divisor of 4 requires a
                ' dividend of 36.
                Assert.Equal(valueSet.Value2, valueSet.Value1 * valueSet.Result)
                Assert.Equal(9, valueSet.Result)
                Assert.NotEqual(String.Empty, valueSet.Solution)
                Assert.DoesNotContain("<", valueSet.ProblemText)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Round hundreds and thousands written as words end with the hundred or thousand, not with
    ''' "zero".
    ''' </summary>
    <Fact>
    Public Sub AdditionProblemsSpellRoundHundreds()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' The number words are shared settings, so the previous list is saved here and restored in
        ' Finally.
        Dim previousWords As NumberWords = FormWorkspace.AppSettings.NumberWordsActive
        Try
            ' Problems in words look for the word "one" to write one object in the singular.
            FormWorkspace.AppSettings.NumberWordsActive = New NumberWords
            For Each word As String In {"zero", "one"}
                ' The list holds only "zero" and "one", so any other word in the text comes from
                ' the spelling of hundreds and thousands itself.
                FormWorkspace.AppSettings.NumberWordsActive.Numbers.Add(New NumberWord With {.Word = word})
            Next
            Dim addition As WordProblems.ProblemsAddition = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Word Problems - Addition"), WordProblems.ProblemsAddition)
            ' Fixed operands of 300 and 1000 make every problem spell round numbers.
            addition.FirstValueMin = 300
            addition.FirstValueMax = 300
            addition.SecondValueMin = 1000
            addition.SecondValueMax = 1000
            addition.NumberFormat = WordProblems.NumberFormatType.AllNumbersAsWords
            addition.ExerciseSetGenerate()
            For Each valueSet As WordProblems.ProblemsAdditionValueSet In addition.ValueSets
                Assert.Contains("hundred", valueSet.ProblemText)
                ' A round number must not be spelled with a trailing "zero".
                Assert.DoesNotContain("zero", valueSet.ProblemText)
            Next
        Finally
            FormWorkspace.AppSettings.NumberWordsActive = previousWords
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A subtraction problem never goes below zero, even when the subtrahends are the larger
    ''' numbers.
    ''' </summary>
    <Fact>
    Public Sub SubtractionProblemsStayPositive()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim subtraction As WordProblems.ProblemsSubtraction = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Word Problems - Subtraction"), WordProblems.ProblemsSubtraction)
            ' Every second value is larger than every first value.
            subtraction.FirstValueMin = 1
            subtraction.FirstValueMax = 5
            subtraction.SecondValueMin = 6
            subtraction.SecondValueMax = 10
            subtraction.NumberOfExercises = 20
            subtraction.ExerciseSetGenerate()
            For Each valueSet As WordProblems.ProblemsSubtractionValueSet In subtraction.ValueSets
                ' A non-negative Result equal to Value1 - Value2 means the larger drawn number
                ' ends up as Value1: drawing 3 and 8 must give 8 - 3 = 5.
                Assert.Equal(valueSet.Value1 - valueSet.Value2, valueSet.Result)
                Assert.True(valueSet.Result >= 0)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each wages problem answers the value its template leaves out: gross pay is hours times
    ''' rate, and the deduction comes off it.
    ''' </summary>
    <Fact>
    Public Sub WagesAnswerTheValueTheirProblemLeavesOut()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ConsumerMath.Wages = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Wages"), ConsumerMath.Wages)
            added.NumberOfExercises = 6
            added.ExerciseSetGenerate()
            ' Six exercises cycle through all six unknowns, in order 0 to 5.
            Assert.Equal({0, 1, 2, 3, 4, 5}, added.ValueSets.Select(Function(v) v.SolveFor).ToArray())
            For Each valueSet As ConsumerMath.WagesValueSet In added.ValueSets
                Assert.DoesNotContain("<", valueSet.ProblemText)
                Assert.DoesNotContain(valueSet.Solution, valueSet.ProblemText)
            Next
            ' Set 0 answers with the gross pay: hourly rate times hours.
            Dim gross As Decimal = added.ValueSets(0).HourlyRate * added.ValueSets(0).HoursWorked
            Assert.Equal(FormatCurrency(gross, 2), added.ValueSets(0).Solution)
            Dim net As ConsumerMath.WagesValueSet = added.ValueSets(1)
            ' Set 1 answers with the net pay. Rate 10 for 40 hours with a 20% deduction gives 400
            ' × 0.8 = 320.
            Assert.Equal(FormatCurrency(net.HourlyRate * net.HoursWorked * (1 - net.DeductionRate / 100), 2), net.Solution)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counting Money shows units of the current currency collection file, only active ones, and
    ''' its answer is their total; the saved document opens with the same coins.
    ''' </summary>
    <Fact>
    Public Sub CountingMoneyCountsTheActiveUnitsOfTheCurrencyCollection()
        ' A currency collection file is written to the temp folder. Finally deletes it and
        ' restores the path it replaced.
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "currency-collection.xml")
        Dim units As New MyCollections.TCollection(Of Money.CurrencyUnit)
        For Each value As Decimal In {0.05D, 0.25D, 1D}
            ' The unit worth 1 is the only inactive one, so it must never appear in an exercise.
            Dim unit As New Money.CurrencyUnit With {.Value = value, .IsActive = value <> 1D}
            units.Add(unit)
        Next
        Using writer As New XmlTextWriter(filePath, Text.Encoding.UTF8)
            units.WriteXml(writer, "CurrencyUnits")
        End Using
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim previous As String = FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath
        Try
            FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = filePath
            ' The path is switched before the activity is added, so the new set reads the temp
            ' collection.
            Dim added As Money.CountingMoney = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Counting Money"), Money.CountingMoney)
            Assert.True(added.Items.Count > 0)
            Dim document As New XmlDocument()
            document.LoadXml(NumbersActivitiesTests.ElementXml(added))
            For Each valueSet As XmlNode In document.SelectNodes("//*[local-name()='valueSet']")
                ' Every Value element in a value set is a unit shown in that exercise.
                Dim values As List(Of Decimal) = valueSet.SelectNodes(".//*[local-name()='Value']").Cast(Of XmlNode)().Select(Function(v) CDec(v.InnerText)).ToList()
                Assert.InRange(values.Count, added.MinUnits, added.MaxUnits)
                Assert.DoesNotContain(1D, values)
                ' The solution is "$" and the sum formatted to two places: 0.25 + 0.25 + 0.05
                ' gives "$0.55".
                Assert.Equal("$" & values.Sum().ToString("N2"), valueSet.Attributes("solution").Value)
            Next
            Dim saved As String = NumbersActivitiesTests.ElementXml(added)
            ' Reading the saved element back must rebuild the same coins, shown by identical
            ' serialization.
            Assert.Equal(saved, NumbersActivitiesTests.ElementXml(ExerciseFamiliesTests.ReadBack(added, saved)))
        Finally
            FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = previous
            workspace.Dispose()
            File.Delete(filePath)
        End Try
    End Sub

End Class
