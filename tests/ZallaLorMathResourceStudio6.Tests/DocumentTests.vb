Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' The document core as a user drives it: activities and a text block on a page, saved and opened
''' again, an addition undone and redone, the document printed.
''' </summary>
Public Class DocumentTests

    ''' <summary>Calls one of the view's Friend jobs (AddDesignElement, Save, GenerateSet).</summary>
    Friend Shared Function Run(view As UDocumentView, job As String, ParamArray args As Object()) As Object
        Return GetType(UDocumentView).GetMethod(job, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(view, args)
    End Function

    Private Shared Function Elements(view As UDocumentView) As ElementCollection
        Return view.DocumentData.Sections(0).DataElements
    End Function

    Private Shared Function Solutions(element As Element) As String()
        Return element.Items.Cast(Of Items.Exercise)().Select(Function(exercise) exercise.AcquireFormattedSolution()).ToArray()
    End Function

    ''' <summary>The PDFs the printer writes besides the earlier ones, waited for (30 s at the most) until there are as many as expected; the folder is made with the first job.</summary>
    Private Shared Function PrintedFiles(pdfFolder As String, earlier As HashSet(Of String), expected As Integer) As String()
        Dim printed As String() = {}
        For wait As Integer = 1 To 60
            printed = If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf"), New String() {}).Where(Function(f) Not earlier.Contains(f)).ToArray()
            If printed.Length = expected Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Return printed
    End Function

    <Fact>
    Public Sub DocumentOpensAgainWithTheSameElementsAndValues()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "core-document.ro6")
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            ExerciseFamiliesTests.AddFromMenu(workspace, "Basic Division")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Run(view, "AddDesignElement", "Text Block")
            CType(Elements(view)(2), TextElement).Text = "Name and date"
            view.DocumentData.Properties.MyFooterProperties.StartPage = 2
            view.FilePath = filePath
            Assert.True(CBool(Run(view, "Save")))
            Dim names As String() = Elements(view).Cast(Of Element)().Select(Function(e) e.ElementName).ToArray()
            Dim counts As Integer() = {CType(Elements(view)(0), ExerciseSet).NumberOfExercises, CType(Elements(view)(1), ExerciseSet).NumberOfExercises}
            Dim instructions As String() = {CType(Elements(view)(0), ExerciseSet).Instructions.Text, CType(Elements(view)(1), ExerciseSet).Instructions.Text}
            Dim answers As String()() = {Solutions(Elements(view)(0)), Solutions(Elements(view)(1))}
            ' The saved document is closed, so opening the file reads it rather than selecting its tab.
            workspace.CloseActiveDocument()

            workspace.OpenDocument(filePath)
            Application.DoEvents()
            Dim opened As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Assert.NotSame(view, opened)
            Assert.Equal(names, Elements(opened).Cast(Of Element)().Select(Function(e) e.ElementName).ToArray())
            For i As Integer = 0 To 1
                Dim reopened As ExerciseSet = CType(Elements(opened)(i), ExerciseSet)
                Assert.Equal(counts(i), reopened.NumberOfExercises)
                Assert.Equal(instructions(i), reopened.Instructions.Text)
                Assert.Equal(answers(i), Solutions(reopened))
            Next
            Assert.Equal("Name and date", CType(Elements(opened)(2), TextElement).Text)
            Assert.Equal(2, opened.DocumentData.Properties.MyFooterProperties.StartPage)
        Finally
            workspace.Dispose()
            File.Delete(filePath)
        End Try
    End Sub

    <Fact>
    Public Sub UndoTakesAnAddedElementAwayAndRedoBringsItBack()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Run(view, "AddDesignElement", "Text Block")
            Assert.Equal(2, Elements(view).Count)

            view.Undo()
            Assert.Equal(1, Elements(view).Count)
            Assert.Equal("QuickFacts", Elements(view)(0).ElementName)

            view.Redo()
            Assert.Equal(2, Elements(view).Count)
            Assert.IsType(Of TextElement)(Elements(view)(1))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Needs the PDF printer of CUPS as the default printer (.ci/run sets it up); each job arrives as
    ''' a PDF in $HOME/PDF. Quick print sends the document and then its answer key.
    ''' </summary>
    <Fact>
    Public Sub PrintedDocumentReachesThePrinterWithOnePagePerDocumentPage()
        Assert.Equal("PDF", New PrinterSettings().PrinterName)
        Dim pdfFolder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim earlier As New HashSet(Of String)(If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf"), New String() {}))
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Dim facts As ExerciseSet = CType(Elements(view)(0), ExerciseSet)
            ' Wide row spacing spreads the exercises over more than one page.
            facts.Appearance.RowSpacing = 300
            facts.NumberOfExercises = 40
            Run(view, "GenerateSet")
            Dim pageCount As Integer = view.DocumentPages.Pages.Count
            Assert.True(pageCount > 1)

            view.QuickPrint()

            Dim printed As String() = PrintedFiles(pdfFolder, earlier, 2)
            Assert.Equal(2, printed.Length)
            For Each pdf As String In printed
                Threading.Thread.Sleep(500)
                Dim pages As Integer = Regex.Matches(File.ReadAllText(pdf, Text.Encoding.GetEncoding(28591)), "/Type\s*/Page[^s]").Count
                Assert.Equal(pageCount, pages)
                File.Delete(pdf)
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The preview dialog draws every page through the print document; a timer closes it once the
    ''' pages are drawn, so no dialog is left waiting.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewShowsEveryPage()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Dim facts As ExerciseSet = CType(Elements(view)(0), ExerciseSet)
            facts.Appearance.RowSpacing = 300
            facts.NumberOfExercises = 40
            Run(view, "GenerateSet")
            Dim drawn As Integer = 0
            AddHandler view.MyPrintDocument.PrintPage, Sub() drawn += 1
            Dim closer As New Timer With {.Interval = 2000}
            AddHandler closer.Tick, Sub()
                                        closer.Stop()
                                        Application.OpenForms.OfType(Of PrintPreviewDialog)().First().Close()
                                    End Sub
            closer.Start()
            CType(CType(workspace.MainMenuStrip.Items("MenuItemFile"), ToolStripMenuItem).DropDownItems("MenuItemPrintPreview"), ToolStripMenuItem).PerformClick()
            Assert.True(view.DocumentPages.Pages.Count > 1)
            Assert.Equal(view.DocumentPages.Pages.Count, drawn)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ZoomToPageWidthFitsALandscapePage()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            view.MyPrintDocument.DefaultPageSettings.Landscape = True
            Run(view, "UpdateAfterPagePrinterChange")
            CType(CType(workspace.MainMenuStrip.Items("MenuItemView"), ToolStripMenuItem).DropDownItems("MenuItemZoomPageWidth"), ToolStripMenuItem).PerformClick()
            Dim panelWidth As Integer = view.Controls.Find("PanelDocumentViewDocumentBase", True)(0).Width
            Assert.InRange(view.DocumentPages.PageWidth * view.Zoom \ 100, panelWidth * 9 \ 10, panelWidth)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A cut text block pastes back, and a deleted one comes back on undo, both drawn with their
    ''' own font.
    ''' </summary>
    <Fact>
    Public Sub CutOrDeletedTextBlockComesBackByPasteOrUndo()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Run(view, "AddDesignElement", "Text Block")
            Dim cut As DocObject = CType(Run(view, "CutSelectedObject"), DocObject)
            Run(view, "PasteObject", cut, Enumerations.PastePositionEnumeration.PasteAfter)
            Assert.IsType(Of TextElement)(Elements(view)(0))

            Run(view, "DeleteObject")
            Assert.Equal(0, Elements(view).Count)
            view.Undo()
            Assert.IsType(Of TextElement)(Elements(view)(0))
            Run(view, "DrawPageWithResize", 0)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Print through the print dialog (a timer presses its Print button) reaches the PDF printer
    ''' with the document's page, drawn: its exercises read back from the PDF. The print warning is
    ''' off, as for a user who ticked "Do not show this message again".
    ''' </summary>
    <Fact>
    Public Sub PrintDialogSendsTheDocumentToThePrinter()
        Dim pdfFolder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim earlier As New HashSet(Of String)(If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf"), New String() {}))
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            FormWorkspace.AppSettings.MyInfoPops.HidePrintWarning = True
            Dim presser As New Timer With {.Interval = 1000}
            AddHandler presser.Tick, Sub()
                                         presser.Stop()
                                         CType(Application.OpenForms.OfType(Of FormPrintDialog)().First().Controls("ButtonOK"), Button).PerformClick()
                                     End Sub
            presser.Start()
            view.Print()

            Dim printed As String() = PrintedFiles(pdfFolder, earlier, 1)
            Assert.Equal(1, printed.Length)
            Threading.Thread.Sleep(500)
            Assert.Equal(1, Regex.Matches(File.ReadAllText(printed(0), Text.Encoding.GetEncoding(28591)), "/Type\s*/Page[^s]").Count)
            Dim pdfToText As New Diagnostics.ProcessStartInfo("pdftotext", """" & printed(0) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Assert.NotEqual("", Diagnostics.Process.Start(pdfToText).StandardOutput.ReadToEnd().Trim())
            File.Delete(printed(0))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Quick print after a print of the odd pages only sends every page again, of the document and
    ''' of its answer key.
    ''' </summary>
    <Fact>
    Public Sub QuickPrintAfterPrintingOddPagesPrintsEveryPage()
        Dim pdfFolder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim earlier As New HashSet(Of String)(If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf"), New String() {}))
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Dim facts As ExerciseSet = CType(Elements(view)(0), ExerciseSet)
            facts.Appearance.RowSpacing = 300
            facts.NumberOfExercises = 40
            Run(view, "GenerateSet")
            Dim pageCount As Integer = view.DocumentPages.Pages.Count
            Assert.True(pageCount > 1)
            FormWorkspace.AppSettings.MyInfoPops.HidePrintWarning = True
            Dim presser As New Timer With {.Interval = 1000}
            AddHandler presser.Tick, Sub()
                                         presser.Stop()
                                         Dim dialog As FormPrintDialog = Application.OpenForms.OfType(Of FormPrintDialog)().First()
                                         CType(dialog.Controls("ComboBoxItemPages"), ComboBox).SelectedItem = dialog.ComboItemOddPages
                                         CType(dialog.Controls("ButtonOK"), Button).PerformClick()
                                     End Sub
            presser.Start()
            view.Print()

            Dim drawn As Integer = 0
            AddHandler view.MyPrintDocument.PrintPage, Sub() drawn += 1
            view.QuickPrint()
            For Each pdf As String In PrintedFiles(pdfFolder, earlier, 3)
                File.Delete(pdf)
            Next
            Assert.Equal(2 * pageCount, drawn)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>A set added while a later page is shown lands on that page, and the view stays there.</summary>
    <Fact>
    Public Sub AddedSetOnALaterPageKeepsTheViewOnItsPage()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            While view.DocumentPages.Pages.Count < 3
                ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            End While
            ExerciseFamiliesTests.AddFromMenu(workspace, "Fact Families")
            Dim added As Element = Elements(view)(Elements(view).Count - 1)
            Assert.Equal("BasicNumberOperations.FactFamilies", added.ElementName)
            Assert.True(added.Items(0).PageNumber >= 2)
            Assert.Equal(added.Items(0).PageNumber, view.CurrentPageIndex)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' In a two-column section whose first column runs onto a second page, a set in the short
    ''' second column lies on the first page, and the view shows that page.
    ''' </summary>
    <Fact>
    Public Sub SetInTheShortColumnOfATwoColumnSectionIsOnTheFirstPage()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Run(view, "AddSection", Enumerations.SectionTypeEnumeration.TwoColumn)
            Dim section As Section = view.DocumentData.Sections(view.DocumentData.ActiveDataSectionIndex)
            Dim quickFacts As ToolStripItem = CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = "Quick Facts")
            While view.DocumentPages.Pages.Count < 2
                quickFacts.PerformClick()
            End While
            section.ActiveSegmentColumnIndex = 1
            quickFacts.PerformClick()
            Dim added As Element = section.DataElements.Cast(Of Element)().Single(Function(e) e.AssignedColumnIndex = 1)
            Assert.All(added.Items.Cast(Of Items.Item)(), Sub(item) Assert.Equal(0, item.PageNumber))
            Assert.Equal(0, view.CurrentPageIndex)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>A divider line takes its one-unit line and the padding above and below it.</summary>
    <Fact>
    Public Sub DividerLineTakesItsLineAndPadding()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Run(view, "AddDesignElement", "Horizontal Line")
            Assert.IsType(Of LineElement)(Elements(view)(0))
            Assert.Equal(1 + 5 + 5, view.DocumentPages.Pages(0).SectionSegments(0).Columns(0).ElementSegments(0).Height)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Home > Generate All Sets asks first, as the page's menu does; the question closed without a
    ''' Yes leaves the values as they were.
    ''' </summary>
    <Fact>
    Public Sub GenerateAllSetsFromTheMenuAsksFirst()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim shown As New List(Of String)
        Dim closer As Timer = TimeMeasureGeometryActivityTests.CloseMessageBoxes(shown)
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Dim before As String() = Solutions(Elements(view)(0))
            CType(CType(workspace.MainMenuStrip.Items("MenuItemHome"), ToolStripMenuItem).DropDownItems("MenuItemGenerateAll"), ToolStripMenuItem).PerformClick()
            Assert.Contains("Yes No", Assert.Single(shown))
            Assert.Equal(before, Solutions(Elements(view)(0)))
        Finally
            closer.Dispose()
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' File > Page Setup... OK'd with no change leaves the page a printable area for a "Printable
    ''' area" background to fill, though the printer here reports it as 0 by 0.
    ''' </summary>
    <Fact>
    Public Sub PageSetupKeepsThePrintableArea()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Dim presser As New Timer With {.Interval = 1000}
            AddHandler presser.Tick, Sub()
                                         presser.Stop()
                                         Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Modal).AcceptButton.PerformClick()
                                     End Sub
            presser.Start()
            CType(CType(workspace.MainMenuStrip.Items("MenuItemFile"), ToolStripMenuItem).DropDownItems("MenuItemPageSetup"), ToolStripMenuItem).PerformClick()
            Dim page As Page = view.DocumentPages.Pages(0)
            Assert.True(page.PrintableAreaWidth > 0 AndAlso page.PrintableAreaHeight > 0)
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
