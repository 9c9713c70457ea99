Imports System.Drawing.Printing
Imports System.IO
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' The main window. My.Application makes its default instance the main form, and the other files
''' reach it as FormWorkspace or My.Forms.FormWorkspace. It holds one UDocumentView per open
''' document in TabControlDocuments, the ribbon menus and quick-access buttons that run the jobs of
''' the active view, the activity list and the zoom slider.
''' </summary>
Public Class FormWorkspace

#Region " Fields "
    Private Shared _appSettings As MyApplicationSettings
    Private _blockSaveAppSettings As Boolean
    Private ReadOnly _setReferences As New SetReferences
    Private _currentPrinterSettings As New PrinterSettings
    Private Shared ReadOnly _myRandom As New Random
    Private _clipboardItem As DocObject
    Private _ctrlIsDown As Boolean
    Private _zoomIsOn As Boolean
    Private _metroColors As MetroColorTable

    Private m_splash As FormSplash
    Private m_documentCount As Integer
    ' Blocks the zoom handler until the settings it writes to exist (the designer sets the slider).
    Private m_blockZoom As Boolean = True
#End Region

#Region " Properties "

    ''' <summary>
    ''' The user's settings, read from appsettings.xml in the application data folder when the
    ''' window is created and written back when it closes. Shared, because the settings' own
    ''' numbering takes its defaults from here while the window is still being built.
    ''' </summary>
    Public Shared Property AppSettings() As MyApplicationSettings
        Get
            Return _appSettings
        End Get
        Set(ByVal value As MyApplicationSettings)
            _appSettings = value
        End Set
    End Property

    ''' <summary>When True, the settings are not written on close (after a reset in Options).</summary>
    Public Property BlockSaveAppSettings() As Boolean
        Get
            Return _blockSaveAppSettings
        End Get
        Set(ByVal value As Boolean)
            _blockSaveAppSettings = value
        End Set
    End Property

    ''' <summary>The activity list read from SetReferences.xml beside the program.</summary>
    Public ReadOnly Property SetReferences() As SetReferences
        Get
            Return _setReferences
        End Get
    End Property

    ''' <summary>The printer settings shared by all documents; each view prints with a clone.</summary>
    Public Property CurrentPrinterSettings() As PrinterSettings
        Get
            Return _currentPrinterSettings
        End Get
        Set(ByVal value As PrinterSettings)
            _currentPrinterSettings = value
        End Set
    End Property

    ''' <summary>One random generator for the whole program, seeded from the clock.</summary>
    Public Shared ReadOnly Property MyRandom() As Random
        Get
            Return _myRandom
        End Get
    End Property

    ''' <summary>The section or element last cut or copied, pasted by the views.</summary>
    Public Property ClipboardItem() As DocObject
        Get
            Return _clipboardItem
        End Get
        Set(ByVal value As DocObject)
            _clipboardItem = value
        End Set
    End Property

    ''' <summary>True while the Ctrl key is held down; the views zoom on Ctrl + mouse wheel.</summary>
    Public Property CtrlIsDown() As Boolean
        Get
            Return _ctrlIsDown
        End Get
        Set(ByVal value As Boolean)
            _ctrlIsDown = value
        End Set
    End Property

    ''' <summary>
    ''' Set by a view when a wheel zoom turns its scrolling off; scrolling comes back when Ctrl is
    ''' released.
    ''' </summary>
    Public Property ZoomIsOn() As Boolean
        Get
            Return _zoomIsOn
        End Get
        Set(ByVal value As Boolean)
            _zoomIsOn = value
        End Set
    End Property

    ''' <summary>The help file, relative to Application.StartupPath.</summary>
    Public ReadOnly Property HelpFile() As String
        Get
            Return "\MathResourceStudio6.chm"
        End Get
    End Property

    ''' <summary>The colors of the window's theme, used by dialogs for their backgrounds.</summary>
    Public ReadOnly Property MetroColors() As MetroColorTable
        Get
            Return _metroColors
        End Get
    End Property

    ''' <summary>The theme colors of StyleManager1 as the dialogs read them.</summary>
    Public Class MetroColorTable
        Private ReadOnly _styleManager As StyleManager

        Public Sub New(ByVal styleManager As StyleManager)
            _styleManager = styleManager
        End Sub

        ''' <summary>The base (caption) and canvas (background) colors.</summary>
        Public ReadOnly Property MetroPartColors() As StyleColors
            Get
                Return _styleManager.MetroColorParameters
            End Get
        End Property

        ''' <summary>A lighter shade of the canvas color.</summary>
        Public ReadOnly Property CanvasColorShadeLighter() As Color
            Get
                Return ControlPaint.Light(MetroPartColors.CanvasColor)
            End Get
        End Property
    End Class

#End Region

