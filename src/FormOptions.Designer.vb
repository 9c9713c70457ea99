<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOptions))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBoxResetExerciseSets = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CheckBoxResetApplication = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAutoCheck = New System.Windows.Forms.CheckBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ButtonResetSmallImages = New System.Windows.Forms.Button()
        Me.ButtonSmallImages = New System.Windows.Forms.Button()
        Me.TextBoxSmallImages = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ButtonResetNumberWords = New System.Windows.Forms.Button()
        Me.ButtonNumberWords = New System.Windows.Forms.Button()
        Me.TextBoxNumberWords = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonResetCurrency = New System.Windows.Forms.Button()
        Me.ButtonCurrency = New System.Windows.Forms.Button()
        Me.TextBoxCurrency = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonTemplates = New System.Windows.Forms.Button()
        Me.TextBoxTemplates = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ButtonReplaceEpigraphs = New System.Windows.Forms.Button()
        Me.ButtonEpigraphs = New System.Windows.Forms.Button()
        Me.TextBoxEpigraphs = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ButtonClipart = New System.Windows.Forms.Button()
        Me.TextBoxClipart = New System.Windows.Forms.TextBox()
        Me.ButtonDocuments = New System.Windows.Forms.Button()
        Me.TextBoxDocuments = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemFolders = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel7 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx7 = New DevComponents.DotNetBar.PanelEx()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PanelThemePreview1 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelThemePreview2 = New DevComponents.DotNetBar.PanelEx()
        Me.ComboBoxTheme = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PanelBackgroundPic = New DevComponents.DotNetBar.PanelEx()
        Me.PictureBoxBackgroundPreview = New System.Windows.Forms.PictureBox()
        Me.ComboBoxBackground = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemDisplay = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel9 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx9 = New DevComponents.DotNetBar.PanelEx()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.ButtonNumberWordsEdit = New System.Windows.Forms.Button()
        Me.TextBoxNumberWordsFile = New System.Windows.Forms.TextBox()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemNumberWords = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx4 = New DevComponents.DotNetBar.PanelEx()
        Me.ComboBoxBackupInterval = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemReminder = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx3 = New DevComponents.DotNetBar.PanelEx()
        Me.CheckBoxResetMessages = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemResets = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx5 = New DevComponents.DotNetBar.PanelEx()
        Me.LabelAutoSpellCheckNote = New System.Windows.Forms.Label()
        Me.ComboBoxDictionaries = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemSpelling = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx6 = New DevComponents.DotNetBar.PanelEx()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxMultiplicationOf = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonSpanish = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.RadioButtonStandard = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonSlash = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.RadioButtonColon = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.RadioButtonObelus = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.SuperTabItemSymbols = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel8 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PanelEx8 = New DevComponents.DotNetBar.PanelEx()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.CheckBoxDigitGrouping = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemDigitGrouping = New DevComponents.DotNetBar.SuperTabItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelEx1.SuspendLayout()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel7.SuspendLayout()
        Me.PanelEx7.SuspendLayout()
        Me.PanelThemePreview1.SuspendLayout()
        Me.PanelBackgroundPic.SuspendLayout()
        CType(Me.PictureBoxBackgroundPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel9.SuspendLayout()
        Me.PanelEx9.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel3.SuspendLayout()
        Me.PanelEx4.SuspendLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel2.SuspendLayout()
        Me.PanelEx3.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel4.SuspendLayout()
        Me.PanelEx5.SuspendLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel6.SuspendLayout()
        Me.PanelEx6.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuperTabControlPanel8.SuspendLayout()
        Me.PanelEx8.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(54, 178)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(187, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Close all documents prior to reset."
        '
        'CheckBoxResetExerciseSets
        '
        Me.CheckBoxResetExerciseSets.AutoSize = True
        Me.CheckBoxResetExerciseSets.Location = New System.Drawing.Point(23, 147)
        Me.CheckBoxResetExerciseSets.Name = "CheckBoxResetExerciseSets"
        Me.CheckBoxResetExerciseSets.Size = New System.Drawing.Size(413, 19)
        Me.CheckBoxResetExerciseSets.TabIndex = 5
        Me.CheckBoxResetExerciseSets.Text = "Reset all exercise set and design element options to default configuration."
        Me.CheckBoxResetExerciseSets.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(54, 108)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(221, 15)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Application must be restarted after reset."
        '
        'CheckBoxResetApplication
        '
        Me.CheckBoxResetApplication.AutoSize = True
        Me.CheckBoxResetApplication.Location = New System.Drawing.Point(23, 81)
        Me.CheckBoxResetApplication.Name = "CheckBoxResetApplication"
        Me.CheckBoxResetApplication.Size = New System.Drawing.Size(306, 19)
        Me.CheckBoxResetApplication.TabIndex = 1
        Me.CheckBoxResetApplication.Text = "Reset all application options to default configuration."
        Me.CheckBoxResetApplication.UseVisualStyleBackColor = True
        '
        'CheckBoxAutoCheck
        '
        Me.CheckBoxAutoCheck.AutoSize = True
        Me.CheckBoxAutoCheck.Location = New System.Drawing.Point(23, 143)
        Me.CheckBoxAutoCheck.Name = "CheckBoxAutoCheck"
        Me.CheckBoxAutoCheck.Size = New System.Drawing.Size(193, 19)
        Me.CheckBoxAutoCheck.TabIndex = 3
        Me.CheckBoxAutoCheck.Text = "&Auto check spelling as you type"
        Me.CheckBoxAutoCheck.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(545, 415)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(640, 415)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.SuperTabControl1)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(6, 6)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelEx1.Size = New System.Drawing.Size(722, 397)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 2
        '
        'SuperTabControl1
        '
        Me.SuperTabControl1.BackColor = System.Drawing.Color.White
        '
        '
        '
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.MenuBox.Visible = False
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.ControlBox.Visible = False
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel6)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel7)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel5)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel9)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel3)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel2)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel4)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel8)
        Me.SuperTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControl1.FixedTabSize = New System.Drawing.Size(155, 0)
        Me.SuperTabControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperTabControl1.Location = New System.Drawing.Point(1, 1)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = False
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Size = New System.Drawing.Size(720, 395)
        Me.SuperTabControl1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.SuperTabControl1.TabHorizontalSpacing = 10
        Me.SuperTabControl1.TabIndex = 0
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItemDisplay, Me.SuperTabItemFolders, Me.SuperTabItemResets, Me.SuperTabItemReminder, Me.SuperTabItemSpelling, Me.SuperTabItemSymbols, Me.SuperTabItemDigitGrouping, Me.SuperTabItemNumberWords})
        Me.SuperTabControl1.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.VisualStudio2008Dock
        Me.SuperTabControl1.TabVerticalSpacing = 8
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.PanelEx2)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(563, 395)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItemFolders
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx2.Controls.Add(Me.Label25)
        Me.PanelEx2.Controls.Add(Me.ButtonResetSmallImages)
        Me.PanelEx2.Controls.Add(Me.ButtonSmallImages)
        Me.PanelEx2.Controls.Add(Me.TextBoxSmallImages)
        Me.PanelEx2.Controls.Add(Me.Label15)
        Me.PanelEx2.Controls.Add(Me.ButtonResetNumberWords)
        Me.PanelEx2.Controls.Add(Me.ButtonNumberWords)
        Me.PanelEx2.Controls.Add(Me.TextBoxNumberWords)
        Me.PanelEx2.Controls.Add(Me.Label2)
        Me.PanelEx2.Controls.Add(Me.ButtonResetCurrency)
        Me.PanelEx2.Controls.Add(Me.ButtonCurrency)
        Me.PanelEx2.Controls.Add(Me.TextBoxCurrency)
        Me.PanelEx2.Controls.Add(Me.Label1)
        Me.PanelEx2.Controls.Add(Me.ButtonTemplates)
        Me.PanelEx2.Controls.Add(Me.TextBoxTemplates)
        Me.PanelEx2.Controls.Add(Me.Label17)
        Me.PanelEx2.Controls.Add(Me.ButtonReplaceEpigraphs)
        Me.PanelEx2.Controls.Add(Me.ButtonEpigraphs)
        Me.PanelEx2.Controls.Add(Me.TextBoxEpigraphs)
        Me.PanelEx2.Controls.Add(Me.Label16)
        Me.PanelEx2.Controls.Add(Me.Label18)
        Me.PanelEx2.Controls.Add(Me.ButtonClipart)
        Me.PanelEx2.Controls.Add(Me.TextBoxClipart)
        Me.PanelEx2.Controls.Add(Me.ButtonDocuments)
        Me.PanelEx2.Controls.Add(Me.TextBoxDocuments)
        Me.PanelEx2.Controls.Add(Me.Label5)
        Me.PanelEx2.Controls.Add(Me.PictureBox6)
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(563, 395)
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label25.Location = New System.Drawing.Point(22, 340)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 15)
        Me.Label25.TabIndex = 23
        Me.Label25.Text = "Small images:"
        '
        'ButtonResetSmallImages
        '
        Me.ButtonResetSmallImages.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonResetSmallImages.Image = My.Resources.Resources.Refresh16
        Me.ButtonResetSmallImages.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonResetSmallImages.Location = New System.Drawing.Point(522, 356)
        Me.ButtonResetSmallImages.Name = "ButtonResetSmallImages"
        Me.ButtonResetSmallImages.Size = New System.Drawing.Size(26, 26)
        Me.ButtonResetSmallImages.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.ButtonResetSmallImages, "Restore default small image collection.")
        Me.ButtonResetSmallImages.UseVisualStyleBackColor = False
        '
        'ButtonSmallImages
        '
        Me.ButtonSmallImages.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonSmallImages.Image = My.Resources.Resources.Folder_Open
        Me.ButtonSmallImages.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonSmallImages.Location = New System.Drawing.Point(491, 356)
        Me.ButtonSmallImages.Name = "ButtonSmallImages"
        Me.ButtonSmallImages.Size = New System.Drawing.Size(26, 26)
        Me.ButtonSmallImages.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.ButtonSmallImages, "Select small image collections folder.")
        Me.ButtonSmallImages.UseVisualStyleBackColor = False
        '
        'TextBoxSmallImages
        '
        Me.TextBoxSmallImages.Location = New System.Drawing.Point(25, 358)
        Me.TextBoxSmallImages.MaxLength = 1000
        Me.TextBoxSmallImages.Name = "TextBoxSmallImages"
        Me.TextBoxSmallImages.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxSmallImages.TabIndex = 24
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label15.Location = New System.Drawing.Point(22, 296)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 15)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "Number words:"
        '
        'ButtonResetNumberWords
        '
        Me.ButtonResetNumberWords.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonResetNumberWords.Image = My.Resources.Resources.Refresh16
        Me.ButtonResetNumberWords.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonResetNumberWords.Location = New System.Drawing.Point(522, 312)
        Me.ButtonResetNumberWords.Name = "ButtonResetNumberWords"
        Me.ButtonResetNumberWords.Size = New System.Drawing.Size(26, 26)
        Me.ButtonResetNumberWords.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.ButtonResetNumberWords, "Restore default currency collections.")
        Me.ButtonResetNumberWords.UseVisualStyleBackColor = False
        '
        'ButtonNumberWords
        '
        Me.ButtonNumberWords.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonNumberWords.Image = My.Resources.Resources.Folder_Open
        Me.ButtonNumberWords.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonNumberWords.Location = New System.Drawing.Point(491, 312)
        Me.ButtonNumberWords.Name = "ButtonNumberWords"
        Me.ButtonNumberWords.Size = New System.Drawing.Size(26, 26)
        Me.ButtonNumberWords.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.ButtonNumberWords, "Select currency collections folder.")
        Me.ButtonNumberWords.UseVisualStyleBackColor = False
        '
        'TextBoxNumberWords
        '
        Me.TextBoxNumberWords.Location = New System.Drawing.Point(25, 314)
        Me.TextBoxNumberWords.MaxLength = 1000
        Me.TextBoxNumberWords.Name = "TextBoxNumberWords"
        Me.TextBoxNumberWords.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxNumberWords.TabIndex = 20
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(22, 252)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 15)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Currency:"
        '
        'ButtonResetCurrency
        '
        Me.ButtonResetCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonResetCurrency.Image = My.Resources.Resources.Refresh16
        Me.ButtonResetCurrency.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonResetCurrency.Location = New System.Drawing.Point(522, 268)
        Me.ButtonResetCurrency.Name = "ButtonResetCurrency"
        Me.ButtonResetCurrency.Size = New System.Drawing.Size(26, 26)
        Me.ButtonResetCurrency.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.ButtonResetCurrency, "Restore default currency collections.")
        Me.ButtonResetCurrency.UseVisualStyleBackColor = False
        '
        'ButtonCurrency
        '
        Me.ButtonCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCurrency.Image = My.Resources.Resources.Folder_Open
        Me.ButtonCurrency.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonCurrency.Location = New System.Drawing.Point(491, 268)
        Me.ButtonCurrency.Name = "ButtonCurrency"
        Me.ButtonCurrency.Size = New System.Drawing.Size(26, 26)
        Me.ButtonCurrency.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.ButtonCurrency, "Select currency collections folder.")
        Me.ButtonCurrency.UseVisualStyleBackColor = False
        '
        'TextBoxCurrency
        '
        Me.TextBoxCurrency.Location = New System.Drawing.Point(25, 270)
        Me.TextBoxCurrency.MaxLength = 1000
        Me.TextBoxCurrency.Name = "TextBoxCurrency"
        Me.TextBoxCurrency.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxCurrency.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(22, 162)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Templates:"
        '
        'ButtonTemplates
        '
        Me.ButtonTemplates.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonTemplates.Image = My.Resources.Resources.Folder_Open
        Me.ButtonTemplates.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonTemplates.Location = New System.Drawing.Point(491, 179)
        Me.ButtonTemplates.Name = "ButtonTemplates"
        Me.ButtonTemplates.Size = New System.Drawing.Size(26, 26)
        Me.ButtonTemplates.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.ButtonTemplates, "Select templates folder.")
        Me.ButtonTemplates.UseVisualStyleBackColor = False
        '
        'TextBoxTemplates
        '
        Me.TextBoxTemplates.Location = New System.Drawing.Point(25, 180)
        Me.TextBoxTemplates.MaxLength = 1000
        Me.TextBoxTemplates.Name = "TextBoxTemplates"
        Me.TextBoxTemplates.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxTemplates.TabIndex = 9
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label17.Location = New System.Drawing.Point(22, 207)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(62, 15)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "Epigraphs:"
        '
        'ButtonReplaceEpigraphs
        '
        Me.ButtonReplaceEpigraphs.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonReplaceEpigraphs.Image = My.Resources.Resources.Refresh16
        Me.ButtonReplaceEpigraphs.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonReplaceEpigraphs.Location = New System.Drawing.Point(522, 224)
        Me.ButtonReplaceEpigraphs.Name = "ButtonReplaceEpigraphs"
        Me.ButtonReplaceEpigraphs.Size = New System.Drawing.Size(26, 26)
        Me.ButtonReplaceEpigraphs.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.ButtonReplaceEpigraphs, "Restore default epigraph collections.")
        Me.ButtonReplaceEpigraphs.UseVisualStyleBackColor = False
        '
        'ButtonEpigraphs
        '
        Me.ButtonEpigraphs.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonEpigraphs.Image = My.Resources.Resources.Folder_Open
        Me.ButtonEpigraphs.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonEpigraphs.Location = New System.Drawing.Point(491, 224)
        Me.ButtonEpigraphs.Name = "ButtonEpigraphs"
        Me.ButtonEpigraphs.Size = New System.Drawing.Size(26, 26)
        Me.ButtonEpigraphs.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.ButtonEpigraphs, "Select epigraph collections folder.")
        Me.ButtonEpigraphs.UseVisualStyleBackColor = False
        '
        'TextBoxEpigraphs
        '
        Me.TextBoxEpigraphs.Location = New System.Drawing.Point(25, 225)
        Me.TextBoxEpigraphs.MaxLength = 1000
        Me.TextBoxEpigraphs.Name = "TextBoxEpigraphs"
        Me.TextBoxEpigraphs.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxEpigraphs.TabIndex = 12
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label16.Location = New System.Drawing.Point(21, 117)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(45, 15)
        Me.Label16.TabIndex = 5
        Me.Label16.Text = "Clipart:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label18.Location = New System.Drawing.Point(21, 72)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(71, 15)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Documents:"
        '
        'ButtonClipart
        '
        Me.ButtonClipart.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonClipart.Image = My.Resources.Resources.Folder_Open
        Me.ButtonClipart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonClipart.Location = New System.Drawing.Point(491, 133)
        Me.ButtonClipart.Name = "ButtonClipart"
        Me.ButtonClipart.Size = New System.Drawing.Size(26, 26)
        Me.ButtonClipart.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.ButtonClipart, "Select clipart folder.")
        Me.ButtonClipart.UseVisualStyleBackColor = False
        '
        'TextBoxClipart
        '
        Me.TextBoxClipart.Location = New System.Drawing.Point(25, 135)
        Me.TextBoxClipart.MaxLength = 1000
        Me.TextBoxClipart.Name = "TextBoxClipart"
        Me.TextBoxClipart.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxClipart.TabIndex = 6
        '
        'ButtonDocuments
        '
        Me.ButtonDocuments.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonDocuments.Image = My.Resources.Resources.Folder_Open
        Me.ButtonDocuments.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonDocuments.Location = New System.Drawing.Point(491, 88)
        Me.ButtonDocuments.Name = "ButtonDocuments"
        Me.ButtonDocuments.Size = New System.Drawing.Size(26, 26)
        Me.ButtonDocuments.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.ButtonDocuments, "Select documents folder.")
        Me.ButtonDocuments.UseVisualStyleBackColor = False
        '
        'TextBoxDocuments
        '
        Me.TextBoxDocuments.Location = New System.Drawing.Point(25, 90)
        Me.TextBoxDocuments.MaxLength = 1000
        Me.TextBoxDocuments.Name = "TextBoxDocuments"
        Me.TextBoxDocuments.Size = New System.Drawing.Size(460, 23)
        Me.TextBoxDocuments.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(70, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(304, 15)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Select the default folders for documents and collections."
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = My.Resources.Resources.Folder_Edit32
        Me.PictureBox6.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox6.TabIndex = 1
        Me.PictureBox6.TabStop = False
        '
        'SuperTabItemFolders
        '
        Me.SuperTabItemFolders.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItemFolders.GlobalItem = False
        Me.SuperTabItemFolders.Name = "SuperTabItemFolders"
        Me.SuperTabItemFolders.Text = "Folders"
        '
        'SuperTabControlPanel7
        '
        Me.SuperTabControlPanel7.Controls.Add(Me.PanelEx7)
        Me.SuperTabControlPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel7.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel7.Name = "SuperTabControlPanel7"
        Me.SuperTabControlPanel7.Size = New System.Drawing.Size(563, 395)
        Me.SuperTabControlPanel7.TabIndex = 0
        Me.SuperTabControlPanel7.TabItem = Me.SuperTabItemDisplay
        '
        'PanelEx7
        '
        Me.PanelEx7.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx7.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx7.Controls.Add(Me.Label22)
        Me.PanelEx7.Controls.Add(Me.PanelThemePreview1)
        Me.PanelEx7.Controls.Add(Me.ComboBoxTheme)
        Me.PanelEx7.Controls.Add(Me.Label21)
        Me.PanelEx7.Controls.Add(Me.Label20)
        Me.PanelEx7.Controls.Add(Me.PanelBackgroundPic)
        Me.PanelEx7.Controls.Add(Me.ComboBoxBackground)
        Me.PanelEx7.Controls.Add(Me.Label12)
        Me.PanelEx7.Controls.Add(Me.Label19)
        Me.PanelEx7.Controls.Add(Me.PictureBox1)
        Me.PanelEx7.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx7.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx7.Name = "PanelEx7"
        Me.PanelEx7.Size = New System.Drawing.Size(563, 395)
        Me.PanelEx7.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx7.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx7.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx7.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx7.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx7.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx7.Style.GradientAngle = 90
        Me.PanelEx7.TabIndex = 1
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label22.Location = New System.Drawing.Point(20, 217)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(54, 15)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Preview: "
        '
        'PanelThemePreview1
        '
        Me.PanelThemePreview1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelThemePreview1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelThemePreview1.Controls.Add(Me.PanelThemePreview2)
        Me.PanelThemePreview1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelThemePreview1.Location = New System.Drawing.Point(136, 217)
        Me.PanelThemePreview1.Name = "PanelThemePreview1"
        Me.PanelThemePreview1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelThemePreview1.Size = New System.Drawing.Size(338, 55)
        Me.PanelThemePreview1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelThemePreview1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelThemePreview1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelThemePreview1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelThemePreview1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelThemePreview1.Style.GradientAngle = 90
        Me.PanelThemePreview1.TabIndex = 10
        '
        'PanelThemePreview2
        '
        Me.PanelThemePreview2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelThemePreview2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelThemePreview2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelThemePreview2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelThemePreview2.Location = New System.Drawing.Point(1, 1)
        Me.PanelThemePreview2.Name = "PanelThemePreview2"
        Me.PanelThemePreview2.Size = New System.Drawing.Size(77, 53)
        Me.PanelThemePreview2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelThemePreview2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.PanelThemePreview2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelThemePreview2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelThemePreview2.Style.GradientAngle = 90
        Me.PanelThemePreview2.TabIndex = 0
        '
        'ComboBoxTheme
        '
        Me.ComboBoxTheme.DisplayMember = "Text"
        Me.ComboBoxTheme.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTheme.FormattingEnabled = True
        Me.ComboBoxTheme.ItemHeight = 17
        Me.ComboBoxTheme.Location = New System.Drawing.Point(138, 187)
        Me.ComboBoxTheme.Name = "ComboBoxTheme"
        Me.ComboBoxTheme.Size = New System.Drawing.Size(185, 23)
        Me.ComboBoxTheme.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxTheme.TabIndex = 9
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label21.Location = New System.Drawing.Point(20, 190)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 15)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "Theme: "
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label20.Location = New System.Drawing.Point(22, 108)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(54, 15)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Preview: "
        '
        'PanelBackgroundPic
        '
        Me.PanelBackgroundPic.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelBackgroundPic.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelBackgroundPic.Controls.Add(Me.PictureBoxBackgroundPreview)
        Me.PanelBackgroundPic.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelBackgroundPic.Location = New System.Drawing.Point(138, 108)
        Me.PanelBackgroundPic.Name = "PanelBackgroundPic"
        Me.PanelBackgroundPic.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBackgroundPic.Size = New System.Drawing.Size(338, 55)
        Me.PanelBackgroundPic.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelBackgroundPic.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelBackgroundPic.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelBackgroundPic.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelBackgroundPic.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelBackgroundPic.Style.GradientAngle = 90
        Me.PanelBackgroundPic.TabIndex = 6
        '
        'PictureBoxBackgroundPreview
        '
        Me.PictureBoxBackgroundPreview.BackColor = System.Drawing.Color.White
        Me.PictureBoxBackgroundPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxBackgroundPreview.Location = New System.Drawing.Point(1, 1)
        Me.PictureBoxBackgroundPreview.Name = "PictureBoxBackgroundPreview"
        Me.PictureBoxBackgroundPreview.Size = New System.Drawing.Size(336, 53)
        Me.PictureBoxBackgroundPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxBackgroundPreview.TabIndex = 5
        Me.PictureBoxBackgroundPreview.TabStop = False
        '
        'ComboBoxBackground
        '
        Me.ComboBoxBackground.DisplayMember = "Text"
        Me.ComboBoxBackground.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxBackground.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBackground.FormattingEnabled = True
        Me.ComboBoxBackground.ItemHeight = 17
        Me.ComboBoxBackground.Location = New System.Drawing.Point(138, 77)
        Me.ComboBoxBackground.Name = "ComboBoxBackground"
        Me.ComboBoxBackground.Size = New System.Drawing.Size(185, 23)
        Me.ComboBoxBackground.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxBackground.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(20, 81)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 15)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Background: "
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label19.Location = New System.Drawing.Point(70, 29)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(258, 15)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Personalize your copy of Math Resource Studio."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.WindowTheme
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'SuperTabItemDisplay
        '
        Me.SuperTabItemDisplay.AttachedControl = Me.SuperTabControlPanel7
        Me.SuperTabItemDisplay.GlobalItem = False
        Me.SuperTabItemDisplay.Name = "SuperTabItemDisplay"
        Me.SuperTabItemDisplay.Text = "Display"
        '
        'SuperTabControlPanel9
        '
        Me.SuperTabControlPanel9.Controls.Add(Me.PanelEx9)
        Me.SuperTabControlPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel9.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel9.Name = "SuperTabControlPanel9"
        Me.SuperTabControlPanel9.Size = New System.Drawing.Size(563, 395)
        Me.SuperTabControlPanel9.TabIndex = 0
        Me.SuperTabControlPanel9.TabItem = Me.SuperTabItemNumberWords
        '
        'PanelEx9
        '
        Me.PanelEx9.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx9.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx9.Controls.Add(Me.Label24)
        Me.PanelEx9.Controls.Add(Me.ButtonNumberWordsEdit)
        Me.PanelEx9.Controls.Add(Me.TextBoxNumberWordsFile)
        Me.PanelEx9.Controls.Add(Me.LabelX2)
        Me.PanelEx9.Controls.Add(Me.Label23)
        Me.PanelEx9.Controls.Add(Me.PictureBox3)
        Me.PanelEx9.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx9.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx9.Name = "PanelEx9"
        Me.PanelEx9.Size = New System.Drawing.Size(563, 395)
        Me.PanelEx9.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx9.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx9.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx9.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx9.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx9.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx9.Style.GradientAngle = 90
        Me.PanelEx9.TabIndex = 1
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label24.Location = New System.Drawing.Point(20, 81)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(108, 15)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "Number words file:"
        '
        'ButtonNumberWordsEdit
        '
        Me.ButtonNumberWordsEdit.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonNumberWordsEdit.Image = My.Resources.Resources.dbTable_Edit16
        Me.ButtonNumberWordsEdit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonNumberWordsEdit.Location = New System.Drawing.Point(472, 97)
        Me.ButtonNumberWordsEdit.Name = "ButtonNumberWordsEdit"
        Me.ButtonNumberWordsEdit.Size = New System.Drawing.Size(26, 26)
        Me.ButtonNumberWordsEdit.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.ButtonNumberWordsEdit, "Edit number words.")
        Me.ButtonNumberWordsEdit.UseVisualStyleBackColor = False
        '
        'TextBoxNumberWordsFile
        '
        Me.TextBoxNumberWordsFile.BackColor = System.Drawing.Color.White
        Me.TextBoxNumberWordsFile.Location = New System.Drawing.Point(24, 99)
        Me.TextBoxNumberWordsFile.MaxLength = 300
        Me.TextBoxNumberWordsFile.Name = "TextBoxNumberWordsFile"
        Me.TextBoxNumberWordsFile.ReadOnly = True
        Me.TextBoxNumberWordsFile.Size = New System.Drawing.Size(442, 23)
        Me.TextBoxNumberWordsFile.TabIndex = 11
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(23, 160)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(472, 113)
        Me.LabelX2.TabIndex = 8
        Me.LabelX2.Text = resources.GetString("LabelX2.Text")
        Me.LabelX2.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.LabelX2.WordWrap = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(70, 29)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(317, 15)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Select a number word set for languages other than English."
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.numberwords
        Me.PictureBox3.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'SuperTabItemNumberWords
        '
        Me.SuperTabItemNumberWords.AttachedControl = Me.SuperTabControlPanel9
        Me.SuperTabItemNumberWords.GlobalItem = False
        Me.SuperTabItemNumberWords.Name = "SuperTabItemNumberWords"
        Me.SuperTabItemNumberWords.Text = "Number Words"
        '
        'SuperTabControlPanel5
        '
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(563, 395)
        Me.SuperTabControlPanel5.TabIndex = 0
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Controls.Add(Me.PanelEx4)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(563, 354)
        Me.SuperTabControlPanel3.TabIndex = 3
        Me.SuperTabControlPanel3.TabItem = Me.SuperTabItemReminder
        '
        'PanelEx4
        '
        Me.PanelEx4.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx4.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx4.Controls.Add(Me.ComboBoxBackupInterval)
        Me.PanelEx4.Controls.Add(Me.Label8)
        Me.PanelEx4.Controls.Add(Me.Label9)
        Me.PanelEx4.Controls.Add(Me.PictureBox8)
        Me.PanelEx4.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx4.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx4.Name = "PanelEx4"
        Me.PanelEx4.Size = New System.Drawing.Size(563, 354)
        Me.PanelEx4.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx4.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx4.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx4.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx4.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx4.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx4.Style.GradientAngle = 90
        Me.PanelEx4.TabIndex = 0
        '
        'ComboBoxBackupInterval
        '
        Me.ComboBoxBackupInterval.DisplayMember = "Text"
        Me.ComboBoxBackupInterval.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxBackupInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBackupInterval.FormattingEnabled = True
        Me.ComboBoxBackupInterval.ItemHeight = 17
        Me.ComboBoxBackupInterval.Location = New System.Drawing.Point(24, 102)
        Me.ComboBoxBackupInterval.Name = "ComboBoxBackupInterval"
        Me.ComboBoxBackupInterval.Size = New System.Drawing.Size(131, 23)
        Me.ComboBoxBackupInterval.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxBackupInterval.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(20, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(106, 15)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Reminder interval: "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(70, 29)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(261, 15)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Set the interval for the save document reminder."
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = My.Resources.Resources.Clock
        Me.PictureBox8.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox8.TabIndex = 3
        Me.PictureBox8.TabStop = False
        '
        'SuperTabItemReminder
        '
        Me.SuperTabItemReminder.AttachedControl = Me.SuperTabControlPanel3
        Me.SuperTabItemReminder.GlobalItem = False
        Me.SuperTabItemReminder.Name = "SuperTabItemReminder"
        Me.SuperTabItemReminder.Text = "Reminder"
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Controls.Add(Me.PanelEx3)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(563, 325)
        Me.SuperTabControlPanel2.TabIndex = 2
        Me.SuperTabControlPanel2.TabItem = Me.SuperTabItemResets
        '
        'PanelEx3
        '
        Me.PanelEx3.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx3.Controls.Add(Me.CheckBoxResetMessages)
        Me.PanelEx3.Controls.Add(Me.Label3)
        Me.PanelEx3.Controls.Add(Me.Label7)
        Me.PanelEx3.Controls.Add(Me.CheckBoxResetExerciseSets)
        Me.PanelEx3.Controls.Add(Me.PictureBox7)
        Me.PanelEx3.Controls.Add(Me.Label11)
        Me.PanelEx3.Controls.Add(Me.CheckBoxResetApplication)
        Me.PanelEx3.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx3.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Size = New System.Drawing.Size(563, 325)
        Me.PanelEx3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx3.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx3.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx3.Style.GradientAngle = 90
        Me.PanelEx3.TabIndex = 0
        '
        'CheckBoxResetMessages
        '
        Me.CheckBoxResetMessages.AutoSize = True
        Me.CheckBoxResetMessages.Location = New System.Drawing.Point(23, 221)
        Me.CheckBoxResetMessages.Name = "CheckBoxResetMessages"
        Me.CheckBoxResetMessages.Size = New System.Drawing.Size(230, 19)
        Me.CheckBoxResetMessages.TabIndex = 2
        Me.CheckBoxResetMessages.Text = "Reset all popup information messages."
        Me.CheckBoxResetMessages.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(70, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 15)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Reset to default settings."
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = My.Resources.Resources.Reset
        Me.PictureBox7.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox7.TabIndex = 2
        Me.PictureBox7.TabStop = False
        '
        'SuperTabItemResets
        '
        Me.SuperTabItemResets.AttachedControl = Me.SuperTabControlPanel2
        Me.SuperTabItemResets.GlobalItem = False
        Me.SuperTabItemResets.Name = "SuperTabItemResets"
        Me.SuperTabItemResets.Text = "Resets"
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.Controls.Add(Me.PanelEx5)
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(563, 325)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.SuperTabItemSpelling
        '
        'PanelEx5
        '
        Me.PanelEx5.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx5.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx5.Controls.Add(Me.LabelAutoSpellCheckNote)
        Me.PanelEx5.Controls.Add(Me.ComboBoxDictionaries)
        Me.PanelEx5.Controls.Add(Me.CheckBoxAutoCheck)
        Me.PanelEx5.Controls.Add(Me.Label10)
        Me.PanelEx5.Controls.Add(Me.Label13)
        Me.PanelEx5.Controls.Add(Me.PictureBox9)
        Me.PanelEx5.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx5.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx5.Name = "PanelEx5"
        Me.PanelEx5.Size = New System.Drawing.Size(563, 325)
        Me.PanelEx5.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx5.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx5.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx5.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx5.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx5.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx5.Style.GradientAngle = 90
        Me.PanelEx5.TabIndex = 0
        '
        'LabelAutoSpellCheckNote
        '
        Me.LabelAutoSpellCheckNote.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelAutoSpellCheckNote.Location = New System.Drawing.Point(39, 181)
        Me.LabelAutoSpellCheckNote.Name = "LabelAutoSpellCheckNote"
        Me.LabelAutoSpellCheckNote.Size = New System.Drawing.Size(421, 82)
        Me.LabelAutoSpellCheckNote.TabIndex = 2
        Me.LabelAutoSpellCheckNote.Text = "Note: Auto spell check is incompatible with IME for input of Asian language chara" &
    "cters. Leave unchecked for IME."
        '
        'ComboBoxDictionaries
        '
        Me.ComboBoxDictionaries.DisplayMember = "Text"
        Me.ComboBoxDictionaries.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxDictionaries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDictionaries.FormattingEnabled = True
        Me.ComboBoxDictionaries.ItemHeight = 17
        Me.ComboBoxDictionaries.Location = New System.Drawing.Point(24, 102)
        Me.ComboBoxDictionaries.Name = "ComboBoxDictionaries"
        Me.ComboBoxDictionaries.Size = New System.Drawing.Size(280, 23)
        Me.ComboBoxDictionaries.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxDictionaries.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(20, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(116, 15)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Dictionary language:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(70, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(182, 15)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Set options for checking spelling."
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = My.Resources.Resources.Spell_Check
        Me.PictureBox9.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox9.TabIndex = 3
        Me.PictureBox9.TabStop = False
        '
        'SuperTabItemSpelling
        '
        Me.SuperTabItemSpelling.AttachedControl = Me.SuperTabControlPanel4
        Me.SuperTabItemSpelling.GlobalItem = False
        Me.SuperTabItemSpelling.Name = "SuperTabItemSpelling"
        Me.SuperTabItemSpelling.Text = "Spelling"
        '
        'SuperTabControlPanel6
        '
        Me.SuperTabControlPanel6.Controls.Add(Me.PanelEx6)
        Me.SuperTabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel6.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        Me.SuperTabControlPanel6.Size = New System.Drawing.Size(563, 395)
        Me.SuperTabControlPanel6.TabIndex = 0
        Me.SuperTabControlPanel6.TabItem = Me.SuperTabItemSymbols
        '
        'PanelEx6
        '
        Me.PanelEx6.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx6.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx6.Controls.Add(Me.Label6)
        Me.PanelEx6.Controls.Add(Me.PictureBox4)
        Me.PanelEx6.Controls.Add(Me.GroupBox3)
        Me.PanelEx6.Controls.Add(Me.GroupBox2)
        Me.PanelEx6.Controls.Add(Me.GroupBox1)
        Me.PanelEx6.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx6.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx6.Name = "PanelEx6"
        Me.PanelEx6.Size = New System.Drawing.Size(563, 395)
        Me.PanelEx6.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx6.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx6.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx6.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx6.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx6.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx6.Style.GradientAngle = 90
        Me.PanelEx6.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(70, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 15)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Set alternate operation symbols."
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.Symbol_Insert
        Me.PictureBox4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox4.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 33
        Me.PictureBox4.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.TextBoxMultiplicationOf)
        Me.GroupBox3.Location = New System.Drawing.Point(220, 69)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(177, 100)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Multiplication"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(20, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(147, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Alternate for of:  10% of 88"
        '
        'TextBoxMultiplicationOf
        '
        Me.TextBoxMultiplicationOf.Location = New System.Drawing.Point(23, 39)
        Me.TextBoxMultiplicationOf.MaxLength = 10
        Me.TextBoxMultiplicationOf.Name = "TextBoxMultiplicationOf"
        Me.TextBoxMultiplicationOf.Size = New System.Drawing.Size(126, 23)
        Me.TextBoxMultiplicationOf.TabIndex = 1
        Me.TextBoxMultiplicationOf.Text = "of"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonSpanish)
        Me.GroupBox2.Controls.Add(Me.RadioButtonStandard)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(183, 83)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Division vertical"
        '
        'RadioButtonSpanish
        '
        '
        '
        '
        Me.RadioButtonSpanish.BackgroundStyle.BackgroundImage = My.Resources.Resources.division_european
        Me.RadioButtonSpanish.BackgroundStyle.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.TopLeft
        Me.RadioButtonSpanish.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RadioButtonSpanish.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.RadioButtonSpanish.Location = New System.Drawing.Point(17, 49)
        Me.RadioButtonSpanish.Name = "RadioButtonSpanish"
        Me.RadioButtonSpanish.Size = New System.Drawing.Size(100, 23)
        Me.RadioButtonSpanish.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.RadioButtonSpanish.TabIndex = 1
        '
        'RadioButtonStandard
        '
        '
        '
        '
        Me.RadioButtonStandard.BackgroundStyle.BackgroundImage = My.Resources.Resources.division_standard
        Me.RadioButtonStandard.BackgroundStyle.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.TopLeft
        Me.RadioButtonStandard.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RadioButtonStandard.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.RadioButtonStandard.Checked = True
        Me.RadioButtonStandard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RadioButtonStandard.CheckValue = "Y"
        Me.RadioButtonStandard.Location = New System.Drawing.Point(17, 23)
        Me.RadioButtonStandard.Name = "RadioButtonStandard"
        Me.RadioButtonStandard.Size = New System.Drawing.Size(100, 23)
        Me.RadioButtonStandard.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.RadioButtonStandard.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonSlash)
        Me.GroupBox1.Controls.Add(Me.RadioButtonColon)
        Me.GroupBox1.Controls.Add(Me.RadioButtonObelus)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 69)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(183, 101)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Division horizontal"
        '
        'RadioButtonSlash
        '
        '
        '
        '
        Me.RadioButtonSlash.BackgroundStyle.BackgroundImage = My.Resources.Resources.slash_division
        Me.RadioButtonSlash.BackgroundStyle.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.TopLeft
        Me.RadioButtonSlash.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RadioButtonSlash.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.RadioButtonSlash.Location = New System.Drawing.Point(17, 72)
        Me.RadioButtonSlash.Name = "RadioButtonSlash"
        Me.RadioButtonSlash.Size = New System.Drawing.Size(100, 23)
        Me.RadioButtonSlash.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.RadioButtonSlash.TabIndex = 2
        '
        'RadioButtonColon
        '
        '
        '
        '
        Me.RadioButtonColon.BackgroundStyle.BackgroundImage = My.Resources.Resources.colon_division
        Me.RadioButtonColon.BackgroundStyle.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.TopLeft
        Me.RadioButtonColon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RadioButtonColon.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.RadioButtonColon.Location = New System.Drawing.Point(17, 46)
        Me.RadioButtonColon.Name = "RadioButtonColon"
        Me.RadioButtonColon.Size = New System.Drawing.Size(100, 23)
        Me.RadioButtonColon.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.RadioButtonColon.TabIndex = 1
        '
        'RadioButtonObelus
        '
        '
        '
        '
        Me.RadioButtonObelus.BackgroundStyle.BackgroundImage = My.Resources.Resources.division
        Me.RadioButtonObelus.BackgroundStyle.BackgroundImagePosition = DevComponents.DotNetBar.eStyleBackgroundImage.TopLeft
        Me.RadioButtonObelus.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RadioButtonObelus.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.RadioButtonObelus.Checked = True
        Me.RadioButtonObelus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RadioButtonObelus.CheckValue = "Y"
        Me.RadioButtonObelus.Location = New System.Drawing.Point(17, 19)
        Me.RadioButtonObelus.Name = "RadioButtonObelus"
        Me.RadioButtonObelus.Size = New System.Drawing.Size(100, 23)
        Me.RadioButtonObelus.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.RadioButtonObelus.TabIndex = 0
        '
        'SuperTabItemSymbols
        '
        Me.SuperTabItemSymbols.AttachedControl = Me.SuperTabControlPanel6
        Me.SuperTabItemSymbols.GlobalItem = False
        Me.SuperTabItemSymbols.Name = "SuperTabItemSymbols"
        Me.SuperTabItemSymbols.Text = "Alternate Symbols"
        '
        'SuperTabControlPanel8
        '
        Me.SuperTabControlPanel8.Controls.Add(Me.PanelEx8)
        Me.SuperTabControlPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel8.Location = New System.Drawing.Point(157, 0)
        Me.SuperTabControlPanel8.Name = "SuperTabControlPanel8"
        Me.SuperTabControlPanel8.Size = New System.Drawing.Size(563, 325)
        Me.SuperTabControlPanel8.TabIndex = 0
        Me.SuperTabControlPanel8.TabItem = Me.SuperTabItemDigitGrouping
        '
        'PanelEx8
        '
        Me.PanelEx8.CanvasColor = System.Drawing.Color.Empty
        Me.PanelEx8.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx8.Controls.Add(Me.LabelX1)
        Me.PanelEx8.Controls.Add(Me.CheckBoxDigitGrouping)
        Me.PanelEx8.Controls.Add(Me.Label14)
        Me.PanelEx8.Controls.Add(Me.PictureBox2)
        Me.PanelEx8.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx8.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx8.Name = "PanelEx8"
        Me.PanelEx8.Size = New System.Drawing.Size(563, 325)
        Me.PanelEx8.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx8.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx8.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx8.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx8.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.PanelEx8.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx8.Style.GradientAngle = 90
        Me.PanelEx8.TabIndex = 1
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(23, 127)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(461, 88)
        Me.LabelX1.TabIndex = 6
        Me.LabelX1.Text = resources.GetString("LabelX1.Text")
        Me.LabelX1.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.LabelX1.WordWrap = True
        '
        'CheckBoxDigitGrouping
        '
        Me.CheckBoxDigitGrouping.AutoSize = True
        Me.CheckBoxDigitGrouping.Checked = True
        Me.CheckBoxDigitGrouping.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDigitGrouping.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBoxDigitGrouping.Location = New System.Drawing.Point(23, 81)
        Me.CheckBoxDigitGrouping.Name = "CheckBoxDigitGrouping"
        Me.CheckBoxDigitGrouping.Size = New System.Drawing.Size(127, 19)
        Me.CheckBoxDigitGrouping.TabIndex = 4
        Me.CheckBoxDigitGrouping.Text = "Use digit grouping."
        Me.CheckBoxDigitGrouping.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(70, 29)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(205, 15)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Set the default system digit grouping."
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.digitgrouping
        Me.PictureBox2.Location = New System.Drawing.Point(23, 17)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'SuperTabItemDigitGrouping
        '
        Me.SuperTabItemDigitGrouping.AttachedControl = Me.SuperTabControlPanel8
        Me.SuperTabItemDigitGrouping.GlobalItem = False
        Me.SuperTabItemDigitGrouping.Name = "SuperTabItemDigitGrouping"
        Me.SuperTabItemDigitGrouping.Text = "Digit Grouping"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.ReshowDelay = 50
        '
        'FormOptions
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(734, 453)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormOptions"
        Me.Padding = New System.Windows.Forms.Padding(6, 6, 6, 50)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Math Resource Studio Options"
        Me.PanelEx1.ResumeLayout(False)
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.PanelEx2.ResumeLayout(False)
        Me.PanelEx2.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel7.ResumeLayout(False)
        Me.PanelEx7.ResumeLayout(False)
        Me.PanelEx7.PerformLayout()
        Me.PanelThemePreview1.ResumeLayout(False)
        Me.PanelBackgroundPic.ResumeLayout(False)
        CType(Me.PictureBoxBackgroundPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel9.ResumeLayout(False)
        Me.PanelEx9.ResumeLayout(False)
        Me.PanelEx9.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel3.ResumeLayout(False)
        Me.PanelEx4.ResumeLayout(False)
        Me.PanelEx4.PerformLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel2.ResumeLayout(False)
        Me.PanelEx3.ResumeLayout(False)
        Me.PanelEx3.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel4.ResumeLayout(False)
        Me.PanelEx5.ResumeLayout(False)
        Me.PanelEx5.PerformLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel6.ResumeLayout(False)
        Me.PanelEx6.ResumeLayout(False)
        Me.PanelEx6.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SuperTabControlPanel8.ResumeLayout(False)
        Me.PanelEx8.ResumeLayout(False)
        Me.PanelEx8.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOk As Windows.Forms.Button
    Friend WithEvents ButtonCancel As Windows.Forms.Button
    Friend WithEvents CheckBoxResetExerciseSets As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxResetApplication As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAutoCheck As Windows.Forms.CheckBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents SuperTabControl1 As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents PictureBox6 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemFolders As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel4 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx5 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents Label13 As Windows.Forms.Label
    Friend WithEvents PictureBox9 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemSpelling As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx4 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents PictureBox8 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemReminder As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx3 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents PictureBox7 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemResets As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel5 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents Label16 As Windows.Forms.Label
    Friend WithEvents Label18 As Windows.Forms.Label
    Friend WithEvents ButtonClipart As Windows.Forms.Button
    Friend WithEvents TextBoxClipart As Windows.Forms.TextBox
    Friend WithEvents ButtonDocuments As Windows.Forms.Button
    Friend WithEvents TextBoxDocuments As Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As Windows.Forms.ToolTip
    Friend WithEvents SuperTabControlPanel7 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx7 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents Label19 As Windows.Forms.Label
    Friend WithEvents PictureBox1 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemDisplay As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents ComboBoxBackground As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboBoxBackupInterval As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboBoxDictionaries As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents PictureBoxBackgroundPreview As Windows.Forms.PictureBox
    Friend WithEvents Label20 As Windows.Forms.Label
    Friend WithEvents PanelBackgroundPic As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ComboBoxTheme As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label21 As Windows.Forms.Label
    Friend WithEvents Label22 As Windows.Forms.Label
    Friend WithEvents PanelThemePreview1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelThemePreview2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelAutoSpellCheckNote As Windows.Forms.Label
    Friend WithEvents CheckBoxResetMessages As Windows.Forms.CheckBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents ButtonTemplates As Windows.Forms.Button
    Friend WithEvents TextBoxTemplates As Windows.Forms.TextBox
    Friend WithEvents Label17 As Windows.Forms.Label
    Friend WithEvents ButtonReplaceEpigraphs As Windows.Forms.Button
    Friend WithEvents ButtonEpigraphs As Windows.Forms.Button
    Friend WithEvents TextBoxEpigraphs As Windows.Forms.TextBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents ButtonResetCurrency As Windows.Forms.Button
    Friend WithEvents ButtonCurrency As Windows.Forms.Button
    Friend WithEvents TextBoxCurrency As Windows.Forms.TextBox
    Friend WithEvents SuperTabControlPanel6 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx6 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PictureBox4 As Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As Windows.Forms.GroupBox
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents TextBoxMultiplicationOf As Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents SuperTabItemSymbols As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents RadioButtonObelus As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents RadioButtonSlash As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents RadioButtonColon As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents RadioButtonSpanish As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents RadioButtonStandard As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SuperTabControlPanel8 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx8 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label14 As Windows.Forms.Label
    Friend WithEvents PictureBox2 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemDigitGrouping As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents CheckBoxDigitGrouping As Windows.Forms.CheckBox
    Friend WithEvents SuperTabControlPanel9 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents PanelEx9 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label23 As Windows.Forms.Label
    Friend WithEvents PictureBox3 As Windows.Forms.PictureBox
    Friend WithEvents SuperTabItemNumberWords As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents Label24 As Windows.Forms.Label
    Friend WithEvents ButtonNumberWordsEdit As Windows.Forms.Button
    Friend WithEvents TextBoxNumberWordsFile As Windows.Forms.TextBox
    Friend WithEvents Label15 As Windows.Forms.Label
    Friend WithEvents ButtonResetNumberWords As Windows.Forms.Button
    Friend WithEvents ButtonNumberWords As Windows.Forms.Button
    Friend WithEvents TextBoxNumberWords As Windows.Forms.TextBox
    Friend WithEvents Label25 As Windows.Forms.Label
    Friend WithEvents ButtonResetSmallImages As Windows.Forms.Button
    Friend WithEvents ButtonSmallImages As Windows.Forms.Button
    Friend WithEvents TextBoxSmallImages As Windows.Forms.TextBox
End Class
