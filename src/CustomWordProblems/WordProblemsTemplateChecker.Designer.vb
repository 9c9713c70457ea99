Namespace CustomWordProblems
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordProblemsTemplateChecker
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
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX()
        Me.TextBoxCheck = New DevComponents.DotNetBar.Controls.RichTextBoxEx()
        Me.ButtonCheckTemplate = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(399, 229)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonOk.TabIndex = 2
        Me.ButtonOk.Text = "&OK"
        '
        'TextBoxCheck
        '
        Me.TextBoxCheck.BackColorRichTextBox = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxCheck.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.TextBoxCheck.BackgroundStyle.BackColor2 = System.Drawing.Color.White
        Me.TextBoxCheck.BackgroundStyle.Class = "RichTextBoxBorder"
        Me.TextBoxCheck.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxCheck.BackgroundStyle.PaddingBottom = 4
        Me.TextBoxCheck.BackgroundStyle.PaddingLeft = 4
        Me.TextBoxCheck.BackgroundStyle.PaddingRight = 4
        Me.TextBoxCheck.BackgroundStyle.PaddingTop = 4
        Me.TextBoxCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxCheck.Location = New System.Drawing.Point(4, 4)
        Me.TextBoxCheck.Name = "TextBoxCheck"
        Me.TextBoxCheck.ReadOnly = True
        Me.TextBoxCheck.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang4105{\fonttbl{\f0\fnil\fcharset0 Segoe UI;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
    "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.TextBoxCheck.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.TextBoxCheck.Size = New System.Drawing.Size(485, 210)
        Me.TextBoxCheck.TabIndex = 3
        '
        'ButtonCheckTemplate
        '
        Me.ButtonCheckTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCheckTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonCheckTemplate.Image = Global.ZallaLor.MathResourceStudio6.My.Resources.Resources.TickGreen16
        Me.ButtonCheckTemplate.Location = New System.Drawing.Point(284, 229)
        Me.ButtonCheckTemplate.Name = "ButtonCheckTemplate"
        Me.ButtonCheckTemplate.Size = New System.Drawing.Size(109, 27)
        Me.ButtonCheckTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCheckTemplate.TabIndex = 4
        Me.ButtonCheckTemplate.Text = "Check Again"
        '
        'WordProblemsTemplateChecker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(493, 268)
        Me.Controls.Add(Me.ButtonCheckTemplate)
        Me.Controls.Add(Me.TextBoxCheck)
        Me.Controls.Add(Me.ButtonOk)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WordProblemsTemplateChecker"
        Me.Padding = New System.Windows.Forms.Padding(4, 4, 4, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxCheck As DevComponents.DotNetBar.Controls.RichTextBoxEx
    Friend WithEvents ButtonCheckTemplate As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