#Region " Constructor, Load, Shown and Closing "

    Public Sub New()
        ' The splash stays up until the window is shown.
        m_splash = New FormSplash
        m_splash.Show()
        Application.DoEvents()

        InitializeComponent()
        _metroColors = New MetroColorTable(StyleManager1)
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(messageBoxFont.Name, 9.0F, messageBoxFont.Style)

        ' Defaults first; the file, when there is one, overwrites them. The settings' numbering is
        ' made once AppSettings is set, since it takes its defaults from there.
        AppSettings = New MyApplicationSettings
        AppSettings.Numbering = New NumberingProperties
        AppSettings.ReadProperties()
        RichTextUtilities.RichTextBoxSetup()
        With AppSettings.MyLocationSize.AppWindowLocationSize
            StartPosition = FormStartPosition.Manual
            Bounds = New Rectangle(.Left, .Top, .Width, .Height)
            If .WindowState = FormWindowState.Maximized Then WindowState = FormWindowState.Maximized
        End With

        ApplyTheme()

        _setReferences.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SetReferences.xml"))
        LoadActivityList()
        LoadDesignGallery()
        FillRecentDocuments()
        SetSaveReminderInterval(AppSettings.BackupInterval)
        m_blockZoom = False
        SliderItemZoom.Value = Math.Max(SliderItemZoom.Minimum, Math.Min(SliderItemZoom.Maximum, AppSettings.DocumentZoom))
    End Sub

    ''' <summary>
    ''' The views read this form's settings when they are created, so the first document is made
    ''' here and not in the constructor.
    ''' </summary>
    Private Sub FormWorkspace_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        NewDocument()
    End Sub

    ''' <summary>
    ''' Closes the splash, then opens (and for "/p" prints) the file named on the command line.
    ''' </summary>
    Private Sub FormWorkspace_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        If m_splash IsNot Nothing Then
            m_splash.Close()
            m_splash = Nothing
        End If

        If MyGlobalVariables.OpenWithFilePathAndPrint <> String.Empty Then
            If File.Exists(MyGlobalVariables.OpenWithFilePathAndPrint) Then
                OpenDocument(MyGlobalVariables.OpenWithFilePathAndPrint)
                PrintQuickDocument()
            End If
        ElseIf MyGlobalVariables.OpenWithFilePath <> String.Empty Then
            If File.Exists(MyGlobalVariables.OpenWithFilePath) Then OpenDocument(MyGlobalVariables.OpenWithFilePath)
        End If
    End Sub

    ''' <summary>
    ''' Each document may cancel the close (unsaved changes); otherwise its item options are saved
    ''' and the settings are written, with the window's place and size.
    ''' </summary>
    Private Sub FormWorkspace_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        For Each view As UDocumentView In DocumentViews()
            If view.IsOkToClose() = DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        Next
        For Each view As UDocumentView In DocumentViews()
            view.Close()
        Next
        With AppSettings.MyLocationSize.AppWindowLocationSize
            .WindowState = WindowState
            If WindowState = FormWindowState.Normal Then
                .Left = Left : .Top = Top : .Width = Width : .Height = Height
            End If
        End With
        If Not BlockSaveAppSettings Then AppSettings.WriteProperties()
    End Sub

#End Region

#Region " Documents "

    ''' <summary>Gets the view of the selected tab, or Nothing when no document is open.</summary>
    Private Function ActiveView() As UDocumentView
        If TabControlDocuments.SelectedTab Is Nothing Then Return Nothing
        Return ViewOfTab(TabControlDocuments.SelectedTab)
    End Function

    Private Shared Function ViewOfTab(ByVal tab As BaseItem) As UDocumentView
        Return CType(CType(tab, SuperTabItem).AttachedControl.Controls(0), UDocumentView)
    End Function

    Private Function DocumentViews() As List(Of UDocumentView)
        Dim views As New List(Of UDocumentView)
        For Each tab As BaseItem In TabControlDocuments.Tabs
            views.Add(ViewOfTab(tab))
        Next
        Return views
    End Function

    Private Sub SelectTab(ByVal tab As SuperTabItem)
        TabControlDocuments.SelectedIndex = TabControlDocuments.TabPages.IndexOf(CType(tab.AttachedControl, TabPage))
    End Sub

    ''' <summary>Adds a tab holding a new document view and selects it.</summary>
    Private Function AddDocumentTab(ByVal tabText As String) As UDocumentView
        Dim view As New UDocumentView With {.Dock = DockStyle.Fill}
        Dim panel As New SuperTabControlPanel With {.Dock = DockStyle.Fill}
        Dim tab As New SuperTabItem With {.Text = tabText, .AttachedControl = panel}
        panel.Controls.Add(view)
        TabControlDocuments.Tabs.Add(tab)
        TabControlDocuments.TabPages.Add(panel)
        SelectTab(tab)
        view.FormSetup()
        Return view
    End Function

    Private Sub RemoveDocumentTab(ByVal tab As SuperTabItem)
        Dim view As UDocumentView = ViewOfTab(tab)
        TabControlDocuments.Tabs.Remove(tab)
        TabControlDocuments.TabPages.Remove(CType(tab.AttachedControl, TabPage))
        view.Dispose()
        UpdateAllButtons()
    End Sub

    Public Sub NewDocument()
        m_documentCount += 1
        Dim view As UDocumentView = AddDocumentTab("Document" & m_documentCount)
        view.FileName = "Document" & m_documentCount
        view.SetupNewDocument()
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' Opens a template in a new tab as a new document, named like New names one; it has no file
    ''' path, so Save asks for a name and the template stays as it was.
    ''' </summary>
    Public Sub NewDocumentFromTemplate(ByVal filePath As String)
        m_documentCount += 1
        Dim view As UDocumentView = AddDocumentTab("Document" & m_documentCount)
        view.FileName = "Document" & m_documentCount
        ReadIntoNewTab(view, filePath, True)
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' Reads a file into the view of the tab just added and sets it up as an opened document; a
    ''' file that cannot be read takes its tab away again.
    ''' </summary>
    Private Function ReadIntoNewTab(ByVal view As UDocumentView, ByVal filePath As String, ByVal isTemplate As Boolean) As Boolean
        Dim newTab As SuperTabItem = TabControlDocuments.SelectedTab
        If Not view.Open(filePath, isTemplate) Then
            RemoveDocumentTab(newTab)
            Return False
        End If
        view.OpeningSavedDocument = True
        view.SetupAfterOpenFromFile()
        view.OpeningSavedDocument = False
        Return True
    End Function

    ''' <summary>
    ''' Opens a document in a new tab. A document that is already open is only selected.
    ''' </summary>
    Public Sub OpenDocument(ByVal filePath As String)
        For Each tab As SuperTabItem In TabControlDocuments.Tabs
            If ViewOfTab(tab).FilePath = filePath Then
                SelectTab(tab)
                Exit Sub
            End If
        Next

        Cursor = Cursors.WaitCursor
        Try
            Dim view As UDocumentView = AddDocumentTab(FileUtilities.GetFileNameFromPath(filePath))
            Dim newTab As SuperTabItem = TabControlDocuments.SelectedTab
            view.FilePath = filePath
            view.FileName = FileUtilities.GetFileNameFromPath(filePath)
            If ReadIntoNewTab(view, filePath, False) Then
                newTab.Tooltip = filePath
                RecentDocumentUtilities.AddToRecentDocuments(filePath)
            End If
        Finally
            Cursor = Cursors.Default
        End Try
        UpdateAllButtons()
    End Sub

    ''' <summary>Asks to save unsaved changes, then closes the active document.</summary>
    Public Sub CloseActiveDocument()
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        If view.IsOkToClose() = DialogResult.Cancel Then Exit Sub
        view.Close()
        RemoveDocumentTab(TabControlDocuments.SelectedTab)
    End Sub

    ''' <summary>Whether a document with this path is open in a tab.</summary>
    Public Function IsOpen(ByVal filePath As String) As Boolean
        For Each view As UDocumentView In DocumentViews()
            If view.FilePath = filePath Then Return True
        Next
        Return False
    End Function

    ''' <summary>Prints the active document with the current printer, without the dialog.</summary>
    Public Sub PrintQuickDocument()
        Dim view As UDocumentView = ActiveView()
        If view IsNot Nothing Then view.QuickPrint()
    End Sub

    Public Sub RefreshDocumentPropertyGrid()
        Dim view As UDocumentView = ActiveView()
        If view IsNot Nothing Then view.RefreshPropertyGrid()
    End Sub

    Private Sub TabControlDocuments_SelectedTabChanged(sender As Object, e As System.EventArgs) Handles TabControlDocuments.SelectedIndexChanged
        Dim view As UDocumentView = ActiveView()
        If view IsNot Nothing Then
            m_blockZoom = True
            SliderItemZoom.Value = Math.Max(SliderItemZoom.Minimum, Math.Min(SliderItemZoom.Maximum, view.Zoom))
            m_blockZoom = False
        End If
        UpdateAllButtons()
    End Sub

#End Region

#Region " Activity list and design gallery "

    ''' <summary>
    ''' Each activity of the list whose class is in this program goes into the Activities menu and,
    ''' under its category's folder, into the activity list beside the documents. The folders open as
    ''' they were left (AppSettings.ActivityFolders).
    ''' </summary>
    Private Sub LoadActivityList()
        TreeViewActivities.Width = AppSettings.BarItemsWidth
        For Each setRef As SetReference In SetReferences.Items
            If GetType(FormWorkspace).Assembly.GetType("ZallaLor.MathResourceStudio6." & setRef.ClassName) IsNot Nothing Then
                Dim item As New ToolStripMenuItem(setRef.ListName) With {.Tag = setRef}
                AddHandler item.Click, AddressOf ActivityItem_Click
                MenuItemActivities.DropDownItems.Add(item)

                ' An activity with no category stands outside the folders.
                Dim nodes As TreeNodeCollection = TreeViewActivities.Nodes
                If setRef.Category <> String.Empty Then
                    If nodes(setRef.Category) Is Nothing Then
                        ' "RatioPercent" is shown as "Ratio Percent".
                        nodes.Add(setRef.Category, System.Text.RegularExpressions.Regex.Replace(setRef.Category, "(?<=[a-z])(?=[A-Z])", " "))
                    End If
                    nodes = nodes(setRef.Category).Nodes
                End If
                nodes.Add(New TreeNode(setRef.ListName) With {.Tag = setRef})
            End If
        Next
        For Each folder As TreeNode In TreeViewActivities.Nodes
            If folder.Tag Is Nothing AndAlso CBool(CallByName(AppSettings.ActivityFolders, folder.Name, CallType.Get)) Then folder.Expand()
        Next
    End Sub

    Private Sub TreeViewActivities_AfterExpandCollapse(sender As Object, e As TreeViewEventArgs) Handles TreeViewActivities.AfterExpand, TreeViewActivities.AfterCollapse
        CallByName(AppSettings.ActivityFolders, e.Node.Name, CallType.Let, e.Node.IsExpanded)
    End Sub

    Private Sub TreeViewActivities_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewActivities.NodeMouseDoubleClick
        If e.Node.Tag IsNot Nothing Then AddActivity(CType(e.Node.Tag, SetReference))
    End Sub

    Private Sub TreeViewActivities_KeyDown(sender As Object, e As KeyEventArgs) Handles TreeViewActivities.KeyDown
        If e.KeyCode = Keys.Enter AndAlso TreeViewActivities.SelectedNode IsNot Nothing AndAlso TreeViewActivities.SelectedNode.Tag IsNot Nothing Then
            AddActivity(CType(TreeViewActivities.SelectedNode.Tag, SetReference))
        End If
    End Sub

    Private Sub SplitterActivities_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitterActivities.SplitterMoved
        AppSettings.BarItemsWidth = TreeViewActivities.Width
    End Sub

    Private Sub ActivityItem_Click(sender As Object, e As System.EventArgs)
        AddActivity(CType(CType(sender, ToolStripMenuItem).Tag, SetReference))
    End Sub

    ''' <summary>Adds the activity to the active document; the notice says it will print obscured.</summary>
    Private Sub AddActivity(ByVal setRef As SetReference)
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Cursor = Cursors.WaitCursor
        Try
            view.AddExerciseSetElement(setRef.ListName, False, GetElementIsActive(setRef))
        Finally
            Cursor = Cursors.Default
        End Try
        UpdateAllButtons()
    End Sub

    ''' <summary>
    ''' Whether an activity is active in the licensed edition. The edition comes from the licence,
    ''' and none is held, so no activity is active: each shows on screen and prints obscured.
    ''' </summary>
    Public Function GetElementIsActive(ByVal setRef As SetReference) As Boolean
        Return False
    End Function

    ''' <summary>Whether the activity with this class name is active; see GetElementIsActive.</summary>
    Public Function GetSetReferenceIsActive(ByVal className As String) As Boolean
        For Each setRef As SetReference In SetReferences.Items
            If setRef.ClassName = className Then Return GetElementIsActive(setRef)
        Next
        Return False
    End Function

    ''' <summary>
    ''' The design elements, named as UDocumentView.AddDesignElement takes them, ahead of the
    ''' picture and design group commands.
    ''' </summary>
    Private Sub LoadDesignGallery()
        Dim position As Integer = 0
        For Each listName As String In New String() {"Horizontal Line", "Text Block", "Title", "Vertical Space", "Epigraph", "Title Group", "Number Line", "Fraction Line"}
            Dim item As New ToolStripMenuItem(listName)
            AddHandler item.Click, AddressOf DesignItem_Click
            ContextMenuStripDesignGallery.Items.Insert(position, item)
            position += 1
        Next
    End Sub

    ''' <summary>The gallery drops down under its button; Expanded is True while it is open.</summary>
    Private Sub ButtonItemDesignGallery_Click(sender As Object, e As System.EventArgs) Handles ButtonItemDesignGallery.Click
        ButtonItemDesignGallery.Expanded = True
        ContextMenuStripDesignGallery.Show(ButtonItemDesignGallery.View, New Point(0, ButtonItemDesignGallery.View.Height))
    End Sub

    Private Sub ContextMenuStripDesignGallery_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles ContextMenuStripDesignGallery.Closed
        ButtonItemDesignGallery.Expanded = False
    End Sub

    Private Sub DesignItem_Click(sender As Object, e As System.EventArgs)
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        view.AddDesignElement(CType(sender, ToolStripMenuItem).Text)
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemInsertPicture_Click(sender As Object, e As System.EventArgs) Handles MenuItemInsertPicture.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Using dialog As New OpenFileDialog With {.Filter = "Pictures (*.png;*.jpg;*.jpeg;*.gif;*.bmp)|*.png;*.jpg;*.jpeg;*.gif;*.bmp", .InitialDirectory = FileUtilities.AcquireClipartFolder}
            If dialog.ShowDialog(Me) = DialogResult.OK Then view.AddPictureDesignElement(Image.FromFile(dialog.FileName))
        End Using
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemInsertDesignGroup_Click(sender As Object, e As System.EventArgs) Handles MenuItemInsertDesignGroup.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Using dialog As New OpenFileDialog With {.Filter = "Design Groups (*.dsg)|*.dsg", .InitialDirectory = FileUtilities.AcquireValriTecDocumentsFolder() & "\Design Objects"}
            If dialog.ShowDialog(Me) = DialogResult.OK Then view.LoadDesignGroup(dialog.FileName)
        End Using
        UpdateAllButtons()
    End Sub

#End Region

#Region " File commands "

    Private Sub MenuItemNew_Click(sender As Object, e As System.EventArgs) Handles MenuItemNew.Click
        NewDocument()
    End Sub

    Private Sub MenuItemNewFromTemplate_Click(sender As Object, e As System.EventArgs) Handles MenuItemNewFromTemplate.Click
        Using dialog As New OpenFileDialog With {.Filter = "Math Resource Templates (*.mrd)|*.mrd", .InitialDirectory = FileUtilities.AcquireTemplatesFolder}
            If dialog.ShowDialog(Me) = DialogResult.OK Then NewDocumentFromTemplate(dialog.FileName)
        End Using
    End Sub

    Private Sub MenuItemOpen_Click(sender As Object, e As System.EventArgs) Handles MenuItemOpen.Click
        Using dialog As New OpenFileDialog With {.Filter = "Math Resource Documents (*.mrd;*.ro6)|*.mrd;*.ro6|All files (*.*)|*.*", .InitialDirectory = FileUtilities.AcquireDocumentsDirectory}
            If dialog.ShowDialog(Me) = DialogResult.OK Then OpenDocument(dialog.FileName)
        End Using
    End Sub

    ''' <summary>The commands that the active document carries out by itself.</summary>
    Private Sub MenuItemViewCommand_Click(sender As Object, e As System.EventArgs) Handles MenuItemSave.Click, ButtonItemQatSave.Click, MenuItemSaveAs.Click, MenuItemSaveAsTemplate.Click, MenuItemPrint.Click, MenuItemPageSetup.Click, MenuItemMoveUp.Click, MenuItemMoveDown.Click, MenuItemSaveDesignGroup.Click, MenuItemNumbering.Click, MenuItemBackground.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Select Case True
            Case sender Is MenuItemSave OrElse sender Is ButtonItemQatSave : view.Save()
            Case sender Is MenuItemSaveAs : view.SaveAs()
            Case sender Is MenuItemSaveAsTemplate : view.SaveAsTemplate()
            Case sender Is MenuItemPrint : view.Print()
            Case sender Is MenuItemPageSetup : view.PageSetup()
            Case sender Is MenuItemMoveUp : view.MoveItemUp()
            Case sender Is MenuItemMoveDown : view.MoveItemDown()
            Case sender Is MenuItemSaveDesignGroup : view.SaveDesignGroup()
            Case sender Is MenuItemNumbering : view.EditNumbering()
            Case Else : view.EditBackground()
        End Select
    End Sub

    ''' <summary>The recent documents, newest first; files that are gone are dropped first.</summary>
    Private Sub MenuItemRecent_DropDownOpening(sender As Object, e As System.EventArgs) Handles MenuItemRecent.DropDownOpening
        FillRecentDocuments()
    End Sub

    Private Sub FillRecentDocuments()
        RecentDocumentUtilities.CheckRecentDocuments()
        MenuItemRecent.DropDownItems.Clear()
        For i As Integer = 0 To AppSettings.RecentDocuments.Count - 1
            Dim recent As RecentDocument = AppSettings.RecentDocuments(i)
            Dim item As New ToolStripMenuItem(recent.FileName) With {.Tag = recent.FilePath, .ToolTipText = recent.FileFolder}
            AddHandler item.Click, Sub(s, a) OpenDocument(CStr(CType(s, ToolStripMenuItem).Tag))
            MenuItemRecent.DropDownItems.Add(item)
        Next
        If MenuItemRecent.DropDownItems.Count = 0 Then MenuItemRecent.DropDownItems.Add(New ToolStripMenuItem("(none)") With {.Enabled = False})
    End Sub

    Private Sub MenuItemClose_Click(sender As Object, e As System.EventArgs) Handles MenuItemClose.Click
        CloseActiveDocument()
    End Sub

    Private Sub MenuItemQuickPrint_Click(sender As Object, e As System.EventArgs) Handles MenuItemQuickPrint.Click, ButtonItemQatQuickPrint.Click
        PrintQuickDocument()
    End Sub

    ''' <summary>Shows the pages as they print, through the view's print document.</summary>
    Private Sub MenuItemPrintPreview_Click(sender As Object, e As System.EventArgs) Handles MenuItemPrintPreview.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        view.PreparePrintPreview()
        Using preview As New PrintPreviewDialog With {.Document = view.MyPrintDocument, .Width = 900, .Height = 700}
            preview.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MenuItemExit_Click(sender As Object, e As System.EventArgs) Handles MenuItemExit.Click
        Close()
    End Sub

