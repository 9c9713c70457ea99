' Hosts a document view control that pairs a paged document display with a docked options bar
' holding an element property grid. The constructor and Load handler pull fonts, zoom, bar width
' and the save-options flag from the workspace's application settings, and the resize and checkbox
' handlers write changes back. Navigation buttons and the go-to box all end in DrawPage followed
' by UpdateNavigationState, which keeps the position label and button states in step with
' CurrentPageIndex. Section and element options are saved to and loaded from per-name XML files in
' the application data folder, under an Options root whose name and namespace must match on both
' sides.
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.DocData
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Property grid for the selected section or element; FormSetup places it in its panel and
    ''' AddHandlers routes its events to this control.
    ''' </summary>
    Public WithEvents ElementPropertyGrid As New MyPropertyGridCollection
    Public WithEvents MyPrintDocument As New PrintDocument

    ''' <summary>
    ''' Stays True until UDocument_Load finishes, so Bar1_Resize ignores the resizes that happen
    ''' while the control is built and docked.
    ''' </summary>
    Private m_isLoading As Boolean = True
    Private m_scrollPosition As New Point

    Private _fileName As String = "My File Name"
    Private _filePath As String = "My File Path"
    Private _documentData As DocData.DocumentData = New DocData.DocumentData()
    Private _documentPages As DocumentPages = New DocumentPages()
    Private _documentDisplay As DocumentDisplay = New DocumentDisplay()
    ''' <summary>
    ''' Default zoom only; the constructor replaces it with the zoom stored in the application
    ''' settings.
    ''' </summary>
    Private _zoom As Integer = 70
    Private _boundsWidth As Integer = 850
    Private _boundsHeight As Integer = 1100
    Private _undoRedo As UndoRedo = New UndoRedo()

#Region " Properties "

    Public Property ID() As Long
        Get
            Return _id
        End Get
        Set(ByVal value As Long)
            _id = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    Public Property OpeningSavedDocument() As Boolean
        Get
            Return _openingSavedDocument
        End Get
        Set(ByVal value As Boolean)
            _openingSavedDocument = value
        End Set
    End Property

    Public Property DocumentData() As DocData.DocumentData
        Get
            Return _documentData
        End Get
        Set(ByVal value As DocData.DocumentData)
            _documentData = value
        End Set
    End Property

    Public Property CurrentPageIndex() As Integer
        Get
            Return _currentPageIndex
        End Get
        Set(ByVal value As Integer)
            _currentPageIndex = value
        End Set
    End Property

    Public Property DocumentPages() As DocumentPages
        Get
            Return _documentPages
        End Get
        Set(ByVal value As DocumentPages)
            _documentPages = value
        End Set
    End Property

    Public Property DocumentDisplay() As DocumentDisplay
        Get
            Return _documentDisplay
        End Get
        Set(ByVal value As DocumentDisplay)
            _documentDisplay = value
        End Set
    End Property

    Public Property Zoom() As Integer
        Get
            Return _zoom
        End Get
        Set(ByVal value As Integer)
            _zoom = value
        End Set
    End Property

    Public Property BoundsWidth() As Integer
        Get
            Return _boundsWidth
        End Get
        Set(ByVal value As Integer)
            _boundsWidth = value
        End Set
    End Property

    Public Property BoundsHeight() As Integer
        Get
            Return _boundsHeight
        End Get
        Set(ByVal value As Integer)
            _boundsHeight = value
        End Set
    End Property

    Public Property UndoRedo() As UndoRedo
        Get
            Return _undoRedo
        End Get
        Set(ByVal value As UndoRedo)
            _undoRedo = value
        End Set
    End Property

    Public Property BlockUndoAdd() As Boolean
        Get
            Return _blockUndoAdd
        End Get
        Set(ByVal value As Boolean)
            _blockUndoAdd = value
        End Set
    End Property

    Friend Property DocumentIsChanged() As Boolean
        Get
            Return _documentIsChanged
        End Get
        Set(ByVal value As Boolean)
            _documentIsChanged = value
        End Set
    End Property

#End Region ' Properties

