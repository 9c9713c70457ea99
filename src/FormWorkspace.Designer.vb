<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWorkspace
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStripRibbon = New System.Windows.Forms.MenuStrip()
        Me.ItemPanelQat = New DevComponents.DotNetBar.ItemPanel()
        Me.ContextMenuStripDesignGallery = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ButtonItemDesignGallery = New DevComponents.DotNetBar.ButtonItem()
        Me.TabControlDocuments = New DevComponents.DotNetBar.SuperTabControl()
        Me.TreeViewActivities = New System.Windows.Forms.TreeView()
        Me.SplitterActivities = New System.Windows.Forms.Splitter()
        Me.PanelZoom = New System.Windows.Forms.Panel()
        Me.SliderItemZoom = New System.Windows.Forms.TrackBar()
        Me.LabelZoom = New System.Windows.Forms.Label()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.TimerSaveReminder = New System.Windows.Forms.Timer(Me.components)
        Me.MenuItemFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNewFromTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSaveAsTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemQuickPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPageSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHome = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemGenerateSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGenerateAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemShuffleSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAnswerKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAddSectionOneColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAddSectionTwoColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAddSectionAutoColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemInsertPicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemInsertDesignGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemSaveDesignGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemActivities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemDocument = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHeader = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemFooter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGlobalFont = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGlobalColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNumbering = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemBackground = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemFirstPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPreviousPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemNextPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemLastPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemZoomPageWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemZoomWholePage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonItemQatSave = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQatUndo = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQatRedo = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQatQuickPrint = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuStripRibbon.SuspendLayout()
        Me.ContextMenuStripDesignGallery.SuspendLayout()
        Me.PanelZoom.SuspendLayout()
        CType(Me.SliderItemZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStripRibbon
        '
        Me.MenuStripRibbon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemFile, Me.MenuItemHome, Me.MenuItemInsert, Me.MenuItemActivities, Me.MenuItemDocument, Me.MenuItemView, Me.MenuItemTools})
        Me.MenuStripRibbon.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripRibbon.Name = "MenuStripRibbon"
        Me.MenuStripRibbon.Size = New System.Drawing.Size(1200, 24)
        Me.MenuStripRibbon.TabIndex = 0
        '
        'MenuItemFile
        '
        Me.MenuItemFile.Name = "MenuItemFile"
        Me.MenuItemFile.Text = "&File"
        '
        'MenuItemNew
        '
        Me.MenuItemNew.Name = "MenuItemNew"
        Me.MenuItemNew.Text = "&New"
        Me.MenuItemNew.ShortcutKeys = CType((Keys.Control Or Keys.N), System.Windows.Forms.Keys)
        '
        'MenuItemNewFromTemplate
        '
        Me.MenuItemNewFromTemplate.Name = "MenuItemNewFromTemplate"
        Me.MenuItemNewFromTemplate.Text = "New from Te&mplate..."
        '
        'MenuItemOpen
        '
        Me.MenuItemOpen.Name = "MenuItemOpen"
        Me.MenuItemOpen.Text = "&Open..."
        Me.MenuItemOpen.ShortcutKeys = CType((Keys.Control Or Keys.O), System.Windows.Forms.Keys)
        '
        'MenuItemSave
        '
        Me.MenuItemSave.Name = "MenuItemSave"
        Me.MenuItemSave.Text = "&Save"
        Me.MenuItemSave.ShortcutKeys = CType((Keys.Control Or Keys.S), System.Windows.Forms.Keys)
        '
        'MenuItemSaveAs
        '
        Me.MenuItemSaveAs.Name = "MenuItemSaveAs"
        Me.MenuItemSaveAs.Text = "Save &As..."
        '
        'MenuItemSaveAsTemplate
        '
        Me.MenuItemSaveAsTemplate.Name = "MenuItemSaveAsTemplate"
        Me.MenuItemSaveAsTemplate.Text = "Save as &Template..."
        '
        'MenuItemRecent
        '
        Me.MenuItemRecent.Name = "MenuItemRecent"
        Me.MenuItemRecent.Text = "&Recent Documents"
        '
        'MenuItemClose
        '
        Me.MenuItemClose.Name = "MenuItemClose"
        Me.MenuItemClose.Text = "&Close"
        '
        'MenuItemPrint
        '
        Me.MenuItemPrint.Name = "MenuItemPrint"
        Me.MenuItemPrint.Text = "&Print..."
        Me.MenuItemPrint.ShortcutKeys = CType((Keys.Control Or Keys.P), System.Windows.Forms.Keys)
        '
        'MenuItemPrintPreview
        '
        Me.MenuItemPrintPreview.Name = "MenuItemPrintPreview"
        Me.MenuItemPrintPreview.Text = "Print Pre&view..."
        '
        'MenuItemQuickPrint
        '
        Me.MenuItemQuickPrint.Name = "MenuItemQuickPrint"
        Me.MenuItemQuickPrint.Text = "&Quick Print"
        '
        'MenuItemPageSetup
        '
        Me.MenuItemPageSetup.Name = "MenuItemPageSetup"
        Me.MenuItemPageSetup.Text = "Page Set&up..."
        '
        'MenuItemExit
        '
        Me.MenuItemExit.Name = "MenuItemExit"
        Me.MenuItemExit.Text = "E&xit"
        Me.MenuItemFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemNew, Me.MenuItemNewFromTemplate, Me.MenuItemOpen, Me.MenuItemSave, Me.MenuItemSaveAs, Me.MenuItemSaveAsTemplate, Me.MenuItemRecent, Me.MenuItemClose, Me.ToolStripSeparator1, Me.MenuItemPrint, Me.MenuItemPrintPreview, Me.MenuItemQuickPrint, Me.MenuItemPageSetup, Me.ToolStripSeparator2, Me.MenuItemExit})
        '
        'MenuItemHome
        '
        Me.MenuItemHome.Name = "MenuItemHome"
        Me.MenuItemHome.Text = "&Home"
        '
        'MenuItemUndo
        '
        Me.MenuItemUndo.Name = "MenuItemUndo"
        Me.MenuItemUndo.Text = "&Undo"
        '
        'MenuItemRedo
        '
        Me.MenuItemRedo.Name = "MenuItemRedo"
        Me.MenuItemRedo.Text = "&Redo"
        '
        'MenuItemCut
        '
        Me.MenuItemCut.Name = "MenuItemCut"
        Me.MenuItemCut.Text = "Cu&t"
        '
        'MenuItemCopy
        '
        Me.MenuItemCopy.Name = "MenuItemCopy"
        Me.MenuItemCopy.Text = "&Copy"
        '
        'MenuItemPaste
        '
        Me.MenuItemPaste.Name = "MenuItemPaste"
        Me.MenuItemPaste.Text = "&Paste"
        '
        'MenuItemDelete
        '
        Me.MenuItemDelete.Name = "MenuItemDelete"
        Me.MenuItemDelete.Text = "&Delete"
        '
        'MenuItemMoveUp
        '
        Me.MenuItemMoveUp.Name = "MenuItemMoveUp"
        Me.MenuItemMoveUp.Text = "Move &Up"
        '
        'MenuItemMoveDown
        '
        Me.MenuItemMoveDown.Name = "MenuItemMoveDown"
        Me.MenuItemMoveDown.Text = "Move Do&wn"
        '
        'MenuItemGenerateSet
        '
        Me.MenuItemGenerateSet.Name = "MenuItemGenerateSet"
        Me.MenuItemGenerateSet.Text = "&Generate Active Set"
        '
        'MenuItemGenerateAll
        '
        Me.MenuItemGenerateAll.Name = "MenuItemGenerateAll"
        Me.MenuItemGenerateAll.Text = "Generate &All Sets"
        '
        'MenuItemShuffleSet
        '
        Me.MenuItemShuffleSet.Name = "MenuItemShuffleSet"
        Me.MenuItemShuffleSet.Text = "&Shuffle Active Set"
        '
        'MenuItemAnswerKey
        '
        Me.MenuItemAnswerKey.Name = "MenuItemAnswerKey"
        Me.MenuItemAnswerKey.Text = "Answer &Key"
        Me.MenuItemHome.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemUndo, Me.MenuItemRedo, Me.ToolStripSeparator3, Me.MenuItemCut, Me.MenuItemCopy, Me.MenuItemPaste, Me.MenuItemDelete, Me.ToolStripSeparator4, Me.MenuItemMoveUp, Me.MenuItemMoveDown, Me.ToolStripSeparator5, Me.MenuItemGenerateSet, Me.MenuItemGenerateAll, Me.MenuItemShuffleSet, Me.MenuItemAnswerKey})
        '
        'MenuItemInsert
        '
        Me.MenuItemInsert.Name = "MenuItemInsert"
        Me.MenuItemInsert.Text = "&Insert Section"
        '
        'MenuItemAddSectionOneColumn
        '
        Me.MenuItemAddSectionOneColumn.Name = "MenuItemAddSectionOneColumn"
        Me.MenuItemAddSectionOneColumn.Text = "&One Column"
        '
        'MenuItemAddSectionTwoColumn
        '
        Me.MenuItemAddSectionTwoColumn.Name = "MenuItemAddSectionTwoColumn"
        Me.MenuItemAddSectionTwoColumn.Text = "&Two Columns"
        '
        'MenuItemAddSectionAutoColumn
        '
        Me.MenuItemAddSectionAutoColumn.Name = "MenuItemAddSectionAutoColumn"
        Me.MenuItemAddSectionAutoColumn.Text = "&Auto Columns"
        '
        'MenuItemInsertPicture
        '
        Me.MenuItemInsertPicture.Name = "MenuItemInsertPicture"
        Me.MenuItemInsertPicture.Text = "&Picture..."
        '
        'MenuItemInsertDesignGroup
        '
        Me.MenuItemInsertDesignGroup.Name = "MenuItemInsertDesignGroup"
        Me.MenuItemInsertDesignGroup.Text = "&Design Group..."
        '
        'MenuItemSaveDesignGroup
        '
        Me.MenuItemSaveDesignGroup.Name = "MenuItemSaveDesignGroup"
        Me.MenuItemSaveDesignGroup.Text = "&Save Design Group..."
        Me.MenuItemInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemAddSectionOneColumn, Me.MenuItemAddSectionTwoColumn, Me.MenuItemAddSectionAutoColumn})
        '
        'MenuItemActivities
        '
        Me.MenuItemActivities.Name = "MenuItemActivities"
        Me.MenuItemActivities.Text = "&Activities"
        '
        'MenuItemDocument
        '
        Me.MenuItemDocument.Name = "MenuItemDocument"
        Me.MenuItemDocument.Text = "&Document"
        '
        'MenuItemHeader
        '
        Me.MenuItemHeader.Name = "MenuItemHeader"
        Me.MenuItemHeader.Text = "&Header..."
        '
        'MenuItemFooter
        '
        Me.MenuItemFooter.Name = "MenuItemFooter"
        Me.MenuItemFooter.Text = "&Footer..."
        '
        'MenuItemGlobalFont
        '
        Me.MenuItemGlobalFont.Name = "MenuItemGlobalFont"
        Me.MenuItemGlobalFont.Text = "Global &Font..."
        '
        'MenuItemGlobalColor
        '
        Me.MenuItemGlobalColor.Name = "MenuItemGlobalColor"
        Me.MenuItemGlobalColor.Text = "Global &Color..."
        '
        'MenuItemNumbering
        '
        Me.MenuItemNumbering.Name = "MenuItemNumbering"
        Me.MenuItemNumbering.Text = "&Numbering..."
        '
        'MenuItemBackground
        '
        Me.MenuItemBackground.Name = "MenuItemBackground"
        Me.MenuItemBackground.Text = "&Background..."
        Me.MenuItemDocument.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemHeader, Me.MenuItemFooter, Me.MenuItemGlobalFont, Me.MenuItemGlobalColor, Me.MenuItemNumbering, Me.MenuItemBackground})
        '
        'MenuItemView
        '
        Me.MenuItemView.Name = "MenuItemView"
        Me.MenuItemView.Text = "&View"
        '
        'MenuItemFirstPage
        '
        Me.MenuItemFirstPage.Name = "MenuItemFirstPage"
        Me.MenuItemFirstPage.Text = "&First Page"
        '
        'MenuItemPreviousPage
        '
        Me.MenuItemPreviousPage.Name = "MenuItemPreviousPage"
        Me.MenuItemPreviousPage.Text = "&Previous Page"
        '
        'MenuItemNextPage
        '
        Me.MenuItemNextPage.Name = "MenuItemNextPage"
        Me.MenuItemNextPage.Text = "&Next Page"
        '
        'MenuItemLastPage
        '
        Me.MenuItemLastPage.Name = "MenuItemLastPage"
        Me.MenuItemLastPage.Text = "&Last Page"
        '
        'MenuItemZoomPageWidth
        '
        Me.MenuItemZoomPageWidth.Name = "MenuItemZoomPageWidth"
        Me.MenuItemZoomPageWidth.Text = "Zoom to Page &Width"
        '
        'MenuItemZoomWholePage
        '
        Me.MenuItemZoomWholePage.Name = "MenuItemZoomWholePage"
        Me.MenuItemZoomWholePage.Text = "Zoom to &Whole Page"
        Me.MenuItemView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemFirstPage, Me.MenuItemPreviousPage, Me.MenuItemNextPage, Me.MenuItemLastPage, Me.ToolStripSeparator7, Me.MenuItemZoomPageWidth, Me.MenuItemZoomWholePage})
        '
        'MenuItemTools
        '
        Me.MenuItemTools.Name = "MenuItemTools"
        Me.MenuItemTools.Text = "&Tools"
        '
        'MenuItemOptions
        '
        Me.MenuItemOptions.Name = "MenuItemOptions"
        Me.MenuItemOptions.Text = "&Options..."
        '
        'MenuItemAbout
        '
        Me.MenuItemAbout.Name = "MenuItemAbout"
        Me.MenuItemAbout.Text = "&About..."
        Me.MenuItemTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemOptions, Me.MenuItemAbout})
        '
        'ButtonItemQatSave
        '
        Me.ButtonItemQatSave.Name = "ButtonItemQatSave"
        Me.ButtonItemQatSave.Text = "Save"
        '
        'ButtonItemQatUndo
        '
        Me.ButtonItemQatUndo.Name = "ButtonItemQatUndo"
        Me.ButtonItemQatUndo.Text = "Undo"
        '
        'ButtonItemQatRedo
        '
        Me.ButtonItemQatRedo.Name = "ButtonItemQatRedo"
        Me.ButtonItemQatRedo.Text = "Redo"
        '
        'ButtonItemQatQuickPrint
        '
        Me.ButtonItemQatQuickPrint.Name = "ButtonItemQatQuickPrint"
        Me.ButtonItemQatQuickPrint.Text = "Quick Print"
        '
        'ButtonItemDesignGallery
        '
        Me.ButtonItemDesignGallery.BeginGroup = True
        Me.ButtonItemDesignGallery.Name = "ButtonItemDesignGallery"
        Me.ButtonItemDesignGallery.Text = "Design Gallery"
        Me.ButtonItemDesignGallery.Tooltip = "Add a design element to the document"
        '
        'ItemPanelQat
        '
        Me.ItemPanelQat.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelQat.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemQatSave, Me.ButtonItemQatUndo, Me.ButtonItemQatRedo, Me.ButtonItemQatQuickPrint, Me.ButtonItemDesignGallery})
        Me.ItemPanelQat.Location = New System.Drawing.Point(0, 24)
        Me.ItemPanelQat.Name = "ItemPanelQat"
        Me.ItemPanelQat.Size = New System.Drawing.Size(1200, 32)
        Me.ItemPanelQat.TabIndex = 1
        '
        'ContextMenuStripDesignGallery
        '
        Me.ContextMenuStripDesignGallery.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator6, Me.MenuItemInsertPicture, Me.MenuItemInsertDesignGroup, Me.MenuItemSaveDesignGroup})
        Me.ContextMenuStripDesignGallery.Name = "ContextMenuStripDesignGallery"
        '
        'TabControlDocuments
        '
        Me.TabControlDocuments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlDocuments.Location = New System.Drawing.Point(0, 56)
        Me.TabControlDocuments.Name = "TabControlDocuments"
        Me.TabControlDocuments.Size = New System.Drawing.Size(1200, 711)
        Me.TabControlDocuments.TabIndex = 3
        '
        'TreeViewActivities
        '
        Me.TreeViewActivities.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewActivities.HideSelection = False
        Me.TreeViewActivities.Location = New System.Drawing.Point(0, 56)
        Me.TreeViewActivities.Name = "TreeViewActivities"
        Me.TreeViewActivities.Size = New System.Drawing.Size(250, 734)
        Me.TreeViewActivities.TabIndex = 2
        '
        'SplitterActivities
        '
        Me.SplitterActivities.Location = New System.Drawing.Point(250, 56)
        Me.SplitterActivities.Name = "SplitterActivities"
        Me.SplitterActivities.Size = New System.Drawing.Size(4, 734)
        Me.SplitterActivities.TabStop = False
        '
        'PanelZoom
        '
        Me.PanelZoom.Controls.Add(Me.SliderItemZoom)
        Me.PanelZoom.Controls.Add(Me.LabelZoom)
        Me.PanelZoom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelZoom.Location = New System.Drawing.Point(0, 790)
        Me.PanelZoom.Name = "PanelZoom"
        Me.PanelZoom.Size = New System.Drawing.Size(1200, 30)
        Me.PanelZoom.TabIndex = 4
        '
        'SliderItemZoom
        '
        Me.SliderItemZoom.AutoSize = False
        Me.SliderItemZoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.SliderItemZoom.Maximum = 300
        Me.SliderItemZoom.Minimum = 10
        Me.SliderItemZoom.Name = "SliderItemZoom"
        Me.SliderItemZoom.Size = New System.Drawing.Size(200, 30)
        Me.SliderItemZoom.TabIndex = 0
        Me.SliderItemZoom.TickStyle = System.Windows.Forms.TickStyle.None
        Me.SliderItemZoom.Value = 70
        '
        'LabelZoom
        '
        Me.LabelZoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelZoom.Name = "LabelZoom"
        Me.LabelZoom.Size = New System.Drawing.Size(60, 30)
        Me.LabelZoom.TabIndex = 1
        Me.LabelZoom.Text = "70%"
        Me.LabelZoom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerSaveReminder
        '
        '
        'FormWorkspace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1200, 820)
        Me.Controls.Add(Me.TabControlDocuments)
        Me.Controls.Add(Me.SplitterActivities)
        Me.Controls.Add(Me.TreeViewActivities)
        Me.Controls.Add(Me.PanelZoom)
        Me.Controls.Add(Me.ItemPanelQat)
        Me.Controls.Add(Me.MenuStripRibbon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStripRibbon
        Me.Name = "FormWorkspace"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Math Resource Studio"
        Me.MenuStripRibbon.ResumeLayout(False)
        Me.MenuStripRibbon.PerformLayout()
        Me.ContextMenuStripDesignGallery.ResumeLayout(False)
        Me.PanelZoom.ResumeLayout(False)
        CType(Me.SliderItemZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStripRibbon As System.Windows.Forms.MenuStrip
    Friend WithEvents ItemPanelQat As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ContextMenuStripDesignGallery As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ButtonItemDesignGallery As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TabControlDocuments As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents TreeViewActivities As System.Windows.Forms.TreeView
    Friend WithEvents SplitterActivities As System.Windows.Forms.Splitter
    Friend WithEvents PanelZoom As System.Windows.Forms.Panel
    Friend WithEvents SliderItemZoom As System.Windows.Forms.TrackBar
    Friend WithEvents LabelZoom As System.Windows.Forms.Label
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents TimerSaveReminder As System.Windows.Forms.Timer
    Friend WithEvents MenuItemFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNewFromTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSaveAsTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemQuickPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPageSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemHome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemGenerateSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGenerateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemShuffleSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAnswerKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAddSectionOneColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAddSectionTwoColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAddSectionAutoColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemInsertPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemInsertDesignGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSaveDesignGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemActivities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemDocument As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemHeader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemFooter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGlobalFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGlobalColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNumbering As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemBackground As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemFirstPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPreviousPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemNextPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemLastPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemZoomPageWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemZoomWholePage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonItemQatSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQatUndo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQatRedo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQatQuickPrint As DevComponents.DotNetBar.ButtonItem

End Class
