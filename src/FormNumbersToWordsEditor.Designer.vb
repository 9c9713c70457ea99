<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNumbersToWordsEditor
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelFile = New System.Windows.Forms.Label()
        Me.ButtonSaveAs = New System.Windows.Forms.Button()
        Me.TextBoxWords = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelFile
        '
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.AutoEllipsis = True
        Me.LabelFile.Location = New System.Drawing.Point(12, 12)
        Me.LabelFile.Size = New System.Drawing.Size(450, 20)
        '
        'ButtonSaveAs
        '
        Me.ButtonSaveAs.Name = "ButtonSaveAs"
        Me.ButtonSaveAs.Location = New System.Drawing.Point(468, 8)
        Me.ButtonSaveAs.Size = New System.Drawing.Size(80, 27)
        Me.ButtonSaveAs.Text = "&Save As..."
        Me.ButtonSaveAs.TabIndex = 0
        '
        'TextBoxWords
        '
        Me.TextBoxWords.Name = "TextBoxWords"
        Me.TextBoxWords.AcceptsReturn = True
        Me.TextBoxWords.AcceptsTab = True
        Me.TextBoxWords.Location = New System.Drawing.Point(12, 40)
        Me.TextBoxWords.Multiline = True
        Me.TextBoxWords.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxWords.Size = New System.Drawing.Size(536, 370)
        Me.TextBoxWords.WordWrap = False
        Me.TextBoxWords.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Location = New System.Drawing.Point(392, 420)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.TabIndex = 2
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(473, 420)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.TabIndex = 3
        '
        'FormNumbersToWordsEditor
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(560, 460)
        Me.Controls.Add(Me.LabelFile)
        Me.Controls.Add(Me.ButtonSaveAs)
        Me.Controls.Add(Me.TextBoxWords)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormNumbersToWordsEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Number Words"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents ButtonSaveAs As System.Windows.Forms.Button
    Friend WithEvents TextBoxWords As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
