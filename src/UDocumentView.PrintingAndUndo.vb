' Handles printing, the options property grid and undo/redo for the document view. Print settings
' pass between three places: the print document's default page settings, the document's own
' PrintSettings, and the application-wide settings in FormWorkspace. Print and QuickPrint set up
' the page range and print controller, then ProcessPrintJob or ProcessRegeneratePrintJob call
' PrintDocument and PrintKey. Those two set m_printKey and m_printPageCount before each job, and
' the PrintPage handler reads them to draw one page per event. Undo and Redo put stored data in
' place, rebuild its exercises and reload the grid, with BlockUndoAdd set so that the rebuild adds
' no undo entry.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Security.Policy
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.BCParser
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.EventArguments
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Xml.Serialization
Imports System.Drawing

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region " Controls "
#End Region

#Region " Variables "

#End Region

#Region " Print Methods "
    ''' <summary>
    ''' Margins and paper size are copied first because every fallback in the Try blocks below is
    ''' worked out from them, so they must stay ahead of those blocks.
    ''' </summary>
    Private Sub UpdatePageSettings()
        DocumentPages.PrintSettings.Landscape = MyPrintDocument.DefaultPageSettings.Landscape
        DocumentPages.PrintSettings.MarginsLeft = MyPrintDocument.DefaultPageSettings.Margins.Left
        DocumentPages.PrintSettings.MarginsTop = MyPrintDocument.DefaultPageSettings.Margins.Top
        DocumentPages.PrintSettings.MarginsRight = MyPrintDocument.DefaultPageSettings.Margins.Right
        DocumentPages.PrintSettings.MarginsBottom = MyPrintDocument.DefaultPageSettings.Margins.Bottom
        DocumentPages.PrintSettings.PaperHeight = MyPrintDocument.DefaultPageSettings.PaperSize.Height
        DocumentPages.PrintSettings.PaperWidth = MyPrintDocument.DefaultPageSettings.PaperSize.Width
        DocumentPages.PrintSettings.PaperSizeKind = MyPrintDocument.DefaultPageSettings.PaperSize.Kind.ToString
        DocumentPages.PrintSettings.PrinterName = MyPrintDocument.DefaultPageSettings.PrinterSettings.PrinterName

        ' Reading PrintableArea and Bounds queries the printer and can throw; each value then
        ' falls back to the margin or paper size already copied above.
        Try
            DocumentPages.PrintSettings.PrintableAreaLeft = MyPrintDocument.DefaultPageSettings.PrintableArea.Left
        Catch ex As InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
        Catch ex As OverflowException
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
        Catch ex As Win32Exception
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
        End Try

        Try
            DocumentPages.PrintSettings.PrintableAreaTop = MyPrintDocument.DefaultPageSettings.PrintableArea.Top
        Catch ex As InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
        Catch ex As OverflowException
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
        Catch ex As Win32Exception
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
        End Try

        ' If the printer can't report the width, it is worked out from the paper: a paper width of
        ' 850 with left and right margins of 100 gives 650.
        Try
            DocumentPages.PrintSettings.PrintableAreaWidth = MyPrintDocument.DefaultPageSettings.PrintableArea.Width
        Catch ex As InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaWidth = (DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft) - DocumentPages.PrintSettings.MarginsRight
        Catch ex As OverflowException
            DocumentPages.PrintSettings.PrintableAreaWidth = (DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft) - DocumentPages.PrintSettings.MarginsRight
        Catch ex As Win32Exception
            DocumentPages.PrintSettings.PrintableAreaWidth = (DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft) - DocumentPages.PrintSettings.MarginsRight
        End Try

        ' The height fallback works the same way: a paper height of 1100 with top and bottom
        ' margins of 100 gives 900.
        Try
            DocumentPages.PrintSettings.PrintableAreaHeight = MyPrintDocument.DefaultPageSettings.PrintableArea.Height
        Catch ex As InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaHeight = (DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop) - DocumentPages.PrintSettings.MarginsBottom
        Catch ex As OverflowException
            DocumentPages.PrintSettings.PrintableAreaHeight = (DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop) - DocumentPages.PrintSettings.MarginsBottom
        Catch ex As Win32Exception
            DocumentPages.PrintSettings.PrintableAreaHeight = (DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop) - DocumentPages.PrintSettings.MarginsBottom
        End Try

        ' Height and width share one Try, so if reading the width throws after the height
        ' succeeded, both end up as the paper size.
        Try
            DocumentPages.PrintSettings.BoundsHeight = MyPrintDocument.DefaultPageSettings.Bounds.Height
            DocumentPages.PrintSettings.BoundsWidth = MyPrintDocument.DefaultPageSettings.Bounds.Width
        Catch ex As InvalidPrinterException
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        Catch ex As OverflowException
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        Catch ex As Win32Exception
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        End Try

        ' This runs after PrintSettings is filled, so SetGobalPrintProperties copies the new
        ' values into the application settings.
        DocumentPages.SetPageDimensions(MyPrintDocument.DefaultPageSettings.Landscape, MyPrintDocument.DefaultPageSettings.PaperSize.Width, MyPrintDocument.DefaultPageSettings.PaperSize.Height)

        SetGobalPrintProperties()
    End Sub


    ''' <summary>
    ''' Records the printer settings as the workspace-wide current printer, which Print and
    ''' QuickPrint later compare against. It copies the page fields to the application settings, but
    ''' not the printable-area fields.
    ''' </summary>
    Private Sub SetGobalPrintProperties()
        FormWorkspace.CurrentPrinterSettings = CType(Utilities.DeepClone(MyPrintDocument.PrinterSettings), PrinterSettings)
        FormWorkspace.AppSettings.PrintSettings.Landscape = DocumentPages.PrintSettings.Landscape
        FormWorkspace.AppSettings.PrintSettings.MarginsLeft = DocumentPages.PrintSettings.MarginsLeft
        FormWorkspace.AppSettings.PrintSettings.MarginsTop = DocumentPages.PrintSettings.MarginsTop
        FormWorkspace.AppSettings.PrintSettings.MarginsRight = DocumentPages.PrintSettings.MarginsRight
        FormWorkspace.AppSettings.PrintSettings.MarginsBottom = DocumentPages.PrintSettings.MarginsBottom
        FormWorkspace.AppSettings.PrintSettings.PaperHeight = DocumentPages.PrintSettings.PaperHeight
        FormWorkspace.AppSettings.PrintSettings.PaperWidth = DocumentPages.PrintSettings.PaperWidth
        FormWorkspace.AppSettings.PrintSettings.PaperSizeKind = DocumentPages.PrintSettings.PaperSizeKind
        FormWorkspace.AppSettings.PrintSettings.PrinterName = DocumentPages.PrintSettings.PrinterName
        FormWorkspace.AppSettings.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.BoundsHeight
        FormWorkspace.AppSettings.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.BoundsWidth
    End Sub

    ''' <summary>
    ''' Loads the global print settings, if set to be active.
    ''' </summary>
    Private Sub LoadGlobalPrintProperties()
        ' When global settings are active, they overwrite this document's settings. Otherwise this
        ' document's settings become the global ones and the flag is set, so later calls, from any
        ' document, take them. Printable-area values move in neither direction.
        If FormWorkspace.AppSettings.GlobalPrintSettingsActive Then
            DocumentPages.PrintSettings.PrinterName = FormWorkspace.AppSettings.PrintSettings.PrinterName
            DocumentPages.PrintSettings.PaperSizeKind = FormWorkspace.AppSettings.PrintSettings.PaperSizeKind
            DocumentPages.PrintSettings.PaperWidth = FormWorkspace.AppSettings.PrintSettings.PaperWidth
            DocumentPages.PrintSettings.PaperHeight = FormWorkspace.AppSettings.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = FormWorkspace.AppSettings.PrintSettings.BoundsWidth
            DocumentPages.PrintSettings.BoundsHeight = FormWorkspace.AppSettings.PrintSettings.BoundsHeight
            DocumentPages.PrintSettings.Landscape = FormWorkspace.AppSettings.PrintSettings.Landscape
            DocumentPages.PrintSettings.MarginsLeft = FormWorkspace.AppSettings.PrintSettings.MarginsLeft
            DocumentPages.PrintSettings.MarginsTop = FormWorkspace.AppSettings.PrintSettings.MarginsTop
            DocumentPages.PrintSettings.MarginsRight = FormWorkspace.AppSettings.PrintSettings.MarginsRight
            DocumentPages.PrintSettings.MarginsBottom = FormWorkspace.AppSettings.PrintSettings.MarginsBottom
        Else
            FormWorkspace.AppSettings.PrintSettings.PrinterName = DocumentPages.PrintSettings.PrinterName
            FormWorkspace.AppSettings.PrintSettings.PaperSizeKind = DocumentPages.PrintSettings.PaperSizeKind
            FormWorkspace.AppSettings.PrintSettings.PaperWidth = DocumentPages.PrintSettings.PaperWidth
            FormWorkspace.AppSettings.PrintSettings.PaperHeight = DocumentPages.PrintSettings.PaperHeight
            FormWorkspace.AppSettings.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.BoundsWidth
            FormWorkspace.AppSettings.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.BoundsHeight
            FormWorkspace.AppSettings.PrintSettings.Landscape = DocumentPages.PrintSettings.Landscape
            FormWorkspace.AppSettings.PrintSettings.MarginsLeft = DocumentPages.PrintSettings.MarginsLeft
            FormWorkspace.AppSettings.PrintSettings.MarginsTop = DocumentPages.PrintSettings.MarginsTop
            FormWorkspace.AppSettings.PrintSettings.MarginsRight = DocumentPages.PrintSettings.MarginsRight
            FormWorkspace.AppSettings.PrintSettings.MarginsBottom = DocumentPages.PrintSettings.MarginsBottom
            FormWorkspace.AppSettings.GlobalPrintSettingsActive = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the changing of the printer within a Print Document operation.
    ''' </summary>
    Private Sub OnPrinterChanged(ByVal sender As Object, ByVal e As PrinterChangeEventArgs)
        ' The wait cursor is reset in Finally, so it is restored even if the printer switch or the
        ' update throws.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' The new printer's settings take over, and the document's own margins are then
            ' written back so the chosen margins survive the printer change.
            MyPrintDocument.PrinterSettings = e.PrinterSettings
            MyPrintDocument.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
            MyPrintDocument.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
            MyPrintDocument.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
            MyPrintDocument.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom
            UpdateAfterPagePrinterChange()
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Main entry point to print the worksheet.
    ''' </summary>
    Public Sub Print()
        'Begin printing process
        If HasInactiveActivities() Then
            ' The result of ShowInfoPop is stored as HidePrintWarning, so once it returns True
            ' this warning is no longer shown.
            If Not FormWorkspace.AppSettings.MyInfoPops.HidePrintWarning Then FormWorkspace.AppSettings.MyInfoPops.HidePrintWarning = FormWorkspace.ShowInfoPop("At least one activity in your document is not active in your current edition of Math Resource Studio and will print obscured.")
        End If

        Using fPrint As New FormPrintDialog
            fPrint.Text = "Print Document"
            ' Aligns the printer with the workspace-wide current printer before the dialog opens.
            If MyPrintDocument.PrinterSettings.PrinterName <> FormWorkspace.CurrentPrinterSettings.PrinterName Then MyPrintDocument.PrinterSettings.PrinterName = FormWorkspace.CurrentPrinterSettings.PrinterName
            ' The page range covers the whole document, and the dialog may then narrow it.
            MyPrintDocument.PrinterSettings.MinimumPage = 1
            MyPrintDocument.PrinterSettings.MaximumPage = DocumentPages.Pages.Count
            MyPrintDocument.PrinterSettings.FromPage = 1
            MyPrintDocument.PrinterSettings.ToPage = DocumentPages.Pages.Count
            ' StandardPrintController prints without a progress dialog. OriginAtMargins places the
            ' graphics origin at the margin corner.
            MyPrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController
            MyPrintDocument.OriginAtMargins = True
            fPrint.PrepareDialog(MyPrintDocument, DocumentPages.Pages.Count)
            ' Printer changes made inside the dialog go through OnPrinterChanged, which reapplies
            ' the document margins and updates the page.
            AddHandler fPrint.OnPrinterChanged, AddressOf OnPrinterChanged
            If fPrint.ShowDialog() = DialogResult.OK Then
                fPrint.Refresh()
                ' The dialog's settings are taken as they are: Mono's PrinterSettings cannot be
                ' serialized, and its Clone loses the page range and copies.
                MyPrintDocument.PrinterSettings = fPrint.MyPrinterSettings
                ' Page settings are taken from the dialog's printer settings through
                ' Utilities.DeepClone.
                MyPrintDocument.DefaultPageSettings = CType(Utilities.DeepClone(fPrint.MyPrinterSettings.DefaultPageSettings), PageSettings)
                If fPrint.ComboBoxItemCollating.SelectedItem Is fPrint.ComboItemCollated Then
                    MyPrintDocument.PrinterSettings.Collate = True
                Else
                    MyPrintDocument.PrinterSettings.Collate = False
                End If

                ' Stepping over alternate pages only applies when there is more than one page. The
                ' starting page still comes from FromPage, which is how odd or even pages are
                ' chosen.
                m_evenOrOddPages = False
                If DocumentPages.Pages.Count > 1 Then
                    If fPrint.ComboBoxItemPages.SelectedItem Is fPrint.ComboItemOddPages OrElse fPrint.ComboBoxItemPages.SelectedItem Is fPrint.ComboItemEvenPages Then
                        m_evenOrOddPages = True
                    End If
                End If

                ' With regenerate checked, each copy gets a new data set instead of repeating the
                ' same pages.
                If Not fPrint.CheckBoxItemRegenerate.Checked Then
                    ProcessPrintJob(fPrint.DocumentCopies, fPrint.AnswerKeyCopies)
                Else
                    ProcessRegeneratePrintJob(fPrint.DocumentCopies, fPrint.AnswerKeyCopies)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Main entry point to quick print the worksheet using default printer settings.
    ''' </summary>
    Public Sub QuickPrint()
        ' Checks that any printer is installed, then that the current printer name can be used,
        ' before printing one document copy and one answer key with no dialog.
        If Not PrintUtilities.PrinterInstalled() Then
            Utilities.ShowWarningMessage("No printers could be found. Check your printer collection in the system control panel and ensure that at least one printer is installed, is enabled, and is set as the default printer.")
        Else
            If MyPrintDocument.PrinterSettings.PrinterName <> FormWorkspace.CurrentPrinterSettings.PrinterName Then MyPrintDocument.PrinterSettings.PrinterName = FormWorkspace.CurrentPrinterSettings.PrinterName
            If Not PrintUtilities.IsValidPrinter(MyPrintDocument.PrinterSettings.PrinterName) Then
                Utilities.ShowWarningMessage("The default printer for this document cannot be accessed. Open the Print dialog and select a different printer.")
            Else
                MyPrintDocument.PrinterSettings.MinimumPage = 1
                MyPrintDocument.PrinterSettings.MaximumPage = DocumentPages.Pages.Count
                MyPrintDocument.PrinterSettings.FromPage = 1
                MyPrintDocument.PrinterSettings.ToPage = DocumentPages.Pages.Count
                MyPrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController
                MyPrintDocument.OriginAtMargins = True
                MyPrintDocument.PrinterSettings.Collate = True
                m_evenOrOddPages = False
                ProcessPrintJob(1, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Processes the number of copies of the print jobs (document and key).
    ''' </summary>
    Public Sub ProcessPrintJob(ByVal documents As Integer, ByVal answerKeys As Integer)
        ' A printer that accepts several copies gets one job per kind with Copies set. Otherwise
        ' each copy is sent as a separate one-copy job. All document copies go before any answer
        ' keys, and a count of zero or less prints nothing of that kind.
        If MyPrintDocument.PrinterSettings.MaximumCopies > 1 Then
            Try
                PrintDocument(documents)
                PrintKey(answerKeys)
            Catch ex As InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is not available.")
            End Try
        Else
            Try
                For i = 0 To documents - 1
                    PrintDocument(1)
                Next
                For i = 0 To answerKeys - 1
                    PrintKey(1)
                Next
            Catch ex As InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is not available.")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Processes the print jobs for each copy as a new data set.
    ''' </summary>
    Public Sub ProcessRegeneratePrintJob(ByVal documents As Integer, ByVal answerKeys As Integer)
        ' Each pass prints one document and, if any keys were asked for, exactly one key, so the
        ' key count only matters as zero or not. For example, 3 documents and 2 keys print doc,
        ' key, regenerate, doc, key, regenerate, doc, key. No regeneration follows the last pass,
        ' so the view keeps the data of the last printed set.
        Try
            MyPrintDocument.PrinterSettings.Copies = 1S
            MyPrintDocument.PrinterSettings.Collate = True
            For i = 0 To documents - 1
                PrintDocument(1)
                If answerKeys > 0 Then PrintKey(1)
                If i <> documents - 1 Then
                    GenerateSets() 'Regenerate all data.
                End If
            Next
        Catch ex As InvalidPrinterException
            Utilities.ShowWarningMessage("Printer is not available.")
        End Try
    End Sub

    ''' <summary>
    ''' Clears m_printKey so pages are drawn without answers. A count of zero or less sends nothing.
    ''' </summary>
    Private Sub PrintDocument(ByVal documents As Integer)
        If documents > 0 Then
            m_printKey = False
            MyPrintDocument.PrinterSettings.Copies = CType(documents, Short)

            'This global variable keeps track of the number of pages that have been sent to the printer
            'so far. It is initialized here from the first page to print.
            m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1

            Try        'Print the document to the printer
                MyPrintDocument.Print()
            Catch ex As Win32Exception
                ' A Win32Exception from the spooler is reported here and not passed to the caller.
                ' An InvalidPrinterException passes through to ProcessPrintJob.
                Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirrors PrintDocument but sets m_printKey so the answers are drawn. An ArgumentNullException
    ''' during printing is swallowed.
    ''' </summary>
    Private Sub PrintKey(ByVal answerKeys As Integer)
        If answerKeys > 0 Then
            m_printKey = True
            MyPrintDocument.PrinterSettings.Copies = CType(answerKeys, Short)

            'This global variable keeps track of the number of pages that have been sent to the printer
            'so far. It is initialized here from the first page to print.
            m_printPageCount = MyPrintDocument.PrinterSettings.FromPage - 1

            Try        'Print the document to the printer
                MyPrintDocument.Print()
            Catch ex As Win32Exception
                Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
                Exit Sub
            Catch ex As ArgumentNullException
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This is the event handler for the Print Document object. When PrintDoc.Print() is called, an individual PrintPage event
    ''' is raised for each page that needs to be printed. This event is what handles the actual rendering of each page.
    ''' </summary>
    Private Sub MyPrintDocumentPrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyPrintDocument.PrintPage
        'Local variable to help visualize the code
        Dim iLeftMargin As Integer = e.PageSettings.Margins.Left
        ' Draw gets the margins as offsets, a scale of 1 and the answer-key flag taken from
        ' m_printKey.
        Dim iTopMargin As Integer = e.PageSettings.Margins.Top

        ' An index past the end of Pages raises ArgumentOutOfRangeException, which ends the job
        ' and resets the counter for the next job.
        Try
            DocumentPages.Pages(m_printPageCount).Draw(e.Graphics, iLeftMargin, iTopMargin, 1, m_printKey, True)
        Catch ex As ArgumentOutOfRangeException
            'Canceled so terminate. 
            e.HasMorePages = False
            m_printPageCount = 0
            Exit Sub
        End Try

        'Increment our variable to track which page we are on
        If m_evenOrOddPages Then
            ' Stepping by two, with FromPage 2 and ToPage 6, the counter starts at 1 and draws
            ' indexes 1, 3 and 5 (pages 2, 4 and 6). It then reaches 7, which is not below 6, so
            ' the job stops.
            m_printPageCount += 2
        Else
            m_printPageCount += 1
        End If

        'If there are more pages to print, set the HasMorePage property in e to True.
        'This will trigger the PrintPage event to be raised again. If this is the 
        'last page to be printed, set the HasMorePages to False and reset the page
        'counting global variable to 0.
        If (m_printPageCount) < MyPrintDocument.PrinterSettings.ToPage Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            m_printPageCount = 0
        End If
    End Sub

    ''' <summary>
    ''' Readies the print document for the preview: every page, drawn as the view shows it (with the
    ''' answers only while the answer key is on), whatever the last print job left behind.
    ''' </summary>
    Friend Sub PreparePrintPreview()
        MyPrintDocument.PrinterSettings.FromPage = 1
        MyPrintDocument.PrinterSettings.ToPage = DocumentPages.Pages.Count
        MyPrintDocument.OriginAtMargins = True
        ' The preview shows answers only when the view's answer-key flag is on, and the counter
        ' starts from the first page.
        m_printKey = m_answerKey
        m_evenOrOddPages = False
        m_printPageCount = 0
    End Sub

#End Region

#Region " Refresh PropertyGrid "
    ''' <summary>
    ''' With Nothing, the grid is cleared, the bar goes back to "Options" and the save, expand and
    ''' collapse buttons are disabled. Otherwise the bar shows the object's Key.
    ''' </summary>
    Public Sub LoadElementPropertyGrid(docObject As DocData.DocObject)
        If docObject Is Nothing Then
            ElementPropertyGrid.LoadProperties(Nothing)
            BarOptions.Text = "Options"
            CheckBoxItemSaveOptions.Enabled = False
            ButtonItemExpandAll.Enabled = False
            ButtonItemCollapseAll.Enabled = False
        Else
            ElementPropertyGrid.LoadProperties(docObject)
            BarOptions.Text = docObject.Key
            CheckBoxItemSaveOptions.Enabled = True
            ButtonItemExpandAll.Enabled = True
            ButtonItemCollapseAll.Enabled = True
        End If
    End Sub

    Public Sub RefreshPropertyGrid()
        ElementPropertyGrid.Refresh()
    End Sub

#End Region

#Region " Undo-Redo "

    Public Sub AddUndo()
        ' BlockUndoAdd is set by Undo and Redo while they rebuild, so restored states are not
        ' stored again.
        If Not BlockUndoAdd Then
            'Add to undo-redo if not an Undo/Redo Pull operation.
            If UndoRedo.CurrentDocData IsNot Nothing Then
                UndoRedo.AddToStack(DocumentData)
                FormWorkspace.UpdateQatUndoButtons()
            Else
                UndoRedo.SetCurrent(DocumentData)
            End If
        End If
    End Sub

    Public Sub Undo()
        ' The pulled data becomes DocumentData, and its elements are set up again before anything
        ' reads them.
        DocumentData = UndoRedo.UndoPull()
        SetupAfterClone(DocumentData.Sections)
        ' The grid is loaded for the active element, or else for the active section. With no
        ' active section, the grid is left as it was.
        Dim mySection As Section = AcquireActiveDataSection()
        If mySection IsNot Nothing Then
            Dim myElement As Element = mySection.AcquireActiveDataElement()
            If myElement IsNot Nothing Then
                'Load Property Grid
                LoadElementPropertyGrid(myElement)
            Else
                'Load Property Grid
                LoadElementPropertyGrid(mySection)
            End If
        End If
        ' The document is rebuilt from the restored data after the grid has been loaded; the rebuilt
        ' exercises are numbered and laid out again, and the restored state is no new change.
        BlockUndoAdd = True
        RefreshAllElementsAndBuild()
        BlockUndoAdd = False
    End Sub

    Public Sub Redo()
        ' Mirrors Undo but takes the state from RedoPull.
        DocumentData = UndoRedo.RedoPull()
        SetupAfterClone(DocumentData.Sections)
        Dim mySection As Section = AcquireActiveDataSection()
        If mySection IsNot Nothing Then
            Dim myElement As Element = mySection.AcquireActiveDataElement()
            If myElement IsNot Nothing Then
                'Load Property Grid
                LoadElementPropertyGrid(myElement)
            Else
                'Load Property Grid
                LoadElementPropertyGrid(mySection)
            End If
        End If
        ' As in Undo, undo recording is blocked while the restored document is rebuilt.
        BlockUndoAdd = True
        RefreshAllElementsAndBuild()
        BlockUndoAdd = False
    End Sub

    ''' <summary>
    ''' A cloned exercise holds its own copy of its value set while its set saves its own: the
    ''' elements of cloned sections rebuild their exercises from what they save, as after opening.
    ''' </summary>
    Private Sub SetupAfterClone(ByVal clonedSections As IEnumerable)
        ' Each item of the untyped sequence is cast to Section, so an item of another type throws
        ' InvalidCastException. Elements are set up with the current inside width of the page.
        For Each section As Section In clonedSections
            For Each element As Element In section.DataElements
                element.SetupAfterOpen(DocumentPages.PageInsideWidth)
            Next
        Next
    End Sub

#End Region


End Class
