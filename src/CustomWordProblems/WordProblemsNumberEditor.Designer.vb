Namespace CustomWordProblems
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordProblemsNumberEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WordProblemsNumberEditor))
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.TextBoxHighRange = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxLowRange = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.TextBoxCheckRange = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ButtonCheck = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelEx1.Controls.Add(Me.TextBoxHighRange)
        Me.PanelEx1.Controls.Add(Me.TextBoxLowRange)
        Me.PanelEx1.Controls.Add(Me.LabelX3)
        Me.PanelEx1.Controls.Add(Me.TextBoxCheckRange)
        Me.PanelEx1.Controls.Add(Me.ButtonCheck)
        Me.PanelEx1.Controls.Add(Me.LabelX2)
        Me.PanelEx1.Controls.Add(Me.LabelX1)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx1.Location = New System.Drawing.Point(4, 4)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(323, 152)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        '
        'TextBoxHighRange
        '
        Me.TextBoxHighRange.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxHighRange.Border.Class = "TextBoxBorder"
        Me.TextBoxHighRange.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxHighRange.Location = New System.Drawing.Point(163, 37)
        Me.TextBoxHighRange.MaxLength = 9
        Me.TextBoxHighRange.Name = "TextBoxHighRange"
        Me.TextBoxHighRange.PreventEnterBeep = True
        Me.TextBoxHighRange.Size = New System.Drawing.Size(113, 23)
        Me.TextBoxHighRange.TabIndex = 3
        Me.TextBoxHighRange.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxLowRange
        '
        Me.TextBoxLowRange.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxLowRange.Border.Class = "TextBoxBorder"
        Me.TextBoxLowRange.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxLowRange.Location = New System.Drawing.Point(31, 37)
        Me.TextBoxLowRange.MaxLength = 9
        Me.TextBoxLowRange.Name = "TextBoxLowRange"
        Me.TextBoxLowRange.PreventEnterBeep = True
        Me.TextBoxLowRange.Size = New System.Drawing.Size(113, 23)
        Me.TextBoxLowRange.TabIndex = 1
        Me.TextBoxLowRange.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelX3
        '
        Me.LabelX3.AutoSize = True
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Image = Global.ZallaLor.MathResourceStudio6.My.Resources.Resources.localhelphot
        Me.LabelX3.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.LabelX3.Location = New System.Drawing.Point(31, 81)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(132, 19)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelX3, New DevComponents.DotNetBar.SuperTooltipInfo("Check Number Range", "", "Check the validity of the number range and generate random numbers based on that " & _
        "range.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelX3.TabIndex = 4
        Me.LabelX3.Text = "Check number range"
        '
        'TextBoxCheckRange
        '
        Me.TextBoxCheckRange.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxCheckRange.Border.Class = "TextBoxBorder"
        Me.TextBoxCheckRange.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxCheckRange.Location = New System.Drawing.Point(31, 101)
        Me.TextBoxCheckRange.Name = "TextBoxCheckRange"
        Me.TextBoxCheckRange.PreventEnterBeep = True
        Me.TextBoxCheckRange.ReadOnly = True
        Me.TextBoxCheckRange.Size = New System.Drawing.Size(113, 23)
        Me.TextBoxCheckRange.TabIndex = 5
        Me.TextBoxCheckRange.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ButtonCheck
        '
        Me.ButtonCheck.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCheck.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCheck.Image = Global.ZallaLor.MathResourceStudio6.My.Resources.Resources.TickGreen16
        Me.ButtonCheck.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonCheck.Location = New System.Drawing.Point(150, 101)
        Me.ButtonCheck.Name = "ButtonCheck"
        Me.ButtonCheck.Size = New System.Drawing.Size(24, 23)
        Me.ButtonCheck.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonCheck.TabIndex = 6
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
        Me.LabelX2.Location = New System.Drawing.Point(163, 17)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(80, 19)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelX2, New DevComponents.DotNetBar.SuperTooltipInfo("High Range", "", resources.GetString("LabelX2.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelX2.TabIndex = 2
        Me.LabelX2.Text = "High range"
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
        Me.LabelX1.Location = New System.Drawing.Point(31, 17)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(77, 19)
        Me.SuperTooltip1.SetSuperTooltip(Me.LabelX1, New DevComponents.DotNetBar.SuperTooltipInfo("Low Range", "", resources.GetString("LabelX1.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "Low range"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(237, 174)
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
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(143, 174)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "&OK"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 24)
        '
        'WordProblemsNumberEditor
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(331, 215)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.PanelEx1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WordProblemsNumberEditor"
        Me.Padding = New System.Windows.Forms.Padding(4, 4, 4, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Number Editor"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCheck As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxCheckRange As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxHighRange As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxLowRange As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
End Class
End Namespace
