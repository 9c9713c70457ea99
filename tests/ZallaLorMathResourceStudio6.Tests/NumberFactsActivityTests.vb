Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' Number facts and operations activities, as a user takes them: chosen from the Activities menu,
''' saved and opened again.
''' </summary>
Public Class NumberFactsActivityTests

    ''' <summary>
    ''' The activity's menu entry puts its exercises on the page; the saved document opens with the
    ''' same exercises and settings.
    ''' </summary>
    <Theory>
    <InlineData("Quick Facts", "QuickFacts")>
    <InlineData("Basic Multiplication", "BasicMultiplication")>
    <InlineData("Basic Division", "BasicDivision")>
    <InlineData("Mixed Basic Operations", "MixedBasicOps")>
    <InlineData("Multiple Operations: Addition Subtraction", "AdditionSubtraction")>
    <InlineData("Advanced Addition", "AdvancedAddition")>
    <InlineData("Advanced Subtraction", "AdvancedSubtraction")>
    <InlineData("Advanced Multiplication", "AdvancedMultiplication")>
    <InlineData("Advanced Division", "AdvancedDivision")>
    <InlineData("Advanced Division - Remainders", "AdvancedDivisionRemainders")>
    <InlineData("Multiple Addends", "MultipleAddends")>
    <InlineData("Multiple Operations", "AdvancedOps.MultipleOperations")>
    <InlineData("Circle Drills Addition", "CircleDrills.CircleDrillAddition")>
    <InlineData("Circle Drills Subtraction", "CircleDrills.CircleDrillSubtraction")>
    <InlineData("Circle Drills Multiplication", "CircleDrills.CircleDrillMultiplication")>
    <InlineData("Circle Drills Division", "CircleDrills.CircleDrillDivision")>
    <InlineData("Fact Families", "BasicNumberOperations.FactFamilies")>
    <InlineData("Input Output", "InputOutput")>
    <InlineData("Magic Squares", "MagicSquares")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        ' Each theory case starts its own workspace and writes to a temporary file named after its
        ' element name, so the cases do not share a file.
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "number-facts-" & elementName & ".mrd")
        Try
            ' The element name is what the document saves the activity as. Names such as
            ' CircleDrills.CircleDrillAddition include their prefix.
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)
            ' SavedSections saves the view to the file and returns the saved section text, which
            ' is compared after reopening.
            Dim saved As String = TimeMeasureGeometryActivityTests.SavedSections(view, filePath)

            ' DoEvents lets the workspace handle the opening before the newly selected view is
            ' read. NotSame confirms a new view was made, not the old one reused.
            workspace.OpenDocument(filePath)
            Application.DoEvents()
            Dim opened As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Assert.NotSame(view, opened)
            Assert.Equal(added.Items.Count, opened.DocumentData.Sections(0).DataElements(0).Items.Count)
            ' Saving the reopened document must give text identical to the first save, so no
            ' exercise or setting is lost between saving and opening.
            Assert.Equal(saved, TimeMeasureGeometryActivityTests.SavedSections(opened, filePath))
        Finally
            workspace.Dispose()
            ' The workspace is disposed and the temporary file deleted even when an assertion
            ' fails.
            File.Delete(filePath)
        End Try
    End Sub

    ''' <summary>A money amount typed in the editor with three decimal places is kept to the cent.</summary>
    <Fact>
    Public Sub CurrencyTypedWithThreePlacesIsKeptToTheCent()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' Edit does not return until the editor closes. A timer firing every 200 ms on the message
        ' loop therefore fills the open subtraction editors and presses OK.
        Using fill As New Timer With {.Interval = 200}
            AddHandler fill.Tick, Sub()
                                      For Each editor As AdvancedSubtractionEditor In Application.OpenForms.OfType(Of AdvancedSubtractionEditor)().ToList()
                                          ' The amount is written in the current culture, so the
                                          ' editor reads its decimal separator correctly.
                                          editor.Controls.Find("TextBox1", True)(0).Text = (12.345D).ToString(Globalization.CultureInfo.CurrentCulture)
                                          editor.Controls.Find("TextBox2", True)(0).Text = "1"
                                          CType(editor.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                      Next
                                  End Sub
            Try
                Dim added As AdvancedSubtraction = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Advanced Subtraction"), AdvancedSubtraction)
                ' Currency is switched on and the set updated before editing, so the exercise
                ' treats its numbers as money.
                added.Currency = True
                added.ExerciseSetUpdate()
                Dim exercise As AdvancedSubtractionExercise = CType(added.Items(0), AdvancedSubtractionExercise)
                fill.Start()
                Assert.True(exercise.Edit())
                ' 12.345 is halfway between cents and is kept as 12.35. Rounding to even would
                ' give 12.34 instead.
                Assert.Equal(12.35D, exercise.NumberGroup.Numbers(0).DecimalValue)
            Finally
                workspace.Dispose()
            End Try
        End Using
    End Sub

End Class