#Region " Constructor and Load "

    ''' <summary>
    ''' The designer controls must exist before the fonts and settings below are applied to them, so
    ''' InitializeComponent runs first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        ' Each control gets its own Font built from the system message box font's name, size and
        ' style, so every one follows the user's system font; the options bar alone is fixed at 14
        ' points.
        Me.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        SuperTooltip1.DefaultFont = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        BarOptions.Font = New Font(messageBoxFont.Name, 14.0F, messageBoxFont.Style)
        PanelDocumentViewDocumentBase.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        ItemPanelOptions.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)

        ' Restores the save-on-close choice and the zoom that CheckBoxItemSaveOptions_Click and
        ' other code store in the application settings.
        CheckBoxItemSaveOptions.Checked = My.Forms.FormWorkspace.AppSettings.SaveElementOptionsOnClose
        Zoom = My.Forms.FormWorkspace.AppSettings.DocumentZoom
    End Sub

    Private Sub UDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadDocking()
        UpdateThemeColors()
        ' Cleared only after LoadDocking has set the bar width, so the width just read from
        ' settings is not written back from an intermediate size.
        m_isLoading = False
    End Sub

    Public Sub FormSetup()
        ' The grid is parented to its panel before Setup runs on it.
        PanelExPropertyGrid.Controls.Add(ElementPropertyGrid)
        ElementPropertyGrid.Setup()
    End Sub

#End Region ' Constructor and Load

#Region " GoTo Toolbar Item Declarations "

    ''' <summary>
    ''' Routes the grid's refresh, page-change, exercise-set and edit events to this control's
    ''' handlers; each call attaches them again, so calling it twice makes every handler run twice.
    ''' </summary>
    Private Sub AddHandlers()
        Try
            'parsed Handlers
            AddHandler ElementPropertyGrid.OnDocumentRefresh, AddressOf OnDocumentRefresh
            AddHandler ElementPropertyGrid.OnChangePage, AddressOf OnChangePage
            AddHandler ElementPropertyGrid.OnExerciseSetGenerate, AddressOf OnExerciseSetGenerate
            AddHandler ElementPropertyGrid.OnExerciseSetUpdate, AddressOf OnExerciseSetUpdate
            AddHandler ElementPropertyGrid.OnExerciseSetUpdateSecondary, AddressOf OnExerciseSetUpdateSecondary
            AddHandler ElementPropertyGrid.OnEdit, AddressOf OnEdit
        Catch ex0 As AccessViolationException
        End Try
    End Sub

#End Region

#Region " Theme "

    Public Sub UpdateThemeColors()
        ' Ties the options bar caption color to the style manager's base color so it follows theme
        ' changes whenever this is called.
        BarOptions.CaptionForeColor = My.Forms.FormWorkspace.StyleManager1.MetroColorParameters.BaseColor
    End Sub

#End Region ' Theme

#Region " Navigation "

    Private Sub ButtonItemNavigateFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNavigateFirst.Click
        NavigateFirst()
    End Sub

    Private Sub ButtonItemNavigatePrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNavigatePrevious.Click
        NavigatePrevious()
    End Sub

    Private Sub ButtonItemNavigateNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNavigateNext.Click
        NavigateNext()
    End Sub

    Private Sub ButtonItemNavigateLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemNavigateLast.Click
        NavigateLast()
    End Sub

    Private Sub ButtonItemGoTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemGoTo.Click
        GoToValue()
    End Sub

    ''' <summary>
    ''' Only Enter triggers the jump, so typing digits does not move pages on every keystroke.
    ''' </summary>
    Private Sub TextBoxItemGoTo_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBoxItemGoTo.KeyUp
        If e.KeyCode = Keys.Enter Then
            GoToValue()
        End If
    End Sub

    Private Sub GoToValue()
        Dim pageNumber As Integer
        ' Text that is not an integer shows a message and leaves the page unchanged; zero or
        ' negative numbers parse and are clamped by GoToPage.
        If Integer.TryParse(TextBoxItemGoTo.Text, pageNumber) Then
            GoToPage(pageNumber)
        Else
            Utilities.ShowInfoMessage("Go to value must be an integer number greater than zero.")
        End If
    End Sub

    ''' <summary>
    ''' Turns a 1-based page number into a clamped 0-based index; with 5 pages, 0 gives index -1
    ''' raised to 0 and 7 gives index 6 lowered to 4.
    ''' </summary>
    Private Sub GoToPage(ByVal pageNumber As Integer)
        Dim pageIndex As Integer = pageNumber - 1
        If pageIndex < 0 Then pageIndex = 0
        If pageIndex > DocumentPages.Pages.Count - 1 Then pageIndex = DocumentPages.Pages.Count - 1
        NavigateToPage(pageIndex)
    End Sub

    ''' <summary>
    ''' Unlike the other navigation methods, redraws even when the index is unchanged.
    ''' </summary>
    Private Sub NavigateToPage(ByVal pageIndex As Integer)
        CurrentPageIndex = pageIndex
        DrawPage(CurrentPageIndex)
        UpdateNavigationState()
    End Sub

    ''' <summary>
    ''' Each Navigate method redraws only when the index actually changes, so clicking at the first
    ''' or last page does nothing.
    ''' </summary>
    Public Sub NavigateFirst()
        If CurrentPageIndex > 0 Then
            CurrentPageIndex = 0
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    Public Sub NavigatePrevious()
        If CurrentPageIndex > 0 Then
            CurrentPageIndex = CurrentPageIndex - 1
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    Public Sub NavigateNext()
        If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then
            CurrentPageIndex = CurrentPageIndex + 1
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    Public Sub NavigateLast()
        If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then
            CurrentPageIndex = DocumentPages.Pages.Count - 1
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    ''' <summary>
    ''' Builds the 1-based position label and enables only the buttons that can move; with 3 pages
    ''' at index 2 the label reads "3 of 3", First and Previous are enabled and Next and Last are
    ''' disabled.
    ''' </summary>
    Private Sub UpdateNavigationState()
        LabelItemNavigatePosition.Text = CStr(CurrentPageIndex + 1) & " of " & CStr(DocumentPages.Pages.Count)

        ' With zero or one page there is nowhere to go, so every navigation button is disabled.
        If DocumentPages.Pages.Count < 2 Then
            ButtonItemNavigateFirst.Enabled = False
            ButtonItemNavigatePrevious.Enabled = False
            ButtonItemNavigateNext.Enabled = False
            ButtonItemNavigateLast.Enabled = False
        Else
            ButtonItemNavigateFirst.Enabled = True
            ButtonItemNavigatePrevious.Enabled = True
            ButtonItemNavigateNext.Enabled = True
            ButtonItemNavigateLast.Enabled = True

            If CurrentPageIndex = 0 Then
                ButtonItemNavigateFirst.Enabled = False
                ButtonItemNavigatePrevious.Enabled = False
            End If

            If CurrentPageIndex = DocumentPages.Pages.Count - 1 Then
                ButtonItemNavigateNext.Enabled = False
                ButtonItemNavigateLast.Enabled = False
            End If
        End If

        ' Repaints the navigation panel so the new label and button states show at once.
        ItemPanelNavigation.Refresh()
    End Sub

