Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio6.EventArguments

''' <summary>
''' Print dialog of a document: printer, page range, odd or even pages, copies of the document and
''' of its answer key, collation, and whether every copy gets new exercises. PrepareDialog must be
''' called before ShowDialog; MyPrinterSettings holds the choices after OK.
''' </summary>
Public Class FormPrintDialog

#Region "Properties"
    ''' <summary>Raised when another printer is chosen, with that printer's settings.</summary>
    Public Event OnPrinterChanged As EventHandler(Of PrinterChangeEventArgs)

    Public Property MyPrinterSettings As PrinterSettings

    ''' <summary>Entries of ComboBoxItemCollating and ComboBoxItemPages; callers compare SelectedItem with them.</summary>
    Public ReadOnly ComboItemCollated As String = "Collated"
    Public ReadOnly ComboItemUncollated As String = "Uncollated"
    Public ReadOnly ComboItemAllPages As String = "All pages in range"
    Public ReadOnly ComboItemOddPages As String = "Odd pages"
    Public ReadOnly ComboItemEvenPages As String = "Even pages"

    Public ReadOnly Property DocumentCopies As Integer
        Get
            Return CInt(NumericUpDownDocumentCopies.Value)
        End Get
    End Property

    Public ReadOnly Property AnswerKeyCopies As Integer
        Get
            Return CInt(NumericUpDownAnswerKeyCopies.Value)
        End Get
    End Property
#End Region

    Private m_blockEvents As Boolean

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
        ComboBoxItemCollating.Items.AddRange(New Object() {ComboItemCollated, ComboItemUncollated})
        ComboBoxItemPages.Items.AddRange(New Object() {ComboItemAllPages, ComboItemOddPages, ComboItemEvenPages})
    End Sub

    ''' <summary>Fills the dialog from the document's print settings; pageCount bounds the page range.</summary>
    Public Sub PrepareDialog(ByVal document As PrintDocument, ByVal pageCount As Integer)
        If document Is Nothing Then Throw New ArgumentNullException("document")
        m_blockEvents = True
        MyPrinterSettings = document.PrinterSettings
        ComboBoxPrinter.Items.Clear()
        For Each printerName As String In PrinterSettings.InstalledPrinters
            ComboBoxPrinter.Items.Add(printerName)
        Next
        ComboBoxPrinter.SelectedItem = MyPrinterSettings.PrinterName
        Dim lastPage As Integer = Math.Max(pageCount, 1)
        NumericUpDownFromPage.Minimum = 1
        NumericUpDownFromPage.Maximum = lastPage
        NumericUpDownToPage.Minimum = 1
        NumericUpDownToPage.Maximum = lastPage
        NumericUpDownFromPage.Value = 1
        NumericUpDownToPage.Value = lastPage
        ComboBoxItemPages.SelectedItem = ComboItemAllPages
        ComboBoxItemCollating.SelectedItem = If(MyPrinterSettings.Collate, ComboItemCollated, ComboItemUncollated)
        m_blockEvents = False
    End Sub

    Private Sub ComboBoxPrinter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxPrinter.SelectedIndexChanged
        If m_blockEvents OrElse ComboBoxPrinter.SelectedItem Is Nothing Then Return
        Dim settings As New PrinterSettings
        settings.PrinterName = CStr(ComboBoxPrinter.SelectedItem)
        MyPrinterSettings = settings
        RaiseEvent OnPrinterChanged(Me, New PrinterChangeEventArgs(settings))
    End Sub

    ''' <summary>
    ''' Stores the page range. Odd or even pages are printed every second page from FromPage, so
    ''' FromPage is moved onto the first odd or even page of the range.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim fromPage As Integer = CInt(NumericUpDownFromPage.Value)
        Dim toPage As Integer = Math.Max(fromPage, CInt(NumericUpDownToPage.Value))
        If ComboBoxItemPages.SelectedItem Is ComboItemOddPages AndAlso fromPage Mod 2 = 0 Then fromPage += 1
        If ComboBoxItemPages.SelectedItem Is ComboItemEvenPages AndAlso fromPage Mod 2 = 1 Then fromPage += 1
        If fromPage > toPage Then
            Utilities.ShowInfoMessage("The page range holds no page of the chosen kind.")
            Return
        End If
        MyPrinterSettings.PrintRange = PrintRange.SomePages
        MyPrinterSettings.FromPage = fromPage
        MyPrinterSettings.ToPage = toPage
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
