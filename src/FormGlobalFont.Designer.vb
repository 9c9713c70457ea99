<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGlobalFont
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGlobalFont))
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.PanelPreview = New DevComponents.DotNetBar.PanelEx()
        Me.LabelSampleText = New DevComponents.DotNetBar.LabelX()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuperGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.ColumnElement = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.ColumnFont = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.LabelIntroTitle = New DevComponents.DotNetBar.LabelX()
        Me.PanelFont = New DevComponents.DotNetBar.PanelEx()
        Me.CheckBoxApplyAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelTableSize = New DevComponents.DotNetBar.PanelEx()
        Me.ComboBoxExSizes = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PanelTableStyle = New DevComponents.DotNetBar.PanelEx()
        Me.ComboBoxExStyles = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PanelTableFont = New DevComponents.DotNetBar.PanelEx()
        Me.ComboBoxExFont = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelFooter = New DevComponents.DotNetBar.PanelEx()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.PanelPreview.SuspendLayout()
        Me.PanelFont.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelTableSize.SuspendLayout()
        Me.PanelTableStyle.SuspendLayout()
        Me.PanelTableFont.SuspendLayout()
        Me.PanelFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ButtonOk.Location = New System.Drawing.Point(489, 12)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 7
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ButtonCancel.Location = New System.Drawing.Point(582, 12)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'PanelPreview
        '
        Me.PanelPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelPreview.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelPreview.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelPreview.Controls.Add(Me.LabelSampleText)
        Me.PanelPreview.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelPreview.Location = New System.Drawing.Point(74, 80)
        Me.PanelPreview.Name = "PanelPreview"
        Me.PanelPreview.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelPreview.Size = New System.Drawing.Size(587, 69)
        Me.PanelPreview.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelPreview.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelPreview.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelPreview.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelPreview.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelPreview.Style.GradientAngle = 90
        Me.PanelPreview.TabIndex = 10
        Me.PanelPreview.Text = "PanelEx1"
        '
        'LabelSampleText
        '
        Me.LabelSampleText.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.LabelSampleText.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.LabelSampleText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelSampleText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelSampleText.Location = New System.Drawing.Point(1, 1)
        Me.LabelSampleText.Name = "LabelSampleText"
        Me.LabelSampleText.Size = New System.Drawing.Size(585, 67)
        Me.LabelSampleText.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.LabelSampleText.TabIndex = 0
        Me.LabelSampleText.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(10, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 15)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Preview:"
        '
        'SuperGridControl1
        '
        Me.SuperGridControl1.BackColor = System.Drawing.Color.White
        Me.SuperGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.SuperGridControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperGridControl1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperGridControl1.Location = New System.Drawing.Point(6, 186)
        Me.SuperGridControl1.Name = "SuperGridControl1"
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.ColumnElement)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.ColumnFont)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.SuperGridControl1.PrimaryGrid.InitialSelection = DevComponents.DotNetBar.SuperGrid.RelativeSelection.ColumnLast
        Me.SuperGridControl1.PrimaryGrid.SelectionGranularity = DevComponents.DotNetBar.SuperGrid.SelectionGranularity.Row
        Me.SuperGridControl1.PrimaryGrid.ShowRowDirtyMarker = False
        Me.SuperGridControl1.PrimaryGrid.WhitespaceClickBehavior = DevComponents.DotNetBar.SuperGrid.WhitespaceClickBehavior.None
        Me.SuperGridControl1.Size = New System.Drawing.Size(672, 327)
        Me.SuperGridControl1.TabIndex = 2
        Me.SuperGridControl1.TabStop = False
        Me.SuperGridControl1.Text = "SuperGridControl1"
        '
        'ColumnElement
        '
        Me.ColumnElement.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.ColumnElement.HeaderText = "Element"
        Me.ColumnElement.Name = "ColumnElement"
        Me.ColumnElement.Width = 200
        '
        'ColumnFont
        '
        Me.ColumnFont.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.ColumnFont.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.ColumnFont.HeaderText = "Font"
        Me.ColumnFont.Name = "ColumnFont"
        '
        'GridColumn1
        '
        Me.GridColumn1.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridCheckBoxXEditControl)
        Me.GridColumn1.EnableFiltering = DevComponents.DotNetBar.SuperGrid.Style.Tbool.True
        Me.GridColumn1.HeaderText = "Apply"
        Me.GridColumn1.Name = "ColumnApply"
        Me.GridColumn1.ToolTip = "Check to apply font to element."
        '
        'LabelIntroTitle
        '
        Me.LabelIntroTitle.AutoSize = True
        '
        '
        '
        Me.LabelIntroTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelIntroTitle.Image = My.Resources.Resources.info14
        Me.LabelIntroTitle.ImagePosition = DevComponents.DotNetBar.eImagePosition.Left
        Me.LabelIntroTitle.ImageTextSpacing = 6
        Me.LabelIntroTitle.Location = New System.Drawing.Point(9, 3)
        Me.LabelIntroTitle.Name = "LabelIntroTitle"
        Me.LabelIntroTitle.Size = New System.Drawing.Size(180, 22)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelIntroTitle, New DevComponents.DotNetBar.SuperTooltipInfo("Make Element Font Changes", "", resources.GetString("LabelIntroTitle.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelIntroTitle.TabIndex = 0
        Me.LabelIntroTitle.Text = "Make Element Font Changes"
        Me.LabelIntroTitle.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'PanelFont
        '
        Me.PanelFont.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelFont.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelFont.Controls.Add(Me.CheckBoxApplyAll)
        Me.PanelFont.Controls.Add(Me.LabelIntroTitle)
        Me.PanelFont.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelFont.Controls.Add(Me.PanelPreview)
        Me.PanelFont.Controls.Add(Me.Label8)
        Me.PanelFont.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelFont.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelFont.Location = New System.Drawing.Point(6, 6)
        Me.PanelFont.Name = "PanelFont"
        Me.PanelFont.Size = New System.Drawing.Size(672, 180)
        Me.PanelFont.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelFont.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelFont.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelFont.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelFont.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelFont.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.PanelFont.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelFont.Style.GradientAngle = 90
        Me.PanelFont.TabIndex = 1
        '
        'CheckBoxApplyAll
        '
        Me.CheckBoxApplyAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxApplyAll.AutoSize = True
        '
        '
        '
        Me.CheckBoxApplyAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxApplyAll.CheckBoxPosition = DevComponents.DotNetBar.eCheckBoxPosition.Right
        Me.CheckBoxApplyAll.Location = New System.Drawing.Point(559, 159)
        Me.CheckBoxApplyAll.Name = "CheckBoxApplyAll"
        Me.CheckBoxApplyAll.Size = New System.Drawing.Size(68, 18)
        Me.CheckBoxApplyAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.CheckBoxApplyAll.TabIndex = 12
        Me.CheckBoxApplyAll.Text = "Apply all"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PanelTableSize, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelTableStyle, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelTableFont, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 39)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(657, 30)
        Me.TableLayoutPanel1.TabIndex = 11
        Me.TableLayoutPanel1.TabStop = True
        '
        'PanelTableSize
        '
        Me.PanelTableSize.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelTableSize.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelTableSize.Controls.Add(Me.ComboBoxExSizes)
        Me.PanelTableSize.Controls.Add(Me.Label3)
        Me.PanelTableSize.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelTableSize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTableSize.Location = New System.Drawing.Point(528, 3)
        Me.PanelTableSize.Name = "PanelTableSize"
        Me.PanelTableSize.Size = New System.Drawing.Size(126, 24)
        Me.PanelTableSize.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelTableSize.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelTableSize.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelTableSize.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelTableSize.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelTableSize.Style.GradientAngle = 90
        Me.PanelTableSize.TabIndex = 5
        '
        'ComboBoxExSizes
        '
        Me.ComboBoxExSizes.DisplayMember = "Text"
        Me.ComboBoxExSizes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxExSizes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExSizes.FormattingEnabled = True
        Me.ComboBoxExSizes.ItemHeight = 17
        Me.ComboBoxExSizes.Location = New System.Drawing.Point(37, 0)
        Me.ComboBoxExSizes.MaxLength = 2
        Me.ComboBoxExSizes.Name = "ComboBoxExSizes"
        Me.ComboBoxExSizes.Size = New System.Drawing.Size(89, 23)
        Me.ComboBoxExSizes.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ComboBoxExSizes.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Size:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelTableStyle
        '
        Me.PanelTableStyle.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelTableStyle.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelTableStyle.Controls.Add(Me.ComboBoxExStyles)
        Me.PanelTableStyle.Controls.Add(Me.Label4)
        Me.PanelTableStyle.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelTableStyle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTableStyle.Location = New System.Drawing.Point(331, 3)
        Me.PanelTableStyle.Name = "PanelTableStyle"
        Me.PanelTableStyle.Size = New System.Drawing.Size(191, 24)
        Me.PanelTableStyle.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelTableStyle.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelTableStyle.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelTableStyle.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelTableStyle.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelTableStyle.Style.GradientAngle = 90
        Me.PanelTableStyle.TabIndex = 3
        '
        'ComboBoxExStyles
        '
        Me.ComboBoxExStyles.DisplayMember = "Text"
        Me.ComboBoxExStyles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxExStyles.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExStyles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExStyles.FormattingEnabled = True
        Me.ComboBoxExStyles.ItemHeight = 17
        Me.ComboBoxExStyles.Location = New System.Drawing.Point(40, 0)
        Me.ComboBoxExStyles.Name = "ComboBoxExStyles"
        Me.ComboBoxExStyles.Size = New System.Drawing.Size(151, 23)
        Me.ComboBoxExStyles.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ComboBoxExStyles.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 24)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Style:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelTableFont
        '
        Me.PanelTableFont.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelTableFont.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelTableFont.Controls.Add(Me.ComboBoxExFont)
        Me.PanelTableFont.Controls.Add(Me.Label5)
        Me.PanelTableFont.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelTableFont.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTableFont.Location = New System.Drawing.Point(3, 3)
        Me.PanelTableFont.Name = "PanelTableFont"
        Me.PanelTableFont.Size = New System.Drawing.Size(322, 24)
        Me.PanelTableFont.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelTableFont.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelTableFont.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelTableFont.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelTableFont.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelTableFont.Style.GradientAngle = 90
        Me.PanelTableFont.TabIndex = 1
        '
        'ComboBoxExFont
        '
        Me.ComboBoxExFont.DisplayMember = "Text"
        Me.ComboBoxExFont.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxExFont.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ComboBoxExFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExFont.FormattingEnabled = True
        Me.ComboBoxExFont.IntegralHeight = False
        Me.ComboBoxExFont.ItemHeight = 17
        Me.ComboBoxExFont.Location = New System.Drawing.Point(64, 0)
        Me.ComboBoxExFont.MaxDropDownItems = 12
        Me.ComboBoxExFont.Name = "ComboBoxExFont"
        Me.ComboBoxExFont.Size = New System.Drawing.Size(258, 23)
        Me.ComboBoxExFont.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ComboBoxExFont.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 24)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Font:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelFooter
        '
        Me.PanelFooter.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelFooter.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelFooter.Controls.Add(Me.ButtonCancel)
        Me.PanelFooter.Controls.Add(Me.ButtonOk)
        Me.PanelFooter.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFooter.Location = New System.Drawing.Point(6, 513)
        Me.PanelFooter.Name = "PanelFooter"
        Me.PanelFooter.Size = New System.Drawing.Size(672, 42)
        Me.PanelFooter.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelFooter.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelFooter.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelFooter.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelFooter.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelFooter.Style.GradientAngle = 90
        Me.PanelFooter.TabIndex = 3
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.HoverDelayMultiplier = 0
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(500, 24)
        Me.SuperTooltip1.ShowTooltipImmediately = True
        '
        'FormGlobalFont
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(684, 561)
        Me.Controls.Add(Me.SuperGridControl1)
        Me.Controls.Add(Me.PanelFooter)
        Me.Controls.Add(Me.PanelFont)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "FormGlobalFont"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Fonts"
        Me.PanelPreview.ResumeLayout(False)
        Me.PanelFont.ResumeLayout(False)
        Me.PanelFont.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelTableSize.ResumeLayout(False)
        Me.PanelTableStyle.ResumeLayout(False)
        Me.PanelTableFont.ResumeLayout(False)
        Me.PanelFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PanelPreview As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelSampleText As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SuperGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents ColumnElement As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ColumnFont As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents LabelIntroTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelFont As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelFooter As DevComponents.DotNetBar.PanelEx
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelTableSize As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ComboBoxExSizes As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PanelTableStyle As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ComboBoxExStyles As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PanelTableFont As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ComboBoxExFont As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents CheckBoxApplyAll As DevComponents.DotNetBar.Controls.CheckBoxX
End Class