#End Region ' Navigation

#Region " Docking "

    Public Sub LoadDocking()
        ' Restores the options bar width that Bar1_Resize saves to the settings.
        DockContainerItem1.Width = My.Forms.FormWorkspace.AppSettings.BarOptionsWidth
    End Sub

#End Region ' Docking

#Region " Bar1_MouseEnter,Leave,DoubleClick,Resize,GotFocus Events "

    Private Sub Bar1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarOptions.GotFocus
        ' Puts back the default cursor whenever the options bar takes focus or is clicked.
        Cursor.Current = Cursors.Default
    End Sub

#End Region ' Bar1_MouseEnter,Leave,DoubleClick,Resize,GotFocus Events

#Region " Bar1_MouseDown,UpDown Events "

    Private Sub Bar1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BarOptions.MouseDown
        Cursor.Current = Cursors.Default
    End Sub

#End Region ' #Region " Bar1_MouseDown,UpDown Events "

#Region " Bar1_Resize Event "

    Private Sub Bar1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarOptions.Resize
        ' Saves the docked width on every resize after loading, so the next control created opens
        ' at the same width.
        If Not m_isLoading Then
            My.Forms.FormWorkspace.AppSettings.BarOptionsWidth = DockContainerItem1.Width
        End If
    End Sub

#End Region ' #Region " Bar1_Resize Event "

#Region " Bar1_MouseClick,Enter,Leave,InVisibleChanged,Validated Events "

    Private Sub Bar1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BarOptions.MouseClick
        ' An auto-hidden bar slides closed after a click inside it.
        If BarOptions.AutoHide Then
            BarOptions.AutoHideVisible = False
        End If
    End Sub

#End Region ' #Region " Bar1_MouseClick,Enter,Leave,InVisibleChanged,Validated Events "

#Region " ButtonItem Events "

    Private Sub ButtonItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCollapseAll.Click
        ElementPropertyGrid.ExpandAllProperties(False)
    End Sub

    Private Sub ButtonItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemExpandAll.Click
        ElementPropertyGrid.ExpandAllProperties(True)
    End Sub

    Private Sub ButtonItemSaveOptions_Click(sender As Object, e As System.EventArgs) Handles ButtonItemSaveOptions.Click
        SaveItemOptions()
    End Sub

    Private Sub ButtonItemLoadOptions_Click(sender As Object, e As System.EventArgs) Handles ButtonItemLoadOptions.Click
        LoadItemOptions()
    End Sub

