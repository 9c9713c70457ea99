<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPictureEditor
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
        Me.PictureBoxPreview = New System.Windows.Forms.PictureBox()
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.ButtonRotate = New System.Windows.Forms.Button()
        Me.ButtonFlip = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PictureBoxPreview
        '
        Me.PictureBoxPreview.Name = "PictureBoxPreview"
        Me.PictureBoxPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxPreview.Location = New System.Drawing.Point(12, 12)
        Me.PictureBoxPreview.Size = New System.Drawing.Size(496, 350)
        Me.PictureBoxPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxPreview.TabIndex = 0
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Location = New System.Drawing.Point(12, 380)
        Me.ButtonOpen.Size = New System.Drawing.Size(90, 27)
        Me.ButtonOpen.Text = "&Open..."
        Me.ButtonOpen.TabIndex = 1
        '
        'ButtonRotate
        '
        Me.ButtonRotate.Name = "ButtonRotate"
        Me.ButtonRotate.Location = New System.Drawing.Point(108, 380)
        Me.ButtonRotate.Size = New System.Drawing.Size(90, 27)
        Me.ButtonRotate.Text = "&Rotate"
        Me.ButtonRotate.TabIndex = 2
        '
        'ButtonFlip
        '
        Me.ButtonFlip.Name = "ButtonFlip"
        Me.ButtonFlip.Location = New System.Drawing.Point(204, 380)
        Me.ButtonFlip.Size = New System.Drawing.Size(90, 27)
        Me.ButtonFlip.Text = "&Flip"
        Me.ButtonFlip.TabIndex = 3
        '
        'ButtonOK
        '
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Location = New System.Drawing.Point(352, 380)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.TabIndex = 4
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(433, 380)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.TabIndex = 5
        '
        'FormPictureEditor
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(520, 420)
        Me.Controls.Add(Me.PictureBoxPreview)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.ButtonRotate)
        Me.Controls.Add(Me.ButtonFlip)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPictureEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Picture"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBoxPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents ButtonRotate As System.Windows.Forms.Button
    Friend WithEvents ButtonFlip As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
