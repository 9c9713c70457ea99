Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.NumberLines
Imports ZallaLor.MathResourceStudio6.Numeration

''' <summary>
''' The activities about numbers, place value, number theory and number lines.
''' </summary>
Public Class NumbersActivitiesTests

    ''' <summary>
    ''' Number formatting follows the user's settings, which the main window loads at start.
    ''' </summary>
    Public Sub New()
        ' AppSettings is a shared field, so it is created only when no earlier test or window has
        ' set it, and settings already in place are left alone.
        If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
    End Sub

#Region " Through the main window "
    ''' <summary>
    ''' Writes an element to an XML string through its own WriteElement, so two elements can be
    ''' compared by everything they write rather than by reference; the writer is flushed before the
    ''' StringWriter is read so that no written text is left out.
    ''' </summary>
    Friend Shared Function ElementXml(element As Element) As String
        Dim sw As New StringWriter()
        Dim writer As New XmlTextWriter(sw)
        element.WriteElement(writer)
        writer.Flush()
        Return sw.ToString()
    End Function

    ''' <summary>
    ''' Chooses the activity in the Activities menu, saves the document the way Save does and opens
    ''' it again in a new tab: the opened activity writes the same exercises.
    ''' </summary>
    <Theory>
    <InlineData("Place Value", "PlaceValue")>
    <InlineData("Expanded Notation", "ExpandedNotation")>
    <InlineData("Rounding Numbers", "RoundingNumbers")>
    <InlineData("Comparing Numbers", "ComparingNumbers")>
    <InlineData("Ordering Numbers", "OrderingNumbers")>
    <InlineData("Before After Between", "BeforeAfterBetween")>
    <InlineData("Circle the Numbers", "CircleNumbers")>
    <InlineData("Roman Numerals", "RomanNumerals")>
    <InlineData("Factors", "Factors")>
    <InlineData("Multiples", "Multiples")>
    <InlineData("Prime Numbers", "PrimeNumbers")>
    <InlineData("Exponents", "Exponents")>
    <InlineData("Roots", "Roots")>
    <InlineData("Scientific Notation", "ScientificNotation")>
    <InlineData("Base Ten Blocks", "BaseTenBlocks")>
    <InlineData("Counting Patterns", "Numeration.CountingPatterns")>
    <InlineData("Number Lines - Integers", "NumberLines.NumberLinesIntegers")>
    <InlineData("Number Lines - Decimals", "NumberLines.NumberLinesDecimals")>
    <InlineData("Number Lines - Fractions", "NumberLines.NumberLinesFractions")>
    <InlineData("Mean Median Mode Range", "MeanMedianMode")>
    Public Sub ActivityFromTheListIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        ' Each case starts its own workspace and disposes it in Finally, so a failed assertion
        ' does not leave windows open for the next case.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' The temp file is named after the element name, so each InlineData case writes its own
        ' file; a name such as NumberLines.NumberLinesIntegers simply gives
        ' NumberLines.NumberLinesIntegers.mrd.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), elementName & ".mrd")
        Try
            Dim added As Element = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' Confirms that the menu entry created the expected kind of element before anything is
            ' saved.
            Assert.Equal(elementName, added.ElementName)
            ' An element with no exercises would make the XML comparison below pass with nothing
            ' to compare, so at least one exercise is required.
            Assert.True(added.Items.Count > 0)

            ' Written as Save writes it (Save itself falls back to the Save As dialog on failure).
            Using stream As FileStream = File.Create(path)
                ' SaveDocument is called on the view by name with the open stream and must report
                ' True; the Using block closes the file before OpenDocument reads it back.
                Assert.True(CBool(DocumentTests.Run(view, "SaveDocument", stream)))
            End Using
            ' DoEvents lets the queued window messages from opening run before the selected view
            ' is read below.
            workspace.OpenDocument(path)
            Application.DoEvents()

            ' The first element of the first section of the newly selected view is taken, so the
            ' saved document is expected to hold only the added activity.
            Dim opened As Element = TimeMeasureGeometryActivityTests.SelectedView(workspace).DocumentData.Sections(0).DataElements(0)
            ' A different instance proves that the element was read from the file and is not the
            ' one still held in memory.
            Assert.NotSame(added, opened)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            ' Equal XML means every property and exercise that the element writes came back
            ' unchanged from the file.
            Assert.Equal(ElementXml(added), ElementXml(opened))
        Finally
            ' Cleanup runs even when an assertion fails, and the temp file is deleted only if it
            ' was created.
            workspace.Dispose()
            If File.Exists(path) Then File.Delete(path)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing every box of a Circle the Numbers exercise in its editor leaves it with no numbers,
    ''' and the set is laid out again in a row.
    ''' </summary>
    <Fact>
    Public Sub CircleTheNumbersExerciseClearedInItsEditorIsLaidOutAgain()
        ' The editor is filled and closed from a Windows Forms timer tick, which fires on the UI
        ' thread while EditItem waits for the editor to close.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim editorFill As New Timer With {.Interval = 200}
        AddHandler editorFill.Tick, Sub()
                                        ' Circle the Numbers is edited with the
                                        ' OrderingNumbersEditor. ToList takes a copy because
                                        ' clicking OK closes the form, which would change
                                        ' Application.OpenForms during the loop.
                                        For Each editor As OrderingNumbersEditor In Application.OpenForms.OfType(Of OrderingNumbersEditor)().ToList()
                                            For Each box As TextBox In editor.TextBoxArray
                                                box.Text = String.Empty
                                            Next
                                            ' Find searches all child controls, and the index 0
                                            ' takes the first match, so it throws if the editor
                                            ' has no ButtonOk.
                                            CType(editor.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                        Next
                                    End Sub
        Try
            Dim added As CircleNumbers = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Circle the Numbers"), CircleNumbers)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' Horizontal orientation makes the rebuilt set the one laid out in a row, as the
            ' summary describes.
            added.Orientation = OrientationEnumeration.Horizontal
            editorFill.Start()
            ' EditItem returns True here because the editor was closed with OK.
            Assert.True(added.EditItem(added.Items(0)))
            ' The view rebuilds the active element by name, so the layout is recalculated from the
            ' edited values.
            DocumentTests.Run(view, "RefreshActiveElementAndBuild")
            ' With every box cleared the exercise has nothing to lay out, so its inner height
            ' comes back as 0.
            Assert.Equal(0, CType(added.Items(0), Items.Exercise).InnerHeight)
        Finally
            ' Disposing the timer stops its ticks before the workspace and its forms are disposed.
            editorFill.Dispose()
            workspace.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Clearing one box of an Ordering Numbers exercise in its editor leaves it one number short,
    ''' and the set is laid out again with one label and one answer line fewer.
    ''' </summary>
    <Fact>
    Public Sub OrderingNumbersExerciseWithABoxClearedIsLaidOutAgain()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim editorFill As New Timer With {.Interval = 200}
        AddHandler editorFill.Tick, Sub()
                                        For Each editor As OrderingNumbersEditor In Application.OpenForms.OfType(Of OrderingNumbersEditor)().ToList()
                                            ' Only the first box is cleared; the other numbers
                                            ' stay as they were.
                                            editor.TextBoxArray(0).Text = String.Empty
                                            CType(editor.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                        Next
                                    End Sub
        Try
            Dim added As OrderingNumbers = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Ordering Numbers"), OrderingNumbers)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Dim exercise As OrderingNumbersExercise = CType(added.Items(0), OrderingNumbersExercise)
            ' The count is read before editing; for example, 5 numbers before the edit must give 4
            ' ordered numbers after it.
            Dim count As Integer = added.ValueSets(0).Numbers.Count
            editorFill.Start()
            Assert.True(added.EditItem(exercise))
            DocumentTests.Run(view, "RefreshActiveElementAndBuild")
            ' The ordered list is calculated again from the numbers left after the edit, so it is
            ' exactly one shorter.
            Assert.Equal(count - 1, added.ValueSets(0).OrderedNumbers.Count)
        Finally
            editorFill.Dispose()
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' 4.5 typed into a number of a matched set of whole numbers shows as 4.5, not rounded to the
    ''' set's places (to 5, like a 5 beside it).
    ''' </summary>
    <Theory>
    <InlineData("Ordering Numbers", GetType(OrderingNumbersExercise))>
    <InlineData("Circle the Numbers", GetType(CircleNumbersExercise))>
    Public Sub MatchedNumbersSetShowsAnEditedDecimalAsTyped(listName As String, exerciseType As Type)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' The typed text follows the current culture, so it reads 4,5 where the comma is the
        ' decimal sign, and the label is compared with that same string.
        Dim typed As String = 4.5D.ToString(Globalization.CultureInfo.CurrentCulture)
        Dim editorFill As New Timer With {.Interval = 200}
        AddHandler editorFill.Tick, Sub()
                                        For Each editor As OrderingNumbersEditor In Application.OpenForms.OfType(Of OrderingNumbersEditor)().ToList()
                                            editor.TextBoxArray(0).Text = typed
                                            CType(editor.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                        Next
                                    End Sub
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' Grouping is set by name because the variable is typed as ExerciseSet. The set is
            ' then generated again so that it uses the new grouping before it is edited.
            CallByName(added, "Grouping", CallType.Let, 1)
            added.ExerciseSetGenerate()
            editorFill.Start()
            Assert.True(added.EditItem(added.Items(0)))
            DocumentTests.Run(view, "RefreshActiveElementAndBuild")
            ' m_labels is read by reflection from the concrete exercise type given in InlineData;
            ' GetField with NonPublic finds a private field only on the type that declares it, so
            ' that type must declare m_labels itself.
            Dim labels As Components.XLabelCollection = CType(exerciseType.GetField("m_labels", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(added.Items(0)), Components.XLabelCollection)
            ' One of the label texts must equal the typed text exactly, which fails if the value
            ' was shown rounded as 5.
            Assert.Contains(typed, labels.Cast(Of Components.XLabel)().Select(Function(label) label.Text))
        Finally
            editorFill.Dispose()
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A root of 0 pasted into the Roots editor is refused on OK (the set offers roots 2 to 6), so
    ''' the exercise keeps its root and Cancel then closes the editor.
    ''' </summary>
    <Fact>
    Public Sub RootsEditorRefusesAPastedRootOutsideTwoToSix()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim shown As New List(Of String)
        ' The helper is handed the shown list, and the test expects exactly one entry in it after
        ' the refused OK.
        Dim closer As Timer = TimeMeasureGeometryActivityTests.CloseMessageBoxes(shown)
        ' The tried flag makes the bad values go in only on the first tick; later ticks only wait
        ' to cancel.
        Dim tried As Boolean = False
        Dim editorFill As New Timer With {.Interval = 200}
        AddHandler editorFill.Tick, Sub()
                                        For Each editor As RootsEditor In Application.OpenForms.OfType(Of RootsEditor)().ToList()
                                            If Not tried Then
                                                tried = True
                                                editor.Controls.Find("TextBox1", True)(0).Text = "0"
                                                editor.Controls.Find("TextBox2", True)(0).Text = "8"
                                                ' Clicking the form's AcceptButton runs the OK path,
                                                ' which should refuse the values and leave the
                                                ' editor open.
                                                CType(editor.AcceptButton, Button).PerformClick()
                                            ElseIf shown.Count > 0 Then
                                                CType(editor.Controls.Find("ButtonCancel", True)(0), Button).PerformClick()
                                            End If
                                        Next
                                    End Sub
        Try
            Dim added As Roots = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Roots"), Roots)
            Dim root As Integer = added.ValueSets(0).Root
            editorFill.Start()
            ' EditItem returns False because the editor was finally closed with Cancel.
            Assert.False(added.EditItem(added.Items(0)))
            ' Exactly one message means the refusal was shown once and Cancel raised no further
            ' message.
            Assert.Single(shown)
            ' The root read before editing must be unchanged, since the refused values were never
            ' applied.
            Assert.Equal(root, added.ValueSets(0).Root)
        Finally
            editorFill.Dispose()
            ' The message-box closer is a timer too and is disposed with the other one.
            closer.Dispose()
            workspace.Dispose()
        End Try
    End Sub
#End Region

#Region " Value sets "
    <Fact>
    Public Sub ExpandedNotationGivesEachFormOfTheNumber()
        ' Each task is paired with the text that the one number 3405.21 must produce for it.
        Dim forms As New Dictionary(Of String, String) From {
            {"Standard to Words", "three thousand four hundred five and twenty-one hundredths"},
            {"Standard to Expanded", "3,000 + 400 + 5 + 0.2 + 0.01"},
            {"Full Expanded to Standard", "(3 × 1,000) + (4 × 100) + (5 × 1) + (2 × 0.1) + (1 × 0.01)"},
            {"Standard to Place Value", "3 thousands + 4 hundreds + 5 ones + 2 tenths + 1 hundredth"}}
        For Each task As String In forms.Keys
            Dim valueSet As New ExpandedNotationValueSet With {.Number = 3405.21D, .Task = task}
            valueSet.CalculateSolution()
            ' The same number goes through every task, so only the expanded text changes between
            ' cases, while the number text stays 3,405.21.
            Assert.Equal(forms(task), valueSet.ExpandedSolution)
            Assert.Equal("3,405.21", valueSet.NumberSolution)
            ' SolutionIsNumber is True only for tasks ending in to Standard; in this table that is
            ' just Full Expanded to Standard.
            Assert.Equal(task.EndsWith("to Standard"), valueSet.SolutionIsNumber)
        Next
        ' 1,000,000,012 has empty million and thousand groups, which the words skip, giving one
        ' billion twelve.
        Dim large As New ExpandedNotationValueSet With {.Number = 1000000012D, .Task = "Words to Standard"}
        large.CalculateSolution()
        Assert.Equal("one billion twelve", large.ExpandedSolution)
        ' For Words to Standard the solution is the number itself, written with group separators.
        Assert.Equal("1,000,000,012", large.Solution)
    End Sub

    <Fact>
    Public Sub NumberLineOfIntegersHidesItsPlacementPointsAndRebuildsThemAfterOpen()
        ' Five displayed points 10 apart from -20 span -20 to 20. Four points are to be placed,
        ' and only the first and last displayed values are labelled.
        Dim valueSet As New NumberLinesIntegersValueSet With {.NumberOfDisplayedPoints = 5, .DisplayedPointIncrement = 10,
            .StartPoint = -20, .NumberOfPlacementPoints = 4, .DisplayedPointValues = DisplayedValuesEnumeration.FirstLast}
        valueSet.CreatePoints()

        ' Each step of 10 is split into unit points: (5 − 1) × 10 + 1 = 41 points, from index 0 at
        ' -20 to index 40 at 20.
        Assert.Equal(41, valueSet.Points.Count)
        Assert.Equal(20D, valueSet.Points(40).Value)
        Dim answers = valueSet.Points.Cast(Of NumberLinePoint).Where(Function(p) p.IsAnswerPoint).ToList()
        Assert.Equal(4, answers.Count)
        ' Points the pupil must place are never given away by a label.
        Assert.All(answers, Sub(p) Assert.False(p.IsDisplayedPointLabel))
        ' Kept at least the giveaway step (5 points x 5% x 10 = 2.5) apart.
        For Each a In answers
            Assert.All(answers.Where(Function(b) b IsNot a), Sub(b) Assert.True(Math.Abs(a.Value - b.Value) >= 2.5D))
        Next
        ' PlacementPoints lists the answer values separated by spaces, formatted n0, and both
        ' sides are sorted because the order of that list is not checked.
        Assert.Equal(answers.Select(Function(p) p.Value.ToString("n0")).OrderBy(Function(s) s), valueSet.PlacementPoints.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).OrderBy(Function(s) s))
        ' The displayed points are exactly the five values 10 apart.
        Assert.Equal({-20D, -10D, 0D, 10D, 20D}, valueSet.Points.Cast(Of NumberLinePoint).Where(Function(p) p.IsDisplayedPoint).Select(Function(p) p.Value))

        ' Clearing the cloned points stands for a document that has just been opened.
        ' CreatePointsAfterOpen must then put the answers back at the same positions instead of
        ' choosing new ones.
        Dim reopened As NumberLinesIntegersValueSet = CType(valueSet.Clone(), NumberLinesIntegersValueSet)
        reopened.Points.Clear()
        reopened.CreatePointsAfterOpen()
        Assert.Equal(answers.Select(Function(p) p.Position), reopened.Points.Cast(Of NumberLinePoint).Where(Function(p) p.IsAnswerPoint).Select(Function(p) p.Position))
    End Sub

    <Fact>
    Public Sub NumberLineOfSixthsKeepsEachPointOnItsSixth()
        ' Four displayed points from 0 with denominator 6 give three whole units, each split into
        ' sixths.
        Dim valueSet As New NumberLinesFractionsValueSet With {.Denominator = 6, .NumberOfDisplayedPoints = 4,
            .StartPoint = 0, .NumberOfPlacementPoints = 3, .DisplayedPointValues = DisplayedValuesEnumeration.FirstLast}
        valueSet.CreatePoints()
        ' Index i holds i/6 rounded to three places: 13/6 = 2.1666… gives 2.167.
        Assert.Equal(2.167D, valueSet.Points(13).Value)
        valueSet.CreatePointsAfterOpen()
        ' After a rebuild the same rule holds, for example 17/6 = 2.8333… gives 2.833.
        Assert.Equal(2.833D, valueSet.Points(17).Value)
    End Sub

    <Fact>
    Public Sub GreatestCommonFactorAndLowestCommonMultiple()
        ' 12 = 2 × 2 × 3 and 18 = 2 × 3 × 3 share 2 × 3 = 6.
        Dim gcf As New GreatestCommonFactorValueSet With {.Value1 = 12, .Value2 = 18}
        gcf.CalculateSolution()
        Assert.Equal("6", gcf.Solution)
        ' The lowest common multiple of 4 and 6 is 12.
        Dim lcm As New LowestCommonMultipleValueSet With {.Value1 = 4, .Value2 = 6}
        lcm.CalculateSolution()
        Assert.Equal("12", lcm.Solution)
        ' A zero value gives a solution of 0 rather than an error.
        lcm.Value2 = 0
        lcm.CalculateSolution()
        Assert.Equal("0", lcm.Solution)
    End Sub

    <Fact>
    Public Sub MeanMedianModeAndRangeOfASet()
        Dim valueSet As New MeanMedianModeValueSet
        ' Sorted, the values are 2, 3, 3, 5, 7, 10. The mean is 30 / 6 = 5, the median (3 + 5) / 2
        ' = 4, the mode 3, and the range 10 − 2 = 8.
        Dim values As New MyCollections.TCollection(Of Decimal) From {10D, 3D, 7D, 3D, 5D, 2D}
        ' The list 1 to 4 chooses which measures appear, and they come out in the order Mean,
        ' Median, Mode, Range.
        valueSet.LoadValues(values, New ArrayList From {1, 2, 3, 4})
        Assert.Equal({"Mean =", "Median =", "Mode =", "Range ="}, valueSet.Elements.Select(Function(e) e.Label))
        Assert.Equal({"5", "4", "3", "8"}, valueSet.Elements.Select(Function(e) e.Value))

        Dim noMode As New MeanMedianModeValueSet
        ' Choosing only 3 makes the mode the first and only element. No value in 1, 2, 4 repeats,
        ' so the mode reads none.
        noMode.LoadValues(New MyCollections.TCollection(Of Decimal) From {1D, 2D, 4D}, New ArrayList From {3})
        Assert.Equal("none", noMode.Elements(0).Value)
    End Sub

    ''' <summary>
    ''' The pair rows share their column widths, so a wide answer makes the table as wide whether
    ''' it stands in the first pair row or in the second.
    ''' </summary>
    <Fact>
    Public Sub MeanMedianModeTableIsAsWideAsItsAlignedRows()
        Dim widths As New List(Of Integer)
        ' The long value goes into row 0 (Mean) on the first pass and row 2 (Mode) on the second,
        ' and both tables must come out equally wide.
        For Each wideRow As Integer In {0, 2}
            Dim valueSet As New MeanMedianModeValueSet
            valueSet.Values.Add(2D)
            For Each label As String In {"Mean =", "Median =", "Mode ="}
                valueSet.Elements.Add(New MeanMedianModeElement With {.Label = label, .Value = "2"})
            Next
            valueSet.Elements(wideRow).Value = "1, 2, 3, 4, 5, 6, 7, 8, 9"
            Dim table As New MeanMedianModeTable
            table.Build(valueSet)
            ' Width is read only after Refresh, which measures the rows with the given font.
            table.Refresh(New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 12), System.Drawing.Color.Black, System.Drawing.Color.Red)
            widths.Add(table.Width)
        Next
        Assert.Equal(widths(0), widths(1))
    End Sub

    ''' <summary>
    ''' The answer blanks are underlined as the answer line option says, whatever the exercise's own
    ''' Visible holds. The text is drawn white, so only the black answer lines count.
    ''' </summary>
    <Fact>
    Public Sub MeanMedianModeAnswerLinesFollowTheAnswerLineOption()
        Dim valueSet As New MeanMedianModeValueSet
        ' With 1, 2, 6 only the mean and median are chosen, giving two answer blanks.
        valueSet.LoadValues(New MyCollections.TCollection(Of Decimal) From {1D, 2D, 6D}, New ArrayList From {1, 2})
        Dim font As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 12)
        For Each shown As Boolean In {True, False}
            ' Visible is set to the opposite of shown, so the result can only follow the answer
            ' line option.
            Dim exercise As New MeanMedianModeExercise(valueSet) With {.Visible = Not shown}
            exercise.CreateStructure()
            ' Text and structure are drawn in white on a white bitmap, so any dark pixel must come
            ' from an answer line.
            exercise.RefreshStructureFormat(font, System.Drawing.Color.White, System.Drawing.Color.White)
            exercise.RefreshExerciseNumber(font, System.Drawing.Color.White)
            exercise.SetAnswerLineOptions(New Properties.Common.AnswerLineProperties With {.MyAnswerLineVisibility = shown})
            exercise.CalculateDimensions()
            ' The exercise is placed at the top left of a 400-pixel width so that it falls inside
            ' the 400 × 100 bitmap.
            exercise.SetLocationLeft(0, 400)
            exercise.SetLocationTop(0)
            Using bitmap As New System.Drawing.Bitmap(400, 100), graphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitmap), format As New System.Drawing.StringFormat
                graphics.Clear(System.Drawing.Color.White)
                exercise.Draw(graphics, 0, 0, 1, format, False, False)
                ' A pixel with red below 90 counts as dark, and dark pixels must be found exactly
                ' when the answer lines are shown.
                Assert.Equal(shown, ComponentsTests.CountPixels(bitmap, Function(c) c.R < 90) > 0)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ExponentsOfNegativeBasesAndNegativeExponents()
        ' Enclosed, -2 is read as (-2)² = 4; not enclosed, it is read as −(2²) = −4.
        Dim enclosed As New ExponentsValueSet With {.Base = -2, .Exponent = 2, .EncloseNegativeValues = True}
        enclosed.CalculateSolution()
        Assert.Equal("4", enclosed.WholeNumber)
        Dim notEnclosed As New ExponentsValueSet With {.Base = -2, .Exponent = 2}
        notEnclosed.CalculateSolution()
        Assert.Equal("-4", notEnclosed.WholeNumber)
        Dim negativeExponent As New ExponentsValueSet With {.Base = 2, .Exponent = -3}
        negativeExponent.CalculateSolution()
        ' 2⁻³ = 1/8, written as whole number 0 with numerator 1 and denominator 8.
        Assert.Equal({"0", "1", "8"}, {negativeExponent.WholeNumber, negativeExponent.Numerator, negativeExponent.Denominator})
    End Sub

    <Fact>
    Public Sub ScientificNotationSplitsCoefficientAndExponent()
        ' 45000 = 4.5 × 10⁴, and 0.0032 = 3.2 × 10⁻³, giving a negative exponent.
        Dim large As New ScientificNotationValueSet With {.Number = 45000D}
        large.CalculateSolution()
        Assert.Equal({"4.5", "4"}, {large.Coefficient, large.Exponent})
        Dim small As New ScientificNotationValueSet With {.Number = 0.0032D}
        small.CalculateSolution()
        Assert.Equal({"3.2", "-3"}, {small.Coefficient, small.Exponent})
    End Sub

    <Fact>
    Public Sub OrderingKeyListsNumbersBeyondTenMillion()
        Dim ordering As New OrderingNumbersValueSet With {.Order = OrderingNumbersOrderEnumeration.LeastToGreatest}
        ' Values beyond ten million of both signs, added out of order.
        For Each n As Decimal In {25000000D, -4D, -12000000D}
            ordering.Numbers.Add(n)
        Next
        ordering.CalculateSolution()
        Assert.Equal({-12000000D, -4D, 25000000D}, ordering.OrderedNumbers)
        ordering.Order = OrderingNumbersOrderEnumeration.GreatestToLeast
        ordering.CalculateSolution()
        ' Reversing the order gives the exact reverse list.
        Assert.Equal({25000000D, -4D, -12000000D}, ordering.OrderedNumbers)
    End Sub

    <Fact>
    Public Sub OrderingCountingAndPrimeSolutions()
        Dim ordering As New OrderingNumbersValueSet With {.Order = OrderingNumbersOrderEnumeration.GreatestToLeast}
        ' The repeated 3 is kept twice, and a negative decimal sorts below the whole numbers.
        For Each n As Decimal In {3D, -7.5D, 12D, 3D}
            ordering.Numbers.Add(n)
        Next
        ordering.CalculateSolution()
        Assert.Equal({12D, 3D, 3D, -7.5D}, ordering.OrderedNumbers)
        ordering.Order = OrderingNumbersOrderEnumeration.LeastToGreatest
        ordering.CalculateSolution()
        Assert.Equal({-7.5D, 3D, 3D, 12D}, ordering.OrderedNumbers)

        ' Counting down by 3 with four counts from 5 gives 5, 2, −1, −4, so the instructions end
        ' at −4.
        Dim counting As New CountingPatternsValueSet With {.NumberOfCounts = 4, .CountFrom = 5, .CountBy = 3, .Direction = CountingPatternsDirectionEnumeration.Descend}
        counting.CalculateSolution()
        counting.SetPatternInstructions()
        Assert.Equal("Count by 3 from 5 to -4", counting.Instructions)

        Dim prime As New PrimeNumbersValueSet With {.NumericValue = 12}
        prime.CalculateSolution()
        ' 12 factors as 2 × 2 × 3 and is marked No; 13 has no smaller factor and is marked Yes.
        Assert.Equal("2×2×3 (No)", prime.Solution)
        prime.NumericValue = 13
        prime.CalculateSolution()
        Assert.Equal("13 (Yes)", prime.Solution)
    End Sub

    <Fact>
    Public Sub NumberWordsReadBackInTheirOrder()
        Dim words As New NumberWords
        For Each word As String In {"zero", "one", "two"}
            words.Numbers.Add(New NumberWord With {.Word = word})
        Next
        Dim sw As New StringWriter()
        Dim writer As New XmlTextWriter(sw)
        ' The words are written inside a settings element because ReadProperties is later given an
        ' iterator placed on that element.
        writer.WriteStartElement("settings")
        words.WriteProperties(writer, "NumberWordsActive")
        writer.WriteEndElement()
        writer.Flush()

        Dim iterator As XPathNodeIterator = New XPathDocument(New StringReader(sw.ToString())).CreateNavigator().Select("settings")
        ' MoveNext places the iterator on the first settings node; until it is called, the
        ' iterator points at no node.
        iterator.MoveNext()
        Dim readBack As New NumberWords
        readBack.ReadProperties(iterator, "NumberWordsActive")
        ' The words must come back in the order they were written.
        Assert.Equal({"zero", "one", "two"}, readBack.Numbers.Select(Function(n) n.Word))
    End Sub
#End Region

#Region " Generated values "
    ''' <summary>
    ''' Values stay in the range; a range too small for the exercises repeats values and says so.
    ''' </summary>
    <Fact>
    Public Sub BaseTenBlocksKeepsItsRangeAndCountsRepeats()
        ' 5 to 9 holds only 5 distinct values, so 8 exercises need 8 − 5 = 3 repeats.
        Dim blocks As New BaseTenBlocks With {.RangeLow = 5, .RangeHigh = 9, .NumberOfExercises = 8}
        blocks.GenerateNewData()
        Assert.Equal(8, blocks.ValueSets.Count)
        Assert.All(blocks.ValueSets, Sub(v) Assert.InRange(v.NumericValue, 5, 9))
        Assert.Equal(5, blocks.ValueSets.Select(Function(v) v.NumericValue).Distinct().Count())
        Assert.Equal(3, blocks.DuplicateCount)
        Assert.True(blocks.ShowDuplicates)
    End Sub

    ''' <summary>
    ''' A low end above the high end draws only the high end.
    ''' </summary>
    <Fact>
    Public Sub ComparingNumbersWithLowAboveHighUsesTheHighEnd()
        ' With the low end above the high end, both values of each exercise are 7, so every
        ' comparison is equal.
        Dim comparing As New ComparingNumbers With {.RangeLow = 50, .RangeHigh = 7, .NumberOfExercises = 3}
        comparing.GenerateNewData()
        Assert.All(comparing.ValueSets, Sub(v)
                                            Assert.Equal(7D, v.DValue1)
                                            Assert.Equal("=", v.Comparison)
                                        End Sub)
    End Sub

    <Fact>
    Public Sub NumberLinesOfIntegersFollowTheirSettings()
        ' One increment of 5 and 3 to 5 displayed points: for example, 4 displayed points give (4
        ' − 1) × 5 + 1 = 16 points.
        Dim lines As New NumberLinesIntegers With {.NumberOfPointsLow = 3, .NumberOfPointsHigh = 5, .StartPointLow = -30, .StartPointHigh = 30,
            .Increments = "5", .NumberOfPlacementPoints = NumberOfPlacementPointsEnumeration.Two, .NumberOfExercises = 6}
        lines.GenerateNewData()
        Assert.Equal(6, lines.ValueSets.Count)
        For Each valueSet As NumberLinesIntegersValueSet In lines.ValueSets
            Assert.InRange(valueSet.NumberOfDisplayedPoints, 3, 5)
            Assert.InRange(valueSet.StartPoint, -30L, 30L)
            Assert.Equal((valueSet.NumberOfDisplayedPoints - 1) * 5 + 1, valueSet.Points.Count)
            ' The Two setting gives each line exactly two answer points.
            Assert.Equal(2, valueSet.Points.Cast(Of NumberLinePoint).Count(Function(p) p.IsAnswerPoint))
        Next
    End Sub

    ''' <summary>
    ''' With no activity type ticked every exercise asks what comes before; the three numbers are
    ''' consecutive.
    ''' </summary>
    <Fact>
    Public Sub BeforeAfterBetweenWithNoTypeAsksBefore()
        ' Casting 0 to the enumeration leaves no activity type selected.
        Dim activity As New BeforeAfterBetween With {.ActivityType = CType(0, BeforeAfterBetweenActivityTypeEnumerations), .RangeLow = 10, .RangeHigh = 20, .NumberOfExercises = 5}
        activity.GenerateNewData()
        Assert.Equal(5, activity.ValueSets.Count)
        Assert.All(activity.ValueSets, Sub(v)
                                           Assert.Equal("before", v.ActivityType)
                                           Assert.InRange(v.Value1, 10, 20)
                                           ' The second and third numbers follow the first one by
                                           ' one, for example 12, 13, 14.
                                           Assert.Equal({v.Value1 + 1, v.Value1 + 2}, {v.Value2, v.Value3})
                                       End Sub)
    End Sub
#End Region

End Class
