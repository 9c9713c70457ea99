Imports System.Reflection
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' The activities of graphs, coordinates, algebra, puzzles and custom word problems.
''' </summary>
Public Class GraphsPuzzlesAlgebraTests

#Region " Through the main window "
    ''' <summary>
    ''' Chooses the activity in the Activities menu, saves the document the way Save does and opens
    ''' it again in a new tab: the opened activity writes the same exercises.
    ''' </summary>
    <Theory>
    <InlineData("Bar Graphs - Graph Paper", "GraphPaper.BarGraphs")>
    <InlineData("Line Graphs - Graph Paper", "GraphPaper.LineGraphs")>
    <InlineData("XY Graphs", "GraphPaper.XYGraphs")>
    <InlineData("Bar Graphs", "MakeABarGraph.BarGraphs")>
    <InlineData("Line Graphs", "MakeALineGraph.LineGraphs")>
    <InlineData("Plot Lines", "Coordinates.PlotLines")>
    <InlineData("Slope-Intercept Form", "Coordinates.SlopeIntercept")>
    <InlineData("Equations - Defined Variable", "Algebra.EquationsDefinedVariable")>
    <InlineData("Inequalities", "Algebra.Inequalities")>
    <InlineData("Across-Downs", "Puzzles.AcrossDowns")>
    <InlineData("Addition Box", "Puzzles.AdditionBox")>
    <InlineData("Multiplication Box", "Puzzles.MultiplicationBox")>
    <InlineData("Secret Trails", "Puzzles.SecretTrails")>
    <InlineData("Sudoku", "Puzzles.Sudoku")>
    <InlineData("Custom Word Problems", "CustomWordProblems.MyWordProblems")>
    Public Sub ActivityFromTheListIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        ' Each case starts its own workspace and disposes of it in Finally.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' Defaults that draw repeats bring up the modal notice; left unanswered it would hold the run.
        Dim closer As Timer = TimeMeasureGeometryActivityTests.CloseMessageBoxes(New List(Of String))
        ' The file is named after the element, so each case writes its own temporary file.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), elementName & ".mrd")
        Try
            Dim added As Element = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' The menu entry must add the activity named by elementName, with at least one
            ' exercise.
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)

            ' SaveDocument is what Save runs once the path is known; called straight, a failure
            ' shows here instead of falling back to the save-as dialog.
            Dim xml As String = NumbersActivitiesTests.ElementXml(added)
            ' The path is set on the view first, as Save does before calling SaveDocument.
            view.FilePath = path
            Using stream As FileStream = File.Create(path)
                ' Run calls SaveDocument by name on the view; True means the document was written
                ' to the stream.
                Assert.True(CBool(DocumentTests.Run(view, "SaveDocument", stream)))
            End Using
            ' The view is marked unchanged through reflection, so closing it goes ahead as for a
            ' saved document.
            GetType(UDocumentView).GetProperty("DocumentIsChanged", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(view, False)
            workspace.CloseActiveDocument()
            workspace.OpenDocument(path)
            ' Lets the pending window messages of the newly opened tab run before its view is
            ' read.
            Application.DoEvents()

            Dim opened As Element = TimeMeasureGeometryActivityTests.SelectedView(workspace).DocumentData.Sections(0).DataElements(0)
            ' A different object with the same exercise count and the same XML shows the activity
            ' was rebuilt from the file.
            Assert.NotSame(added, opened)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(xml, NumbersActivitiesTests.ElementXml(opened))
        Finally
            closer.Dispose()
            workspace.Dispose()
            ' The temporary file is removed whether or not the test passed.
            If File.Exists(path) Then File.Delete(path)
        End Try
    End Sub
#End Region

#Region " Rules "
    ''' <summary>
    ''' Parses an activity's XML so that tests can query it by element and attribute names.
    ''' </summary>
    Private Shared Function Written(element As Element) As XDocument
        Return XDocument.Parse(NumbersActivitiesTests.ElementXml(element))
    End Function

    ''' <summary>
    ''' The number of ways to fill the blanks (0) of a 9 x 9 grid, counting no further than 2; the
    ''' blank with the fewest possible digits is tried first.
    ''' </summary>
    Private Shared Function Solutions(grid As Integer()) As Integer
        ' best holds the blank to try next and bestDigits its candidates; Nothing marks that no
        ' blank has been seen yet.
        Dim best As Integer = -1
        Dim bestDigits As Integer() = Nothing
        For position As Integer = 0 To 80
            If grid(position) <> 0 Then Continue For
            Dim r As Integer = position \ 9, c As Integer = position Mod 9
            ' A digit is a candidate when it appears nowhere in the cell's row, column or 3 x 3
            ' box. The box term walks i = 0 to 8 over three rows of three, so position 40 (row 4,
            ' column 4) checks rows 3 to 5 and columns 3 to 5.
            Dim digits As Integer() = Enumerable.Range(1, 9).Where(Function(d) Enumerable.Range(0, 9).All(Function(i) grid(r * 9 + i) <> d AndAlso
                grid(i * 9 + c) <> d AndAlso grid(((r \ 3) * 3 + i \ 3) * 9 + (c \ 3) * 3 + i Mod 3) <> d)).ToArray()
            ' The first blank sets the choice, and only a strictly shorter candidate list replaces
            ' it. A blank with no candidates runs no loop below and so counts 0.
            If bestDigits Is Nothing OrElse digits.Length < bestDigits.Length Then best = position : bestDigits = digits
        Next
        ' No blanks left means the grid itself is one complete solution.
        If best < 0 Then Return 1
        Dim count As Integer = 0
        For Each digit As Integer In bestDigits
            ' Each candidate is placed, counted recursively, then cleared, so the caller's array
            ' is as it was when the call returns.
            grid(best) = digit
            count += Solutions(grid)
            grid(best) = 0
            ' Counting stops once it passes 1, since only whether the solution is unique matters.
            If count > 1 Then Exit For
        Next
        Return count
    End Function

    <Fact>
    Public Sub SudokuIsAFullGridWhoseHiddenCellsHaveOneSolution()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ' Both levels run on the same activity, which is regenerated after each change of
            ' level.
            Dim sudoku As Puzzles.Sudoku = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Sudoku"), Puzzles.Sudoku)
            For Each level As GameLevelEnum In {GameLevelEnum.VeryEasy, GameLevelEnum.Hard}
                sudoku.DifficultyLevel = level
                sudoku.ExerciseSetGenerate()
                ' The 81 items of the first value set are the cells row by row, each with its
                ' digit and whether it is hidden.
                Dim cells = Written(sudoku).Descendants().First(Function(e) e.Name.LocalName = "valueSet").Descendants().Where(Function(e) e.Name.LocalName = "item").ToList()
                Assert.Equal(81, cells.Count)
                Dim answers As Integer() = cells.Select(Function(cell) CInt(cell.Attribute("value").Value)).ToArray()
                For i As Integer = 0 To 8
                    ' The loop index is copied for use in the lambdas below.
                    Dim n As Integer = i
                    ' Row n, column n and box n must each hold 1 to 9 exactly once; in the box
                    ' line, n picks the box and j walks its cells.
                    Assert.Equal(Enumerable.Range(1, 9), Enumerable.Range(0, 9).Select(Function(j) answers(n * 9 + j)).OrderBy(Function(v) v))
                    Assert.Equal(Enumerable.Range(1, 9), Enumerable.Range(0, 9).Select(Function(j) answers(j * 9 + n)).OrderBy(Function(v) v))
                    Assert.Equal(Enumerable.Range(1, 9), Enumerable.Range(0, 9).Select(Function(j) answers(((n \ 3) * 3 + j \ 3) * 9 + (n Mod 3) * 3 + j Mod 3)).OrderBy(Function(v) v))
                Next
                Dim hidden As Boolean() = cells.Select(Function(cell) CBool(cell.Attribute("isAnswer").Value)).ToArray()
                ' Very easy hides 35 cells and hard hides 54.
                Assert.Equal(If(level = GameLevelEnum.VeryEasy, 35, 54), hidden.Count(Function(h) h))
                ' Hidden cells become blanks, and the clues that remain must allow exactly one
                ' filling.
                Dim puzzle As Integer() = Enumerable.Range(0, 81).Select(Function(i) If(hidden(i), 0, answers(i))).ToArray()
                Assert.Equal(1, Solutions(puzzle))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub PlotLinesPointsAreWholeNumberPointsOfTheirLineInsideTheGrid()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim plotLines As Coordinates.PlotLines = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Plot Lines"), Coordinates.PlotLines)
            ' Points are kept within -5 to 5 on both axes, with up to three per line.
            plotLines.QuadrantPoints = 5
            plotLines.NumberOfPoints = 3
            plotLines.ExerciseSetGenerate()
            Dim valueSets = Written(plotLines).Descendants().Where(Function(e) e.Name.LocalName = "valueSet").ToList()
            Assert.Equal(plotLines.NumberOfExercises, valueSets.Count)
            For Each valueSet As XElement In valueSets
                Dim slope As Single = Single.Parse(valueSet.Attribute("slope").Value, Globalization.CultureInfo.InvariantCulture)
                Dim intercept As Integer = CInt(valueSet.Attribute("intercept").Value)
                Dim points = valueSet.Descendants().Where(Function(e) e.Name.LocalName = "coordinate").ToList()
                Assert.InRange(points.Count, 1, 3)
                For Each point As XElement In points
                    Dim x As Single = Single.Parse(point.Attribute("x").Value, Globalization.CultureInfo.InvariantCulture)
                    Dim y As Single = Single.Parse(point.Attribute("y").Value, Globalization.CultureInfo.InvariantCulture)
                    ' Each point must lie exactly on y = slope * x + intercept, with whole-number
                    ' coordinates.
                    Assert.Equal(slope * x + intercept, y)
                    Assert.Equal(Math.Truncate(x), x)
                    Assert.Equal(Math.Truncate(y), y)
                    Assert.InRange(x, -5, 5)
                    Assert.InRange(y, -5, 5)
                Next
            Next
            ' A single point's solution is written as an ordered pair with a comma and a space.
            Dim point1 As New Coordinates.PlotLinesCoordinate With {.CoordinateX = -3, .CoordinateY = 4}
            point1.CalculateSolution()
            Assert.Equal("(-3, 4)", point1.Solution)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DefinedVariableExpressionIsCalculatedAndShownWithTheLetter()
        ' Answers keep at most two decimal places, and y is the letter the expression shows for
        ' its variable.
        Dim expression As New Algebra.EquationsDefinedVariableExpression With {.MaxDecimalPlaces = 2, .VariableLetter = "y", .PreventConsecutiveSymbols = True}
        Dim types As AlgebraComponentTypeEnumeration() = {AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.LeftParenthesis,
            AlgebraComponentTypeEnumeration.Variable, AlgebraComponentTypeEnumeration.SymbolAddition, AlgebraComponentTypeEnumeration.NumberInteger,
            AlgebraComponentTypeEnumeration.RightParenthesis, AlgebraComponentTypeEnumeration.SymbolDivision, AlgebraComponentTypeEnumeration.NumberInteger}
        ' The Variable component carries the value -3 given to y.
        Dim values As String() = {"2", "(", "-3", "+", "-5", ")", "/", "3"}
        For i As Integer = 0 To types.Length - 1
            expression.ParseComponents.Add(New Algebra.ParseComponent(types(i), values(i)))
        Next
        ' SetParseValue runs after the components change and before CalculateSolution reads them.
        expression.SetParseValue()
        ' 2(y + -5) / 3 with y = -3 is -16/3, kept to two places.
        Assert.True(expression.CalculateSolution())
        Assert.Equal(-5.33D, expression.SolutionValue)
        Assert.Equal("-5.33", expression.Solution)

        ' The last component is the divisor; with 0 there, CalculateSolution reports failure and
        ' leaves the answer empty.
        expression.ParseComponents(7).Value = "0"
        expression.SetParseValue()
        Assert.False(expression.CalculateSolution())
        Assert.Equal(String.Empty, expression.Answer)
    End Sub

    ''' <summary>Dividing by a negative number reverses the answer's symbol, and an opened sheet keeps it.</summary>
    <Fact>
    Public Sub ReversedInequalityAnswersAreKeptOnOpen()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim closer As Timer = TimeMeasureGeometryActivityTests.CloseMessageBoxes(New List(Of String))
        Try
            Dim added As Algebra.Inequalities = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Inequalities"), Algebra.Inequalities)
            ' Division with negative values allowed produces exercises that divide by a negative
            ' number.
            added.Operation = InequalitiesOperationsEnumeration.Division
            added.AllowNegativeValues = True
            added.ExerciseSetGenerate()
            ' ReadBack builds a new set from the written XML, so the comparison covers what an
            ' opened sheet shows.
            Dim opened As ExerciseSet = ExerciseFamiliesTests.ReadBack(added, NumbersActivitiesTests.ElementXml(added))
            Assert.Equal(added.Items.Cast(Of Items.Exercise)().Select(Function(exercise) exercise.AcquireFormattedSolution()),
                         opened.Items.Cast(Of Items.Exercise)().Select(Function(exercise) exercise.AcquireFormattedSolution()))
        Finally
            closer.Dispose()
            workspace.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub WordProblemTemplateFormulaUsesTheNumbersOfTheQuestion()
        ' A tag such as <num1(3:15)> names a number and its range, and the formula refers to it by
        ' the short form <num1>.
        Dim template As New CustomWordProblems.WordProblemTemplate With {
            .QuestionTemplate = "<nm1> can cycle <num1(3:15)> miles per hour. How far in <num2(2:20)> hours?", .Formula = "<num1>*<num2>"}
        ' Parsing creates one tag for each template tag, keyed by its short form.
        template.ParseTemplateTags()
        ' Fixed values replace the drawn ones, so the answer is known in advance: 12 * 7 = 84.
        template.TemplateTags.First(Function(tag) tag.Key = "<num1>").Value = "12"
        template.TemplateTags.First(Function(tag) tag.Key = "<num2>").Value = "7"
        ' Formula tags are parsed after the values are set, so the formula uses 12 and 7.
        template.ParseFormulaTags()
        template.CalculateAnswer()
        Assert.Equal("84", template.Solution)
    End Sub

    ''' <summary>
    ''' The default concrete problem: 60 ft by 60 ft by 6 in, less a pool 10 yd across, needs
    ''' (3600 - 706.86) * 6 / 324 = 53.58 cubic yards, 54 when whole.
    ''' </summary>
    <Fact>
    Public Sub DefaultConcreteProblemGivesCubicYards()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim problems As CustomWordProblems.MyWordProblems = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Custom Word Problems"), CustomWordProblems.MyWordProblems)
            ' A clone of the concrete template is edited, so the activity's own template list
            ' stays unchanged.
            Dim template As CustomWordProblems.WordProblemTemplate = CType(problems.ProblemTemplates.Cast(Of CustomWordProblems.WordProblemTemplate)().First(Function(t) t.QuestionTemplate.Contains("concrete")).Clone(), CustomWordProblems.WordProblemTemplate)
            template.ParseTemplateTags()
            ' Each pair is a tag key and the value it is given.
            For Each value As String() In {({"<num1>", "60"}), ({"<num2>", "60"}), ({"<num3>", "6"}), ({"<num4>", "10"})}
                template.TemplateTags.First(Function(tag) tag.Key = value(0)).Value = value(1)
            Next
            template.ParseFormulaTags()
            template.CalculateAnswer()
            Assert.Equal("54", template.Solution)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>A plot line's slope of one half, saved, reads back as one half where the decimal separator is a comma.</summary>
    <Fact>
    Public Sub PlotLinesSlopeReadsBackInACommaCulture()
        ' Axes up to 5 keep the line inside a small grid, and the slope is the value under test.
        Dim saved As New Coordinates.PlotLinesValueSet With {.Slope = 0.5F, .Intercept = 1, .XAxisMaxValue = 5, .YAxisMaxValue = 5}
        Dim text As New StringWriter()
        ' A ValueSets root is written around the value set because the reading side below selects
        ' /ValueSets/valueSet.
        Using writer As New XmlTextWriter(text)
            writer.WriteStartElement("ValueSets")
            saved.WriteXml(writer)
            writer.WriteEndElement()
        End Using
        ' The reading runs under German culture, whose decimal separator is a comma, so the slope
        ' must be read without depending on culture.
        ComponentsTests.WithCulture("de-DE",
            Sub()
                ' As PlotLines.ReadElement does: the value set's children, with the value set as the current node.
                Dim valueSets As XPathNodeIterator = New XPathDocument(New StringReader(text.ToString())).CreateNavigator().Select("/ValueSets/valueSet")
                valueSets.MoveNext()
                Dim opened As New Coordinates.PlotLinesValueSet
                opened.ReadXml(valueSets.Current.SelectChildren(XPathNodeType.Element))
                Assert.Equal(0.5F, opened.Slope)
            End Sub)
    End Sub

    <Fact>
    Public Sub BarGraphValuesFollowTheRangeAndTheChosenPattern()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim bars As MakeABarGraph.BarGraphs = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Bar Graphs"), MakeABarGraph.BarGraphs)
            ' Every bar height must fall between 20 and 60.
            bars.RangeLow = 20
            bars.RangeHigh = 60
            For Each pattern As String In {"Ascending", "Descending"}
                ' All progression flags are cleared and then exactly one of Ascending or
                ' Descending is set, so only that pattern applies.
                bars.GraphProgressions.Random = False
                bars.GraphProgressions.Arc = False
                bars.GraphProgressions.ReverseArc = False
                bars.GraphProgressions.Ascending = (pattern = "Ascending")
                bars.GraphProgressions.Descending = (pattern = "Descending")
                bars.ExerciseSetGenerate()
                Dim values = Written(bars).Descendants().Where(Function(e) e.Name.LocalName = "value").ToList()
                ' Bars are written in the order of the data labels, one for each label, with the
                ' label's name as x.
                Assert.Equal(bars.DataLabels.Select(Function(label) label.Name), values.Select(Function(v) v.Attribute("x").Value))
                Dim heights As Integer() = values.Select(Function(v) CInt(v.Attribute("y").Value)).ToArray()
                Assert.All(heights, Sub(h) Assert.InRange(h, 20, 60))
                ' The heights must already be in ascending or descending order, and equal
                ' neighbours are allowed either way.
                Dim ordered As Integer() = If(pattern = "Ascending", heights.OrderBy(Function(h) h), heights.OrderByDescending(Function(h) h)).ToArray()
                Assert.Equal(ordered, heights)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shuffle and Undo work on copies of the values table; a value set in a copy's Cells is
    ''' multiplied into that copy's answers.
    ''' </summary>
    <Fact>
    Public Sub MultiplicationBoxCopyMultipliesTheValuesInItsCells()
        Dim table As New MultiplicationBoxValuesTable
        table.Build(1)
        For Each cell As MultiplicationBoxValuesTable.Cell In table.Cells
            ' Every cell is set to 2, so any product of the original's cells is a power of 2.
            cell.Value = 2D
        Next
        ' The copy is changed and calculated on its own, while the original keeps its cells at 2.
        Dim copy As MultiplicationBoxValuesTable = CType(table.Clone(), MultiplicationBoxValuesTable)
        copy.Cells(0).Value = 5D
        copy.CalculateAnswers()
        ' 20 is not a power of 2, so both answers must use the copy's 5 rather than only values of
        ' 2.
        Assert.Equal(20D, copy.AnswerRow.Cells(0).Value)
        Assert.Equal(20D, copy.AnswerColumn.Cells(0).Value)
    End Sub

    ''' <summary>
    ''' The Edit Problems button opens the problem selector; the kinds unticked there are not drawn
    ''' on the new page.
    ''' </summary>
    <Fact>
    Public Sub UntickedNumberProblemKindsAreNotGenerated()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' Every 200 ms the timer handles any open problem selector: only row index 1 stays ticked,
        ' and then OK is pressed.
        Dim untick As New Timer With {.Interval = 200}
        AddHandler untick.Tick, Sub()
                                    For Each selector As Algebra.ProblemSelector In Application.OpenForms.OfType(Of Algebra.ProblemSelector)().ToList()
                                        For Each row As DataGridViewRow In CType(selector.Controls.Find("DataGridView", True)(0), DataGridView).Rows
                                            ' The first cell of each row is its tick box, and only
                                            ' the second row is ticked.
                                            row.Cells(0).Value = (row.Index = 1)
                                        Next
                                        CType(selector.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                    Next
                                End Sub
        Try
            Dim problems As Algebra.NumberProblems = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Number Problems"), Algebra.NumberProblems)
            untick.Start()
            ' The edit button opens the selector modally, and the timer answers it while EditItem
            ' waits; True means the edit was accepted.
            Assert.True(problems.EditItem(PropertyIdEnumeration.ButtonEditElement1))
            ' The set is regenerated with the full number of exercises, all from the one kind left
            ' ticked.
            Assert.Equal(problems.NumberOfExercises, problems.ValueSets.Count)
            ' The kind in the second row gives problems that begin "A number decreased by ".
            Assert.All(problems.ValueSets, Sub(valueSet) Assert.StartsWith("A number decreased by ", valueSet.ProblemText))
        Finally
            ' The timer and the workspace are both disposed even when an assertion fails.
            untick.Dispose()
            workspace.Dispose()
        End Try
    End Sub
#End Region

End Class