#End Region

#Region " Edit commands "

    Private Sub MenuItemUndo_Click(sender As Object, e As System.EventArgs) Handles MenuItemUndo.Click, ButtonItemQatUndo.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing OrElse view.UndoRedo.UndoStack.Count = 0 Then Exit Sub
        view.Undo()
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemRedo_Click(sender As Object, e As System.EventArgs) Handles MenuItemRedo.Click, ButtonItemQatRedo.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing OrElse view.UndoRedo.RedoStack.Count = 0 Then Exit Sub
        view.Redo()
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemCut_Click(sender As Object, e As System.EventArgs) Handles MenuItemCut.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing OrElse view.DocumentData.SelectedObject Is Nothing Then Exit Sub
        ClipboardItem = view.CutSelectedObject()
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemCopy_Click(sender As Object, e As System.EventArgs) Handles MenuItemCopy.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing OrElse view.DocumentData.SelectedObject Is Nothing Then Exit Sub
        ClipboardItem = view.CopyActiveObject()
        UpdateEditButtons()
        UpdateMoveButtons()
    End Sub

    Private Sub MenuItemPaste_Click(sender As Object, e As System.EventArgs) Handles MenuItemPaste.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        view.PasteObject(ClipboardItem, PastePositionEnumeration.PasteAfter)
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemDelete_Click(sender As Object, e As System.EventArgs) Handles MenuItemDelete.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        view.DeleteObject()
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemAddSection_Click(sender As Object, e As System.EventArgs) Handles MenuItemAddSectionOneColumn.Click, MenuItemAddSectionTwoColumn.Click, MenuItemAddSectionAutoColumn.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Select Case True
            Case sender Is MenuItemAddSectionOneColumn : view.AddSection(SectionTypeEnumeration.OneColumn)
            Case sender Is MenuItemAddSectionTwoColumn : view.AddSection(SectionTypeEnumeration.TwoColumn)
            Case Else : view.AddSection(SectionTypeEnumeration.AutoColumn)
        End Select
        UpdateAllButtons()
    End Sub

    Private Sub MenuItemGenerate_Click(sender As Object, e As System.EventArgs) Handles MenuItemGenerateSet.Click, MenuItemGenerateAll.Click, MenuItemShuffleSet.Click, MenuItemAnswerKey.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Select Case True
            Case sender Is MenuItemGenerateSet : view.GenerateSet()
            Case sender Is MenuItemGenerateAll : view.ContextMenuStripDisplay_ItemClicked(sender, New ToolStripItemClickedEventArgs(view.GenerateAllSetsToolStripMenuItem))
            Case sender Is MenuItemShuffleSet : view.ShuffleSet()
            Case Else : view.ShowKey()
        End Select
    End Sub

