Namespace CustomWordProblems
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordProblemsAnswerEditor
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
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.IntegerInputMaxDecimals = New DevComponents.Editors.IntegerInput()
        Me.IntegerInputMinDecimals = New DevComponents.Editors.IntegerInput()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.PanelEx1.SuspendLayout()
        CType(Me.IntegerInputMaxDecimals, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IntegerInputMinDecimals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelEx1.Controls.Add(Me.IntegerInputMaxDecimals)
        Me.PanelEx1.Controls.Add(Me.IntegerInputMinDecimals)
        Me.PanelEx1.Controls.Add(Me.LabelX2)
        Me.PanelEx1.Controls.Add(Me.LabelX1)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx1.Location = New System.Drawing.Point(4, 4)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(305, 92)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        '
        'IntegerInputMaxDecimals
        '
        '
        '
        '
        Me.IntegerInputMaxDecimals.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.IntegerInputMaxDecimals.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IntegerInputMaxDecimals.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.IntegerInputMaxDecimals.Location = New System.Drawing.Point(164, 39)
        Me.IntegerInputMaxDecimals.MaxValue = 6
        Me.IntegerInputMaxDecimals.MinValue = 0
        Me.IntegerInputMaxDecimals.Name = "IntegerInputMaxDecimals"
        Me.IntegerInputMaxDecimals.ShowUpDown = True
        Me.IntegerInputMaxDecimals.Size = New System.Drawing.Size(122, 23)
        Me.IntegerInputMaxDecimals.TabIndex = 3
        '
        'IntegerInputMinDecimals
        '
        '
        '
        '
        Me.IntegerInputMinDecimals.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.IntegerInputMinDecimals.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IntegerInputMinDecimals.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.IntegerInputMinDecimals.Location = New System.Drawing.Point(17, 39)
        Me.IntegerInputMinDecimals.MaxValue = 6
        Me.IntegerInputMinDecimals.MinValue = 0
        Me.IntegerInputMinDecimals.Name = "IntegerInputMinDecimals"
        Me.IntegerInputMinDecimals.ShowUpDown = True
        Me.IntegerInputMinDecimals.Size = New System.Drawing.Size(122, 23)
        Me.IntegerInputMinDecimals.TabIndex = 1
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Image = Global.ZallaLor.MathResourceStudio6.My.Resources.Resources.localhelphot
        Me.LabelX2.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.LabelX2.Location = New System.Drawing.Point(164, 14)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(124, 19)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelX2, New DevComponents.DotNetBar.SuperTooltipInfo("Maximum Decimals", "", "Set the maximum number of decimal places that should be present in the answer va" &
        "lue. Maximum decimals must always be greater than or equal to minimum decimals.",
        Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelX2.TabIndex = 2
        Me.LabelX2.Text = "Maximum decimals"
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Image = Global.ZallaLor.MathResourceStudio6.My.Resources.Resources.localhelphot
        Me.LabelX1.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.LabelX1.Location = New System.Drawing.Point(17, 14)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(122, 19)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelX1, New DevComponents.DotNetBar.SuperTooltipInfo("Minimum Decimals", "", "Set the minimum number of decimal places that should be present in the answer va" &
        "lue. Minimum decimals must always be less than or equal to maximum decimals.",
        Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "Minimum decimals"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(219, 108)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "&Cancel"
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(125, 108)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "&OK"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Gray, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 24)
        '
        'WordProblemsAnswerEditor
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(313, 146)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.PanelEx1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WordProblemsAnswerEditor"
        Me.Padding = New System.Windows.Forms.Padding(4, 4, 4, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Answer Editor"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        CType(Me.IntegerInputMaxDecimals, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IntegerInputMinDecimals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents IntegerInputMaxDecimals As DevComponents.Editors.IntegerInput
    Friend WithEvents IntegerInputMinDecimals As DevComponents.Editors.IntegerInput
End Class
End Namespace
