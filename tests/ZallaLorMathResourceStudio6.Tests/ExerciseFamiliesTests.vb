Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' Exercise families that had no exercise set, as a user takes them: chosen from the
''' Activities menu, written as a saved document holds them and read back.
''' </summary>
Public Class ExerciseFamiliesTests

    ''' <summary>The activity that the menu entry puts on the page of a new document.</summary>
    Friend Shared Function AddFromMenu(workspace As FormWorkspace, listName As String) As ExerciseSet
        ' The Activities menu is found by its key in the main menu strip. First throws unless some
        ' drop-down entry has exactly listName as its text, so a misspelled or renamed entry fails
        ' the test at once.
        Dim activities As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem)
        activities.DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = listName).PerformClick()
        ' DoEvents runs the window messages queued by the click, so the new document view exists
        ' and is selected before it is read.
        Application.DoEvents()
        ' The activity is taken as the first data element of the first section of the selected
        ' view's document. The cast throws if that element is not an ExerciseSet.
        Return CType(TimeMeasureGeometryActivityTests.SelectedView(workspace).DocumentData.Sections(0).DataElements(0), ExerciseSet)
    End Function

    ''' <summary>A new set of the saved class, as opening a document makes it, read from what the set wrote.</summary>
    Friend Shared Function ReadBack(element As ExerciseSet, xml As String) As ExerciseSet
        ' Activator.CreateInstance builds the set's own runtime class, not the base ExerciseSet,
        ' so ReadElement and SetupAfterOpen run as that class defines them. This needs a public
        ' parameterless constructor.
        Dim opened As ExerciseSet = CType(Activator.CreateInstance(element.GetType()), ExerciseSet)
        ' The saved text is parsed and the root's element children are selected. MoveNext puts the
        ' iterator on the first of them, the set's own element, before ReadElement reads from it.
        Dim iterator As XPathNodeIterator = New XPathDocument(New StringReader(xml)).CreateNavigator().SelectChildren(XPathNodeType.Element)
        iterator.MoveNext()
        opened.ReadElement(iterator)
        ' Setup comes after ReadElement, as when a document is opened, so it works on the values
        ' just read rather than on the defaults.
        opened.SetupAfterOpen(600)
        Return opened
    End Function

    ''' <summary>
    ''' Each row pairs the menu text with the ElementName the added set must report. The set is
    ''' written, read into a fresh instance and written again. Any field that is written but not
    ''' read back, or is read differently, shows up as a change in the item count or in the written
    ''' text.
    ''' </summary>
    <Theory>
    <InlineData("Greatest Common Factor", "Numeration.GreatestCommonFactor")>
    <InlineData("Lowest Common Multiple", "Numeration.LowestCommonMultiple")>
    <InlineData("Match-Up", "BasicNumberOperations.MatchUp")>
    <InlineData("Pre-Algebra Equations (One Side)", "Algebra.PreAlgebraEquations1Side")>
    <InlineData("Counting Tables", "CountingTable")>
    <InlineData("Make a Sum", "MakeSum")>
    <InlineData("Basic Addition with Regrouping", "BasicAdditionRegrouping")>
    <InlineData("Mixed Numbers and Improper Fractions", "Fractions.MixedToImproper")>
    <InlineData("Number Patterns", "NumberPatterns")>
    <InlineData("Custom Questions", "CustomQuestions.Custom1")>
    <InlineData("Advanced Division - No Remainders", "AdvancedDivisionNoRemainders")>
    <InlineData("Advanced Multiplication - Multipliers", "AdvancedMultiplicationMultipliers")>
    <InlineData("Advanced Multiplication - Powers", "AdvancedMultiplicationPowers")>
    <InlineData("Pictorial Addition", "PictorialAddition")>
    <InlineData("Count How Many", "CountHowMany")>
    <InlineData("Metric Conversion", "MetricConversion.MetricConversions")>
    <InlineData("Number Problems", "Algebra.NumberProblems")>
    <InlineData("Table Drills Addition", "TableDrillAddition")>
    <InlineData("Table Drills Subtraction", "TableDrillSubtraction")>
    <InlineData("Table Drills Multiplication", "TableDrillMultiplication")>
    <InlineData("Table Drills Division", "TableDrillDivision")>
    <InlineData("Equations I", "Algebra.EquationsI")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        ' A workspace is started for each case and disposed in Finally, so windows from one case
        ' never reach the next, even when an assertion fails.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = AddFromMenu(workspace, listName)
            Assert.Equal(elementName, added.ElementName)
            ' A non-empty set makes sure the round trip carries exercises and not just the set's
            ' settings.
            Assert.True(added.Items.Count > 0)
            Dim saved As String = NumbersActivitiesTests.ElementXml(added)

            Dim opened As ExerciseSet = ReadBack(added, saved)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(saved, NumbersActivitiesTests.ElementXml(opened))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the activity, edits its first exercise in the editor that fill completes, then changes
    ''' the instructions and undoes that change: the set as the Undo (which rebuilds the exercises
    ''' from the set's own data) gives it back.
    ''' </summary>
    Private Shared Function EditThenUndo(Of TEditor As Form)(workspace As FormWorkspace, listName As String, fill As Action(Of TEditor)) As ExerciseSet
        ' EditItem opens the editor modally and blocks this thread. A WinForms Timer still ticks
        ' on the message loop the modal editor runs, so every 200 ms the handler can fill each
        ' open TEditor and click its OK button.
        Using editorFill As New Timer With {.Interval = 200}
            AddHandler editorFill.Tick, Sub()
                                            ' OpenForms is copied with ToList first, because fill
                                            ' closes the editor, and that changes the collection
                                            ' while it would still be iterated.
                                            For Each editor As TEditor In Application.OpenForms.OfType(Of TEditor)().ToList()
                                                fill(editor)
                                            Next
                                        End Sub
            Dim added As ExerciseSet = AddFromMenu(workspace, listName)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' The timer runs only around EditItem, so it fills only the editor this edit opens and
            ' leaves later dialogs alone.
            editorFill.Start()
            Assert.True(added.EditItem(added.Items(0)))
            editorFill.Stop()
            ' Building after the edit and again after the instructions change gives Undo a change
            ' to reverse that touches no exercise. Whatever exercise comes back therefore shows
            ' what the set kept of the edit.
            DocumentTests.Run(view, "RefreshActiveElementAndBuild")
            added.Instructions.Text = "Changed."
            DocumentTests.Run(view, "RefreshActiveElementAndBuild")
            view.Undo()
            ' The element is read again from the document rather than reusing added, so the test
            ' checks what Undo left in the document.
            Return CType(view.DocumentData.Sections(0).DataElements(0), ExerciseSet)
        End Using
    End Function

    ''' <summary>A mixed number edited on the page is kept by the set, so it outlives an Undo.</summary>
    <Fact>
    Public Sub EditedMixedNumberOutlivesAnUndo()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim restored As ExerciseSet = EditThenUndo(Of Fractions.MixedToImproperEditor)(workspace, "Mixed Numbers and Improper Fractions",
                Sub(editor)
                    ' Controls.Find with True searches nested containers. The editor gets whole
                    ' number 3, numerator 1 and denominator 4.
                    editor.Controls.Find("txtWhl1", True)(0).Text = "3"
                    editor.Controls.Find("txtNum1", True)(0).Text = "1"
                    editor.Controls.Find("txtDen1", True)(0).Text = "4"
                    CType(editor.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                End Sub)
            ' The mixed number 3 1/4 is 3×4+1 = 13 quarters, so "13/4" appears only if the set
            ' kept the edited mixed number through the Undo.
            Assert.Equal("13/4", CType(restored.Items(0), Items.Exercise).AcquireFormattedSolution())
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>Comparing Fractions' editor gives the exercise a new group: the set's own list must take it.</summary>
    <Fact>
    Public Sub EditedFractionGroupOutlivesAnUndo()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim restored As ExerciseSet = EditThenUndo(Of Fractions.ComparingFractionsEditor)(workspace, "Comparing Fractions",
                Sub(editor)
                    ' The entry boxes are the children of the editor's first control, taken in
                    ' collection order. The first three get 9, 7 and 8, which come back as the
                    ' first fraction's whole number, numerator and denominator.
                    Dim boxes As Control() = editor.Controls(0).Controls.Cast(Of Control)().ToArray()
                    boxes(0).Text = "9" : boxes(1).Text = "7" : boxes(2).Text = "8"
                    CType(editor.AcceptButton, Button).PerformClick()
                End Sub)
            Dim first As Fractions.Fraction = CType(restored.Items(0), Fractions.ComparingFractionsExercise).FractionValueGroup.Fractions(0)
            Assert.Equal({9, 7, 8}, {first.CardinalNumber, first.Numerator, first.Denominator})
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Every dividend must divide exactly by its divisor, and the stored answer must be the
    ''' quotient. For example, 84 and 7 give a remainder of 0 and an answer of 12.
    ''' </summary>
    <Fact>
    Public Sub NoRemaindersDividendsAreWholeMultiplesOfTheirDivisors()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = AddFromMenu(workspace, "Advanced Division - No Remainders")
            For Each exercise As AdvancedDivisionNoRemaindersExercise In added.Items
                Dim dividend As Decimal = exercise.NumberGroup.Numbers(0).DecimalValue
                Dim divisor As Decimal = exercise.NumberGroup.Numbers(1).DecimalValue
                Assert.Equal(0D, dividend Mod divisor)
                Assert.Equal(dividend / divisor, exercise.NumberGroup.Solution.DecimalValue)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>Each body cell of a subtraction drill is its column's minuend less its row's subtrahend.</summary>
    <Fact>
    Public Sub SubtractionDrillCellsAreTopLessSide()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As TableActivity = CType(AddFromMenu(workspace, "Table Drills Subtraction"), TableActivity)
            Dim table As MyMath.ValuesTable = added.MyValuesTables(0)
            ' The table has one more column than the activity's Columns setting, because column 0
            ' holds each row's header and row 0 the column headers. Cells are stored row by row,
            ' so cell (row, column) sits at row × Columns + column.
            Assert.Equal(added.Columns + 1, table.Columns)
            For row As Integer = 1 To table.Rows - 1
                For column As Integer = 1 To table.Columns - 1
                    ' Take a table with 4 columns. Row 2, column 3 is cell 11, its top header is
                    ' cell 3 and its side header is cell 8. A top of 9 and a side of 4 must give
                    ' 5.
                    Assert.Equal(table.Cells(column).Value - table.Cells(row * table.Columns).Value, table.Cells(row * table.Columns + column).Value)
                Next
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>A copy of a table exercise keeps its own numbers: changing and working out the copy leaves the original as it was.</summary>
    <Theory>
    <InlineData("Table Drills Addition")>
    <InlineData("Table Drills Subtraction")>
    <InlineData("Table Drills Multiplication")>
    <InlineData("Table Drills Division")>
    <InlineData("Counting Tables")>
    Public Sub CopiedTableExerciseKeepsItsOwnValues(listName As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim original As TableExercise = CType(AddFromMenu(workspace, listName).Items(0), TableExercise)
            ' Select with ToArray copies the cell values into a new array, so before stays a
            ' snapshot that later changes to the cells cannot alter.
            Dim values As Func(Of TableExercise, Integer()) = Function(exercise) exercise.MyValuesTable.Cells.Select(Function(cell) cell.Value).ToArray()
            Dim before As Integer() = values(original)
            Dim copy As TableExercise = CType(original.Clone(), TableExercise)
            ' The copy's second cell is raised by 5 and its solution worked out. If the copy
            ' shared its values table with the original, the original's snapshot would no longer
            ' match.
            copy.MyValuesTable.Cells(1).Value += 5
            copy.CalculateSolution()
            Assert.Equal(before, values(original))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>Ones set to regroup and tens set not to: every sum carries from the ones and not from the tens.</summary>
    <Fact>
    Public Sub RegroupingFollowsTheColumnSettings()
        ' Starting and disposing a workspace is the only setup here; the set is then built
        ' directly, not through the menu.
        NumberFactsRuleTests.StartWorkspace().Dispose()
        Dim regrouping As New BasicAdditionRegrouping
        regrouping.Regrouping.Regrouping1 = Enumerations.RegroupingEnumeration.Yes
        regrouping.Regrouping.Regrouping10 = Enumerations.RegroupingEnumeration.No
        ' SetRegrouping returns the pair to use in place of the one given. Pairs such as 21 and
        ' 13, whose ones add to only 4, must come back changed so their ones add to at least 10.
        For Each pair As Long() In {New Long() {21, 13}, New Long() {99, 99}, New Long() {10, 10}, New Long() {45, 50}}
            Dim values() As Long = regrouping.SetRegrouping(pair(0), pair(1))
            Assert.True(values(0) Mod 10 + values(1) Mod 10 >= 10)
            ' The tens digits plus the carried 1 must stay at or below 9, so the tens never carry.
            ' For example, 25 + 37 carries from the ones (5+7 = 12), and its tens give 2+3+1 = 6.
            Assert.True((values(0) \ 10) Mod 10 + (values(1) \ 10) Mod 10 + 1 <= 9)
        Next
    End Sub

    ''' <summary>Each match-up answer sits on its own row, and division answers come out whole.</summary>
    <Fact>
    Public Sub MatchUpAnswersTakeDistinctRowsAndDivideEvenly()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim matchUp As BasicNumberOperations.MatchUp = CType(AddFromMenu(workspace, "Match-Up"), BasicNumberOperations.MatchUp)
            ' Switching to Division and generating again means every value set checked below holds
            ' division questions.
            matchUp.Operations = Enumerations.OperationEnumerations.Division
            matchUp.GenerateNewData()
            For Each valueSet As BasicNumberOperations.MatchUpValueSet In matchUp.ValueSets
                ' MatchIndex is the row each answer takes. Two answers on one row would make the
                ' distinct count smaller than the count.
                Dim rows = valueSet.OperationValuesCollection.Select(Function(values) values.MatchIndex).ToList()
                Assert.Equal(rows.Count, rows.Distinct().Count())
                For Each values As BasicNumberOperations.OperationValues In valueSet.OperationValuesCollection
                    ' Value1 = Solution × Value2 means Value1 ÷ Value2 leaves no remainder. For
                    ' example, 56 = 8 × 7.
                    Assert.Equal(values.Value1, values.Solution * values.Value2)
                Next
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>The answer to a number pattern is the term after the last one shown.</summary>
    <Fact>
    Public Sub NumberPatternAnswerIsTheNextTerm()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim patterns As NumberPatterns = CType(AddFromMenu(workspace, "Number Patterns"), NumberPatterns)
            For Each valueSet As NumberPatternsValueSet In patterns.ValueSets
                ' The trailing comma is trimmed off the pattern so Split yields no empty last
                ' term. Each term is then trimmed of spaces before it is parsed.
                Dim terms() As Integer = valueSet.Pattern.TrimEnd(","c).Split(","c).Select(Function(term) Integer.Parse(term.Trim(), Globalization.NumberStyles.AllowThousands)).ToArray()
                Assert.Equal(patterns.NumberOfTerms, terms.Length)
                ' The next term is taken to keep the last difference: last + (last − previous) = 2
                ' × last − previous. For example, 3, 7, 11 gives 2×11 − 7 = 15.
                Assert.Equal(terms(terms.Length - 1) * 2 - terms(terms.Length - 2), Integer.Parse(valueSet.Solution, Globalization.NumberStyles.AllowThousands))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>Every multiplier of the powers sheet is a power of ten, and the answer is the product.</summary>
    <Fact>
    Public Sub PowersMultipliersArePowersOfTen()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = AddFromMenu(workspace, "Advanced Multiplication - Powers")
            For Each exercise As AdvancedMultiplicationPowersExercise In added.Items
                ' The absolute value of ModifiedValue is taken, so a negative multiplier such as
                ' −100 still counts as a power of ten.
                Dim multiplier As Decimal = Math.Abs(exercise.NumberGroup.Numbers(1).ModifiedValue)
                Assert.Contains(multiplier, {1D, 10D, 100D, 1000D, 10000D})
                Assert.Equal(exercise.NumberGroup.Numbers(0).DecimalValue * exercise.NumberGroup.Numbers(1).DecimalValue, exercise.NumberGroup.Solution.DecimalValue)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>With Apply Limits, every pictorial sum lies between the minimum and maximum sums.</summary>
    <Fact>
    Public Sub PictorialSumsKeepToTheLimits()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As PictorialAddition = CType(AddFromMenu(workspace, "Pictorial Addition"), PictorialAddition)
            ' Limits are switched on with a range of 12 to 14, and the data is generated again so
            ' the sums follow the new limits.
            added.LimitSums.Limit = True
            added.LimitSums.MinimumSum = 12
            added.LimitSums.MaximumSum = 14
            added.GenerateNewData()
            ' Assert.InRange includes both ends, so sums of 12 and 14 both pass.
            Assert.All(added.ValueSets, Sub(valueSet) Assert.InRange(valueSet.Solution, 12, 14))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>A Count How Many exercise's answer box ends where the width it reports ends.</summary>
    <Fact>
    Public Sub CountHowManyAnswerBoxEndsAtTheExerciseWidth()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = AddFromMenu(workspace, "Count How Many")
            ' m_box is a private instance field, reached by reflection with Instance and
            ' NonPublic. If it were renamed, GetField would return Nothing and the loop would
            ' throw.
            Dim boxField As Reflection.FieldInfo = GetType(CountHowManyExercise).GetField("m_box", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            For Each exercise As Items.Exercise In added.Items
                Dim box As Components.XRectangle = CType(boxField.GetValue(exercise), Components.XRectangle)
                ' The box's right edge must equal the exercise's left plus its outer width. For
                ' example, left 50 and width 200 put the box's right edge at 250.
                Assert.Equal(exercise.Left + exercise.OuterWidth, box.Left + box.Width)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>A number problem's answer, put back into its sentence, gives the number the sentence states.</summary>
    <Fact>
    Public Sub NumberProblemAnswersSolveTheirSentences()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As Algebra.NumberProblems = CType(AddFromMenu(workspace, "Number Problems"), Algebra.NumberProblems)
            For Each valueSet As Algebra.NumberProblemsValueSet In added.ValueSets
                ' Each problem form is escaped as a regular expression. Escape turns "[a]" into
                ' "\[a]", so the two Replace calls turn both placeholders into groups of digits
                ' and commas. The caret makes the form match from the start of the text, and First
                ' throws if no form matches.
                Dim problem As Algebra.NumberProblem = added.Problems.First(Function(form) Text.RegularExpressions.Regex.IsMatch(valueSet.ProblemText, "^" & Text.RegularExpressions.Regex.Escape(form.Value).Replace("\[a]", "([\d,]+)").Replace("\[b]", "([\d,]+)")))
                Dim match = Text.RegularExpressions.Regex.Match(valueSet.ProblemText, "^" & Text.RegularExpressions.Regex.Escape(problem.Value).Replace("\[a]", "([\d,]+)").Replace("\[b]", "([\d,]+)"))
                ' The groups are numbered by where they appear in the sentence. Group 1 is
                ' therefore the first number the sentence shows and group 2 the second.
                Dim given As Integer = Integer.Parse(match.Groups(1).Value, Globalization.NumberStyles.AllowThousands)
                Dim result As Integer = Integer.Parse(match.Groups(2).Value, Globalization.NumberStyles.AllowThousands)
                ' The stated number must equal Multiplier × answer + Sign × given. For example,
                ' Multiplier 2, Sign 1 and a given 5 with answer 6 must state 2×6 + 5 = 17.
                Assert.Equal(result, problem.Multiplier * Integer.Parse(valueSet.ProblemSolution, Globalization.NumberStyles.AllowThousands) + problem.Sign * given)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>An Equations I answer, put in for the variable, gives the right side of the shown equation.</summary>
    <Fact>
    Public Sub EquationsIAnswerSolvesTheShownEquation()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            For Each exercise As Algebra.EquationsIExercise In AddFromMenu(workspace, "Equations I").Items
                Dim answer As String = exercise.AcquireFormattedSolution()
                ' The check copies MaxDecimalPlaces so its arithmetic rounds as the exercise's own
                ' does.
                Dim check As New Algebra.EquationsExpression With {.MaxDecimalPlaces = exercise.Expression.MaxDecimalPlaces}
                For Each component As Algebra.ParseComponent In exercise.Expression.ParseComponents
                    ' Each component is copied in order. The variable component takes the
                    ' formatted answer, and every other component keeps its value.
                    check.ParseComponents.Add(New Algebra.ParseComponent(component.ParseType, If(component.ParseType = Enumerations.AlgebraComponentTypeEnumeration.Variable, answer, component.Value)))
                Next
                ' SetParseValue runs before CalculateSolution, whose True result means a value was
                ' worked out.
                check.SetParseValue()
                Assert.True(check.CalculateSolution())
                ' The worked-out value must match the Solution of the equation as shown.
                Assert.Equal(exercise.Expression.Solution, check.Answer)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