#End Region

#Region " CheckBoxItem Click Event "

    Private Sub CheckBoxItemSaveOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxItemSaveOptions.Click
        ' Stores the checkbox state at once; SaveAllItemOptions and LoadElementOptions read the
        ' checkbox itself, while the constructor reads this setting.
        My.Forms.FormWorkspace.AppSettings.SaveElementOptionsOnClose = CheckBoxItemSaveOptions.Checked
    End Sub

#End Region

#Region " Item Options "

    ''' <summary>
    ''' Saves options for every section and each of its elements, only when the save-on-close
    ''' checkbox is checked; files are keyed by element name, so same-named elements in different
    ''' sections share one file and the last one written wins.
    ''' </summary>
    Public Sub SaveAllItemOptions()
        If Not CheckBoxItemSaveOptions.Checked Then Exit Sub

        For Each s As Section In DocumentData.Sections
            SaveSectionOptions(s)

            For Each e As Element In s.DataElements
                SaveElementOptions(e)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Saves whatever is selected: a selected section writes its section file, and anything else
    ''' writes the active element of the active section.
    ''' </summary>
    Public Sub SaveItemOptions()
        If DocumentData.SelectedObject Is Nothing Then Exit Sub
        Dim activeSection = AcquireActiveDataSection()

        If DocumentData.SelectedObject.ObjectType = Enumerations.ObjectTypeEnumeration.Section Then
            SaveSectionOptions(activeSection)
        Else
            Dim activeElement = activeSection.AcquireActiveDataElement()
            SaveElementOptions(activeElement)
        End If
    End Sub

    ''' <summary>
    ''' Loads options for the selected section or element without saving first, then calls
    ''' GenerateSet whether or not a matching file was found.
    ''' </summary>
    Private Sub LoadItemOptions()
        If DocumentData.SelectedObject Is Nothing Then Exit Sub

        Dim activeSection = AcquireActiveDataSection()

        If DocumentData.SelectedObject.ObjectType = Enumerations.ObjectTypeEnumeration.Section Then
            LoadSectionOptions(activeSection, False)
        Else
            Dim activeElement = activeSection.AcquireActiveDataElement()
            LoadElementOptions(activeElement, False)
        End If

        GenerateSet()
    End Sub

    Friend Sub SaveSectionOptions(section As Section)
        ' File name is a backslash, the section type's name in lower case, then ".xml", so a type
        ' named ABC is stored as \abc.xml under the application data path.
        Dim r As String = "\" & section.SectionType.ToString.ToLower(Globalization.CultureInfo.CurrentCulture) & ".xml"

        Dim fs As FileStream = Nothing
        Try

            Try
                ' File.Create replaces any existing file; if it cannot be created the method
                ' returns without writing anything.
                fs = File.Create(FileUtilities.AcquireApplicationDataPath() & r)
            Catch ex1 As ArgumentNullException
                Exit Sub
            Catch ex2 As ArgumentException
                Exit Sub
            Catch ex3 As UnauthorizedAccessException
                Exit Sub
            Catch ex4 As NotSupportedException
                Exit Sub
            Catch ex5 As IO.DirectoryNotFoundException
                Exit Sub
            Catch ex6 As IO.PathTooLongException
                Exit Sub
            Catch ex7 As FileNotFoundException
                Exit Sub
            Catch ex8 As IOException
                Exit Sub
            End Try

            ' Written as UTF-16 with four-space indentation; LoadElementOptions reads these files
            ' back through XmlDocument.
            Dim sw As New Xml.XmlTextWriter(fs, Encoding.Unicode)
            sw.Formatting = Xml.Formatting.Indented
            sw.Indentation = 4
            sw.WriteStartDocument()

            'write comments
            sw.WriteComment(My.Resources.TextCompanyWebsite)
            sw.WriteComment(My.Resources.TextCompanyEmail)
            sw.WriteComment(My.Resources.MessageXMLWarning)

            'write element data
            sw.WriteStartElement("Options", "http://www.zallalor.com")

            section.WriteOptions(sw)

            sw.WriteEndElement()

            ' WriteEndDocument closes any elements still open, and Flush pushes the writer's
            ' buffered text into the stream before the Finally block disposes it.
            sw.WriteEndDocument()
            sw.Flush()

        Finally
            If fs IsNot Nothing Then fs.Dispose()
        End Try
    End Sub

    Friend Sub SaveElementOptions(element As Element)
        ' Same naming as sections, but keyed by the element's name in lower case.
        Dim r As String = "\" & element.ElementName.ToLower(Globalization.CultureInfo.CurrentCulture) & ".xml"

        Dim fs As FileStream = Nothing
        Try

            Try
                fs = File.Create(FileUtilities.AcquireApplicationDataPath() & r)
            Catch ex1 As ArgumentNullException
                Exit Sub
            Catch ex2 As ArgumentException
                Exit Sub
            Catch ex3 As UnauthorizedAccessException
                Exit Sub
            Catch ex4 As NotSupportedException
                Exit Sub
            Catch ex5 As IO.DirectoryNotFoundException
                Exit Sub
            Catch ex6 As IO.PathTooLongException
                Exit Sub
            Catch ex7 As FileNotFoundException
                Exit Sub
            Catch ex8 As IOException
                Exit Sub
            End Try

            Dim sw As New Xml.XmlTextWriter(fs, Encoding.Unicode)
            sw.Formatting = Xml.Formatting.Indented
            sw.Indentation = 4
            sw.WriteStartDocument()

            'write comments
            sw.WriteComment(My.Resources.TextCompanyWebsite)
            sw.WriteComment(My.Resources.TextCompanyEmail)
            sw.WriteComment(My.Resources.MessageXMLWarning)
            ' Adds the element name as a comment ahead of the options data.
            sw.WriteComment(element.ElementName)

            'write element data
            sw.WriteStartElement("Options", "http://www.zallalor.com")

            element.WriteOptions(sw)

            sw.WriteEndElement()

            sw.WriteEndDocument()
            sw.Flush()

        Finally
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the file is missing, cannot be opened or is not well-formed XML, and True
    ''' once it has been parsed, even if it holds no Options node.
    ''' </summary>
    Private Function LoadElementOptions(newElement As Element, saveBeforeLoad As Boolean) As Boolean
        ' Before loading a different element, the current selection's options are saved, but only
        ' when both this flag and the save checkbox are set.
        If saveBeforeLoad Then
            If CheckBoxItemSaveOptions.Checked Then
                SaveItemOptions()
            End If
        End If

        Dim strFilePath As String = String.Empty
        Dim fs As FileStream
        Dim doc As New Xml.XmlDocument
        ' With no resolver, loading ignores external DTDs and entities referenced by the file.
        doc.XmlResolver = Nothing
        Dim nav As Xml.XPath.XPathNavigator
        Dim nodes As Xml.XPath.XPathNodeIterator
        Dim r As String = "\" & newElement.ElementName.ToLower(Globalization.CultureInfo.CurrentCulture) & ".xml"
        strFilePath = FileUtilities.AcquireApplicationDataPath & r

        If Not File.Exists(strFilePath) Then
            Return False
        End If

        Try
            ' Opened read-only with FileShare.None, so nothing else can open the file while it is
            ' being read.
            fs = File.Open(strFilePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex1 As ArgumentNullException
            Return False
        Catch ex2 As ArgumentOutOfRangeException
            Return False
        Catch ex3 As ArgumentException
            Return False
        Catch ex4 As UnauthorizedAccessException
            Return False
        Catch ex5 As NotSupportedException
            Return False
        Catch ex6 As IO.DirectoryNotFoundException
            Return False
        Catch ex7 As IO.PathTooLongException
            Return False
        Catch ex8 As FileNotFoundException
            Return False
        Catch ex9 As IOException
            Return False
        End Try

        Try
            doc.Load(fs)
        Catch ex10 As Xml.XmlException
            ' The stream is closed before returning because no other path closes it once parsing
            ' fails.
            fs.Close()
            Return False
        End Try

        Dim key As String = String.Empty

        nav = doc.CreateNavigator()

        ' The True argument lets the search match the starting node too; MoveNext places the
        ' iterator on the first Options node before ReadOptions gets it.
        nodes = nav.SelectDescendants("Options", "http://www.zallalor.com", True)
        nodes.MoveNext()
        ' A file with no Options node in that namespace is left unread and the element keeps its
        ' current options.
        If nodes.Count > 0 Then
            newElement.ReadOptions(nodes)
        End If

        ' The stream is closed here on the success path.
        fs.Close()

        Return True
    End Function

#End Region 'ItemOptions

End Class