#End Region

#Region " Button states "

    Private Sub UpdateAllButtons()
        UpdateEditButtons()
        UpdateMoveButtons()
        UpdateQatUndoButtons()
    End Sub

    ''' <summary>Cut, Copy and Delete need a section; Paste needs something cut or copied.</summary>
    Public Sub UpdateEditButtons()
        Dim view As UDocumentView = ActiveView()
        Dim hasSections As Boolean = view IsNot Nothing AndAlso view.DocumentData.Sections.Count > 0
        MenuItemCut.Enabled = hasSections
        MenuItemCopy.Enabled = hasSections
        MenuItemDelete.Enabled = hasSections
        MenuItemPaste.Enabled = view IsNot Nothing AndAlso ClipboardItem IsNot Nothing
    End Sub

    ''' <summary>Move Up and Move Down follow the selected element's place in its section.</summary>
    Public Sub UpdateMoveButtons()
        Dim view As UDocumentView = ActiveView()
        MenuItemMoveUp.Enabled = False
        MenuItemMoveDown.Enabled = False
        If view Is Nothing OrElse view.DocumentData.SelectedObject Is Nothing Then Exit Sub
        If view.DocumentData.SelectedObject.ObjectType <> ObjectTypeEnumeration.Element Then Exit Sub
        Dim activeSection As Section = view.AcquireActiveDataSection()
        If activeSection Is Nothing Then Exit Sub
        MenuItemMoveUp.Enabled = activeSection.ActiveDataElementIndex > 0
        MenuItemMoveDown.Enabled = activeSection.ActiveDataElementIndex < activeSection.DataElements.Count - 1
    End Sub

    ''' <summary>
    ''' Every caller has just changed the active document, so it is marked changed; Undo and Redo
    ''' follow its undo and redo stacks.
    ''' </summary>
    Public Sub UpdateQatUndoButtons()
        Dim view As UDocumentView = ActiveView()
        If view IsNot Nothing AndAlso view.UndoRedo.UndoStack.Count > 0 Then view.DocumentIsChanged = True
        ButtonItemQatUndo.Enabled = view IsNot Nothing AndAlso view.UndoRedo.UndoStack.Count > 0
        ButtonItemQatRedo.Enabled = view IsNot Nothing AndAlso view.UndoRedo.RedoStack.Count > 0
        MenuItemUndo.Enabled = ButtonItemQatUndo.Enabled
        MenuItemRedo.Enabled = ButtonItemQatRedo.Enabled
        UpdateQatSaveButtons()
    End Sub

    ''' <summary>Save is enabled while the active document has unsaved changes.</summary>
    Public Sub UpdateQatSaveButtons()
        Dim view As UDocumentView = ActiveView()
        ButtonItemQatSave.Enabled = view IsNot Nothing AndAlso view.DocumentIsChanged
    End Sub

#End Region

#Region " Document commands "

    Private Sub MenuItemHeaderFooter_Click(sender As Object, e As System.EventArgs) Handles MenuItemHeader.Click, MenuItemFooter.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Using formHeaderFooter As New FormHeaderFooter
            If sender Is MenuItemHeader Then
                formHeaderFooter.LoadHeader(view.DocumentData.Properties.MyHeaderProperties, view.FilePath, view.FileName)
            Else
                formHeaderFooter.LoadFooter(view.DocumentData.Properties.MyFooterProperties, view.FilePath, view.FileName)
            End If
            If formHeaderFooter.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            If sender Is MenuItemHeader Then
                view.DocumentData.Properties.MyHeaderProperties = CType(formHeaderFooter.MyHeaderProperties.Clone, HeaderProperties)
            Else
                view.DocumentData.Properties.MyFooterProperties = CType(formHeaderFooter.MyFooterProperties.Clone, FooterProperties)
            End If
        End Using
        view.RefreshNoElementsAndBuild()
    End Sub

    ''' <summary>
    ''' The dialog shows the default font of each kind of text; on OK the fonts become the defaults
    ''' and each kind that was ticked is applied to every element of the active document.
    ''' </summary>
    Private Sub MenuItemGlobalFont_Click(sender As Object, e As System.EventArgs) Handles MenuItemGlobalFont.Click
        Dim kinds() As String = {"Exercises", "Instructions", "Numbering", "AnswerBanks", "Titles", "TextBlocks", "Epigraphs", "GridLabels", "NumberLineLabels", "TitleGroupFields", "TitleGroupTitle", "TitleGroupEpigraph", "TitleGroupInstructions"}
        ApplyGlobalChange(New FormGlobalFont, "Font", AppSettings.MyDocumentFonts, kinds, GetType(FontChangeEnumeration), "ApplyFontChange")
    End Sub

    ''' <summary>As Global Font, for the default colors.</summary>
    Private Sub MenuItemGlobalColor_Click(sender As Object, e As System.EventArgs) Handles MenuItemGlobalColor.Click
        Dim kinds() As String = {"Exercises", "Instructions", "Numbering", "AnswerBanks", "Titles", "TextBlocks", "Epigraphs", "GridLabels", "GridLines", "GraphLines", "NumberLines", "NumberLineLabels", "TitleGroupFields", "TitleGroupTitle", "TitleGroupEpigraph", "TitleGroupInstructions"}
        ApplyGlobalChange(New FormGlobalColor, "Color", AppSettings.MyDocumentColors, kinds, GetType(ColorChangeEnumeration), "ApplyColorChange")
    End Sub

    ''' <summary>
    ''' Runs FormGlobalFont or FormGlobalColor: the dialog's prefix & kind properties (FontTitles,
    ''' ApplyFontTitles...) are read from and written to the settings' properties of the same name,
    ''' and each applied kind goes to the elements through the change enumeration member of the
    ''' kind's name.
    ''' </summary>
    Private Sub ApplyGlobalChange(ByVal dialog As Form, ByVal prefix As String, ByVal defaults As Object, ByVal kinds() As String, ByVal changeEnumeration As Type, ByVal applyMethod As String)
        Dim view As UDocumentView = ActiveView()
        Using dialog
            For Each kind As String In kinds
                CallByName(dialog, prefix & kind, CallType.Let, CallByName(defaults, prefix & kind, CallType.Get))
            Next
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            For Each kind As String In kinds
                Dim value As Object = CallByName(dialog, prefix & kind, CallType.Get)
                CallByName(defaults, prefix & kind, CallType.Let, value)
                If view Is Nothing OrElse Not CBool(CallByName(dialog, "Apply" & prefix & kind, CallType.Get)) Then Continue For
                Dim change As Object = [Enum].Parse(changeEnumeration, kind)
                For Each dataSection As Section In view.DocumentData.Sections
                    For Each dataElement As Element In dataSection.DataElements
                        CallByName(dataElement, applyMethod, CallType.Method, change, value)
                    Next
                Next
            Next
        End Using
        If view IsNot Nothing Then
            view.RefreshAllElementsAndBuild()
            view.RefreshPropertyGrid()
        End If
    End Sub

    Private Sub MenuItemOptions_Click(sender As Object, e As System.EventArgs) Handles MenuItemOptions.Click
        Using formOptions As New FormOptions
            If formOptions.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        End Using
        ApplyTheme()
    End Sub

    ''' <summary>
    ''' Sets the theme chosen in Options (AppSettings.SelectedTheme, in the order of its list: White,
    ''' Light Gray, Dark Gray, Antique, Creamsicle, Provence, Olive, Mint, Rhubarb) as the canvas and
    ''' base colors that the views and dialogs read from StyleManager1.
    ''' </summary>
    Private Sub ApplyTheme()
        Dim canvasColors() As Color = {Color.White, Color.FromArgb(235, 235, 235), Color.FromArgb(160, 160, 160), Color.FloralWhite, Color.White,
                                       Color.FromArgb(240, 236, 246), Color.FromArgb(242, 240, 230), Color.White, Color.White}
        Dim baseColors() As Color = {Color.FromArgb(43, 87, 154), Color.FromArgb(43, 87, 154), Color.FromArgb(0, 0, 0), Color.FromArgb(106, 76, 61),
                                     Color.FromArgb(211, 115, 11), Color.FromArgb(86, 36, 128), Color.FromArgb(110, 99, 48), Color.FromArgb(25, 143, 125),
                                     Color.FromArgb(164, 55, 58)}
        Dim theme As Integer = If(AppSettings.SelectedTheme >= 0 AndAlso AppSettings.SelectedTheme < canvasColors.Length, AppSettings.SelectedTheme, 0)
        StyleManager1.MetroColorParameters.CanvasColor = canvasColors(theme)
        StyleManager1.MetroColorParameters.BaseColor = baseColors(theme)
        For Each view As UDocumentView In DocumentViews()
            view.UpdateThemeColors()
        Next
    End Sub

    Private Sub MenuItemAbout_Click(sender As Object, e As System.EventArgs) Handles MenuItemAbout.Click
        Using formAbout As New FormAbout
            formAbout.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region " Zoom and navigation "

    Private Sub SliderItemZoom_ValueChanged(sender As Object, e As System.EventArgs) Handles SliderItemZoom.ValueChanged
        LabelZoom.Text = SliderItemZoom.Value & "%"
        If m_blockZoom Then Exit Sub
        AppSettings.DocumentZoom = SliderItemZoom.Value
        Dim view As UDocumentView = ActiveView()
        If view IsNot Nothing Then view.ProcessDocumentZoom(SliderItemZoom.Value)
    End Sub

    Private Sub MenuItemZoom_Click(sender As Object, e As System.EventArgs) Handles MenuItemZoomPageWidth.Click, MenuItemZoomWholePage.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Dim zoom As Integer = view.CalculateDocumentZoom(If(sender Is MenuItemZoomPageWidth, "width", "page"))
        SliderItemZoom.Value = Math.Max(SliderItemZoom.Minimum, Math.Min(SliderItemZoom.Maximum, zoom))
    End Sub

    Private Sub MenuItemNavigate_Click(sender As Object, e As System.EventArgs) Handles MenuItemFirstPage.Click, MenuItemPreviousPage.Click, MenuItemNextPage.Click, MenuItemLastPage.Click
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        Select Case True
            Case sender Is MenuItemFirstPage : view.NavigateFirst()
            Case sender Is MenuItemPreviousPage : view.NavigatePrevious()
            Case sender Is MenuItemNextPage : view.NavigateNext()
            Case Else : view.NavigateLast()
        End Select
    End Sub

    Private Sub FormWorkspace_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        CtrlIsDown = e.Control
    End Sub

    ''' <summary>
    ''' Releasing Ctrl ends a wheel zoom and gives the view its scrolling back; the page keys go to
    ''' the view while its page has the focus.
    ''' </summary>
    Private Sub FormWorkspace_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        CtrlIsDown = e.Control
        Dim view As UDocumentView = ActiveView()
        If view Is Nothing Then Exit Sub
        If Not CtrlIsDown AndAlso ZoomIsOn Then
            view.TurnOnScroll()
            ZoomIsOn = False
        End If
        If view.PanelDocumentViewDocumentBase.ContainsFocus Then view.HandleKeyUp(e)
    End Sub

#End Region

#Region " Save reminder and info pops "

    ''' <summary>
    ''' Sets the save reminder from the Options index: none, or every 5, 10 or 15 minutes.
    ''' </summary>
    Public Sub SetSaveReminderInterval(ByVal intervalIndex As Integer)
        TimerSaveReminder.Stop()
        If intervalIndex < 1 OrElse intervalIndex > 3 Then Exit Sub
        TimerSaveReminder.Interval = intervalIndex * 5 * 60 * 1000
        TimerSaveReminder.Start()
    End Sub

    Private Sub TimerSaveReminder_Tick(sender As Object, e As System.EventArgs) Handles TimerSaveReminder.Tick
        For Each view As UDocumentView In DocumentViews()
            If view.DocumentIsChanged Then
                TimerSaveReminder.Stop()
                Utilities.ShowInfoMessage(Me, "Remember to save your changes to " & view.FileName & ".")
                TimerSaveReminder.Start()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows a message with a "Do not show this message again" box and returns whether the box
    ''' was ticked.
    ''' </summary>
    Public Function ShowInfoPop(ByVal message As String) As Boolean
        Using pop As New Form With {.Text = My.Application.Info.ProductName, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                    .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .ClientSize = New Size(420, 150), .Font = Me.Font}
            Dim label As New Label With {.Text = message, .Location = New Point(12, 12), .Size = New Size(396, 70)}
            Dim check As New CheckBox With {.Text = "Do not show this message again", .Location = New Point(12, 112), .AutoSize = True}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(333, 110)}
            pop.Controls.AddRange(New Control() {label, check, ok})
            pop.AcceptButton = ok
            pop.ShowDialog(Me)
            Return check.Checked
        End Using
    End Function

#End Region

End Class
