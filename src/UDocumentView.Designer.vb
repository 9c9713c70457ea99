Partial Class UDocumentView
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelDocumentViewLeftPane = New System.Windows.Forms.Panel()
        Me.PanelDocumentViewDocumentBase = New DevComponents.DotNetBar.PanelEx()
        Me.PictureBoxDocument = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GenerateActiveSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateAllSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnswerKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsQuickDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemPanelNavigation = New DevComponents.DotNetBar.ItemPanel()
        Me.ButtonItemNavigateFirst = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNavigatePrevious = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemNavigatePosition = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemNavigateNext = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNavigateLast = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemGroupSpacing = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.LabelItemGoTo = New DevComponents.DotNetBar.LabelItem()
        Me.TextBoxItemGoTo = New DevComponents.DotNetBar.TextBoxItem()
        Me.ButtonItemGoTo = New DevComponents.DotNetBar.ButtonItem()
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.DockSiteOptions = New DevComponents.DotNetBar.DockSite()
        Me.BarOptions = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.PanelExPropertyGrid = New DevComponents.DotNetBar.PanelEx()
        Me.ItemPanelOptions = New DevComponents.DotNetBar.ItemPanel()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemCollapseAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemExpandAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemSaveOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLoadOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.CheckBoxItemSaveOptions = New DevComponents.DotNetBar.CheckBoxItem()
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite()
        Me.DockContainerItem3 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockContainerItem2 = New DevComponents.DotNetBar.DockContainerItem()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.PanelDocumentViewLeftPane.SuspendLayout()
        Me.PanelDocumentViewDocumentBase.SuspendLayout()
        CType(Me.PictureBoxDocument, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripDisplay.SuspendLayout()
        Me.DockSiteOptions.SuspendLayout()
        CType(Me.BarOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarOptions.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.SuspendLayout()
        'PanelDocumentViewLeftPane
        Me.PanelDocumentViewLeftPane.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentViewLeftPane.Controls.Add(Me.PanelDocumentViewDocumentBase)
        Me.PanelDocumentViewLeftPane.Controls.Add(Me.ItemPanelNavigation)
        Me.PanelDocumentViewLeftPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDocumentViewLeftPane.Location = New System.Drawing.Point(0, 0)
        Me.PanelDocumentViewLeftPane.Name = "PanelDocumentViewLeftPane"
        Me.PanelDocumentViewLeftPane.Size = New System.Drawing.Size(750, 1038)
        Me.PanelDocumentViewLeftPane.TabIndex = 22
        'PanelDocumentViewDocumentBase
        Me.PanelDocumentViewDocumentBase.AutoScroll = True
        Me.PanelDocumentViewDocumentBase.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.PanelDocumentViewDocumentBase.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentViewDocumentBase.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelDocumentViewDocumentBase.Controls.Add(Me.PictureBoxDocument)
        Me.PanelDocumentViewDocumentBase.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDocumentViewDocumentBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDocumentViewDocumentBase.Location = New System.Drawing.Point(0, 42)
        Me.PanelDocumentViewDocumentBase.Name = "PanelDocumentViewDocumentBase"
        Me.PanelDocumentViewDocumentBase.Size = New System.Drawing.Size(750, 996)
        Me.PanelDocumentViewDocumentBase.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDocumentViewDocumentBase.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDocumentViewDocumentBase.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelDocumentViewDocumentBase.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDocumentViewDocumentBase.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Right
        Me.PanelDocumentViewDocumentBase.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDocumentViewDocumentBase.Style.GradientAngle = 90
        Me.PanelDocumentViewDocumentBase.TabIndex = 20
        'PictureBoxDocument
        Me.PictureBoxDocument.BackColor = System.Drawing.Color.White
        Me.PictureBoxDocument.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxDocument.ContextMenuStrip = Me.ContextMenuStripDisplay
        Me.PictureBoxDocument.Location = New System.Drawing.Point(9, 9)
        Me.PictureBoxDocument.Name = "PictureBoxDocument"
        Me.PictureBoxDocument.Size = New System.Drawing.Size(694, 888)
        Me.PictureBoxDocument.TabIndex = 0
        Me.PictureBoxDocument.TabStop = False
        'ContextMenuStripDisplay
        Me.ContextMenuStripDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateActiveSetToolStripMenuItem, Me.GenerateAllSetsToolStripMenuItem, Me.AnswerKeyToolStripMenuItem, Me.ToolStripSeparator3, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator4, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SaveAsQuickDocumentToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator5, Me.CloseToolStripMenuItem})
        Me.ContextMenuStripDisplay.Name = "ContextMenuStripDisplay"
        Me.ContextMenuStripDisplay.Size = New System.Drawing.Size(237, 286)
        'GenerateActiveSetToolStripMenuItem
        Me.GenerateActiveSetToolStripMenuItem.Image = My.Resources.Resources.Execute16
        Me.GenerateActiveSetToolStripMenuItem.Name = "GenerateActiveSetToolStripMenuItem"
        Me.GenerateActiveSetToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerateActiveSetToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.GenerateActiveSetToolStripMenuItem.Text = "Generate Active Set"
        'GenerateAllSetsToolStripMenuItem
        Me.GenerateAllSetsToolStripMenuItem.Image = My.Resources.Resources.ExecuteAll16
        Me.GenerateAllSetsToolStripMenuItem.Name = "GenerateAllSetsToolStripMenuItem"
        Me.GenerateAllSetsToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerateAllSetsToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.GenerateAllSetsToolStripMenuItem.Text = "Generate All Sets"
        'AnswerKeyToolStripMenuItem
        Me.AnswerKeyToolStripMenuItem.Image = My.Resources.Resources.TickRed16
        Me.AnswerKeyToolStripMenuItem.Name = "AnswerKeyToolStripMenuItem"
        Me.AnswerKeyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.AnswerKeyToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.AnswerKeyToolStripMenuItem.Text = "Answer Key"
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(233, 6)
        'CutToolStripMenuItem
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        'CopyToolStripMenuItem
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        'PasteToolStripMenuItem
        Me.PasteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PasteAfterToolStripMenuItem, Me.PasteBeforeToolStripMenuItem})
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        'PasteAfterToolStripMenuItem
        Me.PasteAfterToolStripMenuItem.Name = "PasteAfterToolStripMenuItem"
        Me.PasteAfterToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteAfterToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PasteAfterToolStripMenuItem.Text = "Paste After"
        'PasteBeforeToolStripMenuItem
        Me.PasteBeforeToolStripMenuItem.Name = "PasteBeforeToolStripMenuItem"
        Me.PasteBeforeToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteBeforeToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.PasteBeforeToolStripMenuItem.Text = "Paste Before"
        'DeleteToolStripMenuItem
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.Delete_Red16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        'ToolStripSeparator4
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(233, 6)
        'SaveToolStripMenuItem
        Me.SaveToolStripMenuItem.Image = My.Resources.Resources.Save161
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        'SaveAsToolStripMenuItem
        Me.SaveAsToolStripMenuItem.Image = My.Resources.Resources.SaveAs16
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        'SaveAsQuickDocumentToolStripMenuItem
        Me.SaveAsQuickDocumentToolStripMenuItem.Image = My.Resources.Resources.Save_As_Template16
        Me.SaveAsQuickDocumentToolStripMenuItem.Name = "SaveAsQuickDocumentToolStripMenuItem"
        Me.SaveAsQuickDocumentToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.SaveAsQuickDocumentToolStripMenuItem.Text = "Save As Template"
        'PrintToolStripMenuItem
        Me.PrintToolStripMenuItem.Image = My.Resources.Resources.Print161
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.PrintToolStripMenuItem.Text = "Print"
        'ToolStripSeparator5
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(233, 6)
        'CloseToolStripMenuItem
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        'ItemPanelNavigation
        Me.ItemPanelNavigation.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelNavigation.BackgroundStyle.BorderBottomColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ItemPanelNavigation.BackgroundStyle.BorderLeftWidth = -1
        Me.ItemPanelNavigation.BackgroundStyle.BorderRightWidth = -1
        Me.ItemPanelNavigation.BackgroundStyle.BorderTopWidth = -1
        Me.ItemPanelNavigation.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanelNavigation.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelNavigation.BackgroundStyle.PaddingTop = 2
        Me.ItemPanelNavigation.ContainerControlProcessDialogKey = True
        Me.ItemPanelNavigation.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelNavigation.DragDropSupport = True
        Me.ItemPanelNavigation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNavigateFirst, Me.ButtonItemNavigatePrevious, Me.LabelItemNavigatePosition, Me.ButtonItemNavigateNext, Me.ButtonItemNavigateLast, Me.LabelItemGroupSpacing, Me.ItemContainer1, Me.ButtonItemGoTo})
        Me.ItemPanelNavigation.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelNavigation.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanelNavigation.Name = "ItemPanelNavigation"
        Me.ItemPanelNavigation.Size = New System.Drawing.Size(750, 42)
        Me.ItemPanelNavigation.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ItemPanelNavigation.TabIndex = 21
        Me.ItemPanelNavigation.Text = "ItemPanel1"
        'ButtonItemNavigateFirst
        Me.ButtonItemNavigateFirst.Image = My.Resources.Resources.DB_First
        Me.ButtonItemNavigateFirst.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigateFirst.Name = "ButtonItemNavigateFirst"
        Me.ButtonItemNavigateFirst.Tooltip = "First"
        'ButtonItemNavigatePrevious
        Me.ButtonItemNavigatePrevious.Image = My.Resources.Resources.DB_Previous
        Me.ButtonItemNavigatePrevious.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigatePrevious.Name = "ButtonItemNavigatePrevious"
        Me.ButtonItemNavigatePrevious.Tooltip = "Previous"
        'LabelItemNavigatePosition
        Me.LabelItemNavigatePosition.Name = "LabelItemNavigatePosition"
        Me.LabelItemNavigatePosition.Text = "1 of 1"
        Me.LabelItemNavigatePosition.Tooltip = "Position"
        'ButtonItemNavigateNext
        Me.ButtonItemNavigateNext.Image = My.Resources.Resources.DB_Next
        Me.ButtonItemNavigateNext.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigateNext.Name = "ButtonItemNavigateNext"
        Me.ButtonItemNavigateNext.Tooltip = "Next"
        'ButtonItemNavigateLast
        Me.ButtonItemNavigateLast.Image = My.Resources.Resources.DB_Last
        Me.ButtonItemNavigateLast.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNavigateLast.Name = "ButtonItemNavigateLast"
        Me.ButtonItemNavigateLast.Tooltip = "Last"
        'LabelItemGroupSpacing
        Me.LabelItemGroupSpacing.BeginGroup = True
        Me.LabelItemGroupSpacing.Name = "LabelItemGroupSpacing"
        Me.LabelItemGroupSpacing.PaddingRight = 10
        'ItemContainer1
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemGoTo, Me.TextBoxItemGoTo})
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        'LabelItemGoTo
        Me.LabelItemGoTo.Name = "LabelItemGoTo"
        Me.LabelItemGoTo.Text = "Go to page:"
        'TextBoxItemGoTo
        Me.TextBoxItemGoTo.MaxLength = 5
        Me.TextBoxItemGoTo.Name = "TextBoxItemGoTo"
        Me.TextBoxItemGoTo.TextBoxWidth = 48
        Me.TextBoxItemGoTo.WatermarkColor = System.Drawing.SystemColors.GrayText
        'ButtonItemGoTo
        Me.ButtonItemGoTo.Image = My.Resources.Resources.Button_Blue_Forward
        Me.ButtonItemGoTo.Name = "ButtonItemGoTo"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemGoTo, New DevComponents.DotNetBar.SuperTooltipInfo("Go To", "", "Go to the selected page, question, or item.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        'DotNetBarManager1
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlY)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.DotNetBarManager1.MinimumClientSize = New System.Drawing.Size(300, 200)
        Me.DotNetBarManager1.ParentForm = Nothing
        Me.DotNetBarManager1.ParentUserControl = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSiteOptions
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite3
        'DockSite4
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite4.Location = New System.Drawing.Point(0, 1038)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite4.TabIndex = 27
        Me.DockSite4.TabStop = False
        'DockSite1
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite1.Location = New System.Drawing.Point(0, 0)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(0, 1038)
        Me.DockSite1.TabIndex = 24
        Me.DockSite1.TabStop = False
        'DockSiteOptions
        Me.DockSiteOptions.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSiteOptions.Controls.Add(Me.BarOptions)
        Me.DockSiteOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSiteOptions.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.BarOptions, 297, 1038)}, DevComponents.DotNetBar.eOrientation.Horizontal)
        Me.DockSiteOptions.Location = New System.Drawing.Point(750, 0)
        Me.DockSiteOptions.Name = "DockSiteOptions"
        Me.DockSiteOptions.Size = New System.Drawing.Size(300, 1038)
        Me.DockSiteOptions.TabIndex = 25
        Me.DockSiteOptions.TabStop = False
        'BarOptions
        Me.BarOptions.AccessibleDescription = "DotNetBar Bar (BarOptions)"
        Me.BarOptions.AccessibleName = "DotNetBar Bar"
        Me.BarOptions.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.BarOptions.AutoCreateCaptionMenu = False
        Me.BarOptions.AutoSyncBarCaption = True
        Me.BarOptions.CanCustomize = False
        Me.BarOptions.CanDockBottom = False
        Me.BarOptions.CanDockLeft = False
        Me.BarOptions.CanDockRight = False
        Me.BarOptions.CanDockTab = False
        Me.BarOptions.CanDockTop = False
        Me.BarOptions.CanReorderTabs = False
        Me.BarOptions.CanUndock = False
        Me.BarOptions.Controls.Add(Me.PanelDockContainer1)
        Me.BarOptions.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarOptions.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Office2003
        Me.BarOptions.IsMaximized = False
        Me.BarOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem1})
        Me.BarOptions.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarOptions.Location = New System.Drawing.Point(3, 0)
        Me.BarOptions.Name = "BarOptions"
        Me.BarOptions.Size = New System.Drawing.Size(297, 1038)
        Me.BarOptions.Stretch = True
        Me.BarOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.BarOptions.TabIndex = 0
        Me.BarOptions.TabStop = False
        Me.BarOptions.Text = "Document Options"
        'PanelDockContainer1
        Me.PanelDockContainer1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelDockContainer1.Controls.Add(Me.PanelExPropertyGrid)
        Me.PanelDockContainer1.Controls.Add(Me.ItemPanelOptions)
        Me.PanelDockContainer1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer1.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Size = New System.Drawing.Size(291, 1012)
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        Me.PanelDockContainer1.TabIndex = 0
        'PanelExPropertyGrid
        Me.PanelExPropertyGrid.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExPropertyGrid.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelExPropertyGrid.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelExPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExPropertyGrid.Location = New System.Drawing.Point(0, 30)
        Me.PanelExPropertyGrid.Name = "PanelExPropertyGrid"
        Me.PanelExPropertyGrid.Size = New System.Drawing.Size(291, 982)
        Me.PanelExPropertyGrid.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExPropertyGrid.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExPropertyGrid.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExPropertyGrid.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExPropertyGrid.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExPropertyGrid.Style.GradientAngle = 90
        Me.PanelExPropertyGrid.TabIndex = 25
        'ItemPanelOptions
        Me.ItemPanelOptions.BackgroundStyle.BorderBottomWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderLeftWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderRightWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.BorderTopWidth = -1
        Me.ItemPanelOptions.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanelOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelOptions.ContainerControlProcessDialogKey = True
        Me.ItemPanelOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemPanelOptions.DragDropSupport = True
        Me.ItemPanelOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.ItemContainer3})
        Me.ItemPanelOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelOptions.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanelOptions.Name = "ItemPanelOptions"
        Me.ItemPanelOptions.Size = New System.Drawing.Size(291, 30)
        Me.ItemPanelOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ItemPanelOptions.TabIndex = 26
        Me.ItemPanelOptions.Text = "ItemPanel1"
        'ItemContainer2
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCollapseAll, Me.ButtonItemExpandAll})
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        'ButtonItemCollapseAll
        Me.ButtonItemCollapseAll.Image = My.Resources.Resources.Collapse_All
        Me.ButtonItemCollapseAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCollapseAll.Name = "ButtonItemCollapseAll"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemCollapseAll, New DevComponents.DotNetBar.SuperTooltipInfo("Collapse All", "", "Collapse all the options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        'ButtonItemExpandAll
        Me.ButtonItemExpandAll.Image = My.Resources.Resources.Expand_All
        Me.ButtonItemExpandAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemExpandAll.Name = "ButtonItemExpandAll"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemExpandAll, New DevComponents.DotNetBar.SuperTooltipInfo("Expand All", "", "Expand all the options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        'ItemContainer3
        Me.ItemContainer3.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemContainer3.BackgroundStyle.BorderLeftColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ItemContainer3.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.BackgroundStyle.MarginLeft = 8
        Me.ItemContainer3.BackgroundStyle.PaddingLeft = 8
        Me.ItemContainer3.ItemSpacing = 4
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSaveOptions, Me.ButtonItemLoadOptions, Me.CheckBoxItemSaveOptions})
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        'ButtonItemSaveOptions
        Me.ButtonItemSaveOptions.Image = My.Resources.Resources.SaveOptions
        Me.ButtonItemSaveOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSaveOptions.Name = "ButtonItemSaveOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemSaveOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Save Options", "", "Save the current option settings.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        'ButtonItemLoadOptions
        Me.ButtonItemLoadOptions.Image = My.Resources.Resources.ApplyOptions
        Me.ButtonItemLoadOptions.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemLoadOptions.Name = "ButtonItemLoadOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemLoadOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Load Options", "", "Load the currently saved options.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        'CheckBoxItemSaveOptions
        Me.CheckBoxItemSaveOptions.Checked = True
        Me.CheckBoxItemSaveOptions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxItemSaveOptions.Name = "CheckBoxItemSaveOptions"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxItemSaveOptions, New DevComponents.DotNetBar.SuperTooltipInfo("Save Options on Close", "", "If checked, the current option settings are automatically saved when options are " & _
                    "closed.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxItemSaveOptions.Text = "Save options on close"
        'DockContainerItem1
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Name = "DockContainerItem1"
        Me.DockContainerItem1.Text = "Document Options"
        'DockSite8
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(0, 1038)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite8.TabIndex = 31
        Me.DockSite8.TabStop = False
        'DockSite5
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(0, 0)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 1038)
        Me.DockSite5.TabIndex = 28
        Me.DockSite5.TabStop = False
        'DockSite6
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(1050, 0)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 1038)
        Me.DockSite6.TabIndex = 29
        Me.DockSite6.TabStop = False
        'DockSite7
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(0, 0)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite7.TabIndex = 30
        Me.DockSite7.TabStop = False
        'DockSite3
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite3.Location = New System.Drawing.Point(0, 0)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(1050, 0)
        Me.DockSite3.TabIndex = 26
        Me.DockSite3.TabStop = False
        'DockContainerItem3
        Me.DockContainerItem3.Name = "DockContainerItem3"
        Me.DockContainerItem3.Text = "DockContainerItem3"
        'DockContainerItem2
        Me.DockContainerItem2.Name = "DockContainerItem2"
        Me.DockContainerItem2.Text = "Exercise Sets"
        'SuperTooltip1
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(220, 55)
        'UDocumentView
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelDocumentViewLeftPane)
        Me.Controls.Add(Me.DockSiteOptions)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "UDocumentView"
        Me.Size = New System.Drawing.Size(1050, 1038)
        Me.PanelDocumentViewLeftPane.ResumeLayout(False)
        Me.PanelDocumentViewDocumentBase.ResumeLayout(False)
        CType(Me.PictureBoxDocument, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripDisplay.ResumeLayout(False)
        Me.DockSiteOptions.ResumeLayout(False)
        CType(Me.BarOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarOptions.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
