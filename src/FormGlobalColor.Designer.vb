<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGlobalColor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGlobalColor))
        Me.ColorPickerButton1 = New DevComponents.DotNetBar.ColorPickerButton()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.LabelSampleText = New DevComponents.DotNetBar.LabelX()
        Me.LabelIntroTitle = New DevComponents.DotNetBar.LabelX()
        Me.PanelFont = New DevComponents.DotNetBar.PanelEx()
        Me.CheckBoxApplyAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.PanelFooter = New DevComponents.DotNetBar.PanelEx()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.SuperGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.ColumnElement = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.ColumnDisplayedColor = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.ColumnColor = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.ColumnApply = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.ColorCombo1 = New ColorCombo()
        Me.PanelEx1.SuspendLayout()
        Me.PanelFont.SuspendLayout()
        Me.PanelFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'ColorPickerButton1
        '
        Me.ColorPickerButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ColorPickerButton1.AutoExpandOnClick = True
        Me.ColorPickerButton1.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.ColorPickerButton1.Image = CType(resources.GetObject("ColorPickerButton1.Image"), System.Drawing.Image)
        Me.ColorPickerButton1.Location = New System.Drawing.Point(454, 43)
        Me.ColorPickerButton1.Name = "ColorPickerButton1"
        Me.ColorPickerButton1.SelectedColorImageRectangle = New System.Drawing.Rectangle(2, 2, 12, 12)
        Me.ColorPickerButton1.Size = New System.Drawing.Size(43, 27)
        Me.ColorPickerButton1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ColorPickerButton1.TabIndex = 3
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(22, 81)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(46, 18)
        Me.LabelX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX2.TabIndex = 4
        Me.LabelX2.Text = "Preview:"
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(360, 47)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(81, 18)
        Me.LabelX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX1.TabIndex = 2
        Me.LabelX1.Text = "Custom colors:"
        '
        'PanelEx1
        '
        Me.PanelEx1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.LabelSampleText)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Location = New System.Drawing.Point(115, 81)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelEx1.Size = New System.Drawing.Size(548, 69)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 16
        '
        'LabelSampleText
        '
        Me.LabelSampleText.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.LabelSampleText.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBorder
        Me.LabelSampleText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelSampleText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelSampleText.Location = New System.Drawing.Point(1, 1)
        Me.LabelSampleText.Name = "LabelSampleText"
        Me.LabelSampleText.Size = New System.Drawing.Size(546, 67)
        Me.LabelSampleText.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelSampleText.TabIndex = 0
        Me.LabelSampleText.Text = "AaBbCcXxYyZz"
        Me.LabelSampleText.TextAlignment = System.Drawing.StringAlignment.Center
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
        Me.LabelIntroTitle.Location = New System.Drawing.Point(9, 4)
        Me.LabelIntroTitle.Name = "LabelIntroTitle"
        Me.LabelIntroTitle.Size = New System.Drawing.Size(184, 22)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelIntroTitle, New DevComponents.DotNetBar.SuperTooltipInfo("Make Element Color Changes", "", resources.GetString("LabelIntroTitle.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Office2010, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelIntroTitle.TabIndex = 0
        Me.LabelIntroTitle.Text = "Make Element Color Changes"
        Me.LabelIntroTitle.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'PanelFont
        '
        Me.PanelFont.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelFont.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelFont.Controls.Add(Me.LabelIntroTitle)
        Me.PanelFont.Controls.Add(Me.CheckBoxApplyAll)
        Me.PanelFont.Controls.Add(Me.LabelX3)
        Me.PanelFont.Controls.Add(Me.ColorCombo1)
        Me.PanelFont.Controls.Add(Me.ColorPickerButton1)
        Me.PanelFont.Controls.Add(Me.PanelEx1)
        Me.PanelFont.Controls.Add(Me.LabelX1)
        Me.PanelFont.Controls.Add(Me.LabelX2)
        Me.PanelFont.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelFont.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelFont.Location = New System.Drawing.Point(6, 6)
        Me.PanelFont.Name = "PanelFont"
        Me.PanelFont.Size = New System.Drawing.Size(672, 180)
        Me.PanelFont.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelFont.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelFont.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelFont.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelFont.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBorder
        Me.PanelFont.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.PanelFont.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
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
        Me.CheckBoxApplyAll.CheckBoxPosition = DevComponents.DotNetBar.eCheckBoxPosition.Left
        Me.CheckBoxApplyAll.Location = New System.Drawing.Point(559, 159)
        Me.CheckBoxApplyAll.Name = "CheckBoxApplyAll"
        Me.CheckBoxApplyAll.Size = New System.Drawing.Size(68, 18)
        Me.CheckBoxApplyAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxApplyAll.TabIndex = 17
        Me.CheckBoxApplyAll.Text = "Apply all"
        '
        'LabelX3
        '
        Me.LabelX3.AutoSize = True
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(22, 47)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(79, 18)
        Me.LabelX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX3.TabIndex = 0
        Me.LabelX3.Text = "Named colors:"
        '
        'PanelFooter
        '
        Me.PanelFooter.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelFooter.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelFooter.Controls.Add(Me.ButtonCancel)
        Me.PanelFooter.Controls.Add(Me.ButtonOk)
        Me.PanelFooter.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFooter.Location = New System.Drawing.Point(6, 507)
        Me.PanelFooter.Name = "PanelFooter"
        Me.PanelFooter.Size = New System.Drawing.Size(672, 48)
        Me.PanelFooter.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelFooter.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.PanelFooter.Style.BackColor2.Color = System.Drawing.SystemColors.Control
        Me.PanelFooter.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBorder
        Me.PanelFooter.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelFooter.Style.GradientAngle = 90
        Me.PanelFooter.TabIndex = 3
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ButtonCancel.Location = New System.Drawing.Point(582, 18)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ButtonOk.Location = New System.Drawing.Point(489, 18)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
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
        '
        '
        '
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.ColumnElement)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.ColumnDisplayedColor)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.ColumnColor)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.ColumnApply)
        Me.SuperGridControl1.PrimaryGrid.InitialSelection = DevComponents.DotNetBar.SuperGrid.RelativeSelection.FirstRow
        Me.SuperGridControl1.PrimaryGrid.SelectionGranularity = DevComponents.DotNetBar.SuperGrid.SelectionGranularity.Row
        Me.SuperGridControl1.PrimaryGrid.ShowRowDirtyMarker = False
        Me.SuperGridControl1.PrimaryGrid.WhitespaceClickBehavior = DevComponents.DotNetBar.SuperGrid.WhitespaceClickBehavior.None
        Me.SuperGridControl1.Size = New System.Drawing.Size(672, 321)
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
        'ColumnDisplayedColor
        '
        Me.ColumnDisplayedColor.AllowEdit = False
        Me.ColumnDisplayedColor.AllowSelection = False
        Me.ColumnDisplayedColor.CellHighlightMode = DevComponents.DotNetBar.SuperGrid.Style.CellHighlightMode.None
        Me.ColumnDisplayedColor.CellStyles.Default.ImageHighlightMode = DevComponents.DotNetBar.SuperGrid.Style.ImageHighlightMode.Custom
        Me.ColumnDisplayedColor.EditorType = Nothing
        Me.ColumnDisplayedColor.HeaderText = " "
        Me.ColumnDisplayedColor.Name = "ColumnDisplayedColor"
        Me.ColumnDisplayedColor.Width = 40
        '
        'ColumnColor
        '
        Me.ColumnColor.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.ColumnColor.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.ColumnColor.HeaderText = "Color"
        Me.ColumnColor.Name = "ColumnColor"
        Me.ColumnColor.Width = 200
        '
        'ColumnApply
        '
        Me.ColumnApply.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.ColumnApply.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridCheckBoxXEditControl)
        Me.ColumnApply.HeaderText = "Apply"
        Me.ColumnApply.Name = "ColumnApply"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Office2010, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.HoverDelayMultiplier = 0
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(500, 24)
        Me.SuperTooltip1.ShowTooltipImmediately = True
        Me.SuperTooltip1.TooltipDuration = 60
        '
        'ColorCombo1
        '
        Me.ColorCombo1.DisableInternalDrawing = True
        Me.ColorCombo1.DisplayMember = "Text"
        Me.ColorCombo1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ColorCombo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColorCombo1.FormattingEnabled = True
        Me.ColorCombo1.ItemHeight = 17
        Me.ColorCombo1.Location = New System.Drawing.Point(115, 45)
        Me.ColorCombo1.Name = "ColorCombo1"
        Me.ColorCombo1.SelectedItem = Nothing
        Me.ColorCombo1.SelectedValue = System.Drawing.Color.White
        Me.ColorCombo1.Size = New System.Drawing.Size(192, 23)
        Me.ColorCombo1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ColorCombo1.TabIndex = 1
        '
        'FormGlobalColor
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(684, 561)
        Me.Controls.Add(Me.SuperGridControl1)
        Me.Controls.Add(Me.PanelFooter)
        Me.Controls.Add(Me.PanelFont)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "FormGlobalColor"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Colors"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelFont.ResumeLayout(False)
        Me.PanelFont.PerformLayout()
        Me.PanelFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ColorPickerButton1 As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelSampleText As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelIntroTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelFont As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelFooter As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents SuperGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents ColumnElement As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ColumnColor As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ColumnApply As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ColumnDisplayedColor As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents ColorCombo1 As ColorCombo
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents CheckBoxApplyAll As DevComponents.DotNetBar.Controls.CheckBoxX

End Class
