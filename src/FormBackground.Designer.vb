<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBackground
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
        Me.PictureBoxBackground = New System.Windows.Forms.PictureBox()
        Me.ButtonBrowse = New System.Windows.Forms.Button()
        Me.ButtonClear = New System.Windows.Forms.Button()
        Me.CheckBoxVisible = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFirstPageOnly = New System.Windows.Forms.CheckBox()
        Me.LabelStretch = New System.Windows.Forms.Label()
        Me.ComboBoxStretch = New System.Windows.Forms.ComboBox()
        Me.LabelOpacity = New System.Windows.Forms.Label()
        Me.NumericUpDownOpacity = New System.Windows.Forms.NumericUpDown()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PictureBoxBackground
        '
        Me.PictureBoxBackground.Name = "PictureBoxBackground"
        Me.PictureBoxBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxBackground.Location = New System.Drawing.Point(12, 12)
        Me.PictureBoxBackground.Size = New System.Drawing.Size(220, 285)
        Me.PictureBoxBackground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxBackground.TabIndex = 0
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Location = New System.Drawing.Point(245, 12)
        Me.ButtonBrowse.Size = New System.Drawing.Size(160, 27)
        Me.ButtonBrowse.Text = "&Choose Picture..."
        Me.ButtonBrowse.TabIndex = 1
        '
        'ButtonClear
        '
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Location = New System.Drawing.Point(245, 45)
        Me.ButtonClear.Size = New System.Drawing.Size(160, 27)
        Me.ButtonClear.Text = "&Remove Picture"
        Me.ButtonClear.TabIndex = 2
        '
        'CheckBoxVisible
        '
        Me.CheckBoxVisible.Name = "CheckBoxVisible"
        Me.CheckBoxVisible.AutoSize = True
        Me.CheckBoxVisible.Location = New System.Drawing.Point(245, 90)
        Me.CheckBoxVisible.Text = "&Show background"
        Me.CheckBoxVisible.TabIndex = 3
        '
        'CheckBoxFirstPageOnly
        '
        Me.CheckBoxFirstPageOnly.Name = "CheckBoxFirstPageOnly"
        Me.CheckBoxFirstPageOnly.AutoSize = True
        Me.CheckBoxFirstPageOnly.Location = New System.Drawing.Point(245, 118)
        Me.CheckBoxFirstPageOnly.Text = "&First page only"
        Me.CheckBoxFirstPageOnly.TabIndex = 4
        '
        'LabelStretch
        '
        Me.LabelStretch.Name = "LabelStretch"
        Me.LabelStretch.AutoSize = True
        Me.LabelStretch.Location = New System.Drawing.Point(245, 150)
        Me.LabelStretch.Text = "&Layout:"
        '
        'ComboBoxStretch
        '
        Me.ComboBoxStretch.Name = "ComboBoxStretch"
        Me.ComboBoxStretch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStretch.Location = New System.Drawing.Point(245, 170)
        Me.ComboBoxStretch.Size = New System.Drawing.Size(160, 23)
        Me.ComboBoxStretch.TabIndex = 5
        '
        'LabelOpacity
        '
        Me.LabelOpacity.Name = "LabelOpacity"
        Me.LabelOpacity.AutoSize = True
        Me.LabelOpacity.Location = New System.Drawing.Point(245, 205)
        Me.LabelOpacity.Text = "&Opacity (%):"
        '
        'NumericUpDownOpacity
        '
        Me.NumericUpDownOpacity.Name = "NumericUpDownOpacity"
        Me.NumericUpDownOpacity.Location = New System.Drawing.Point(245, 225)
        Me.NumericUpDownOpacity.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownOpacity.Size = New System.Drawing.Size(70, 23)
        Me.NumericUpDownOpacity.Value = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownOpacity.TabIndex = 6
        '
        'ButtonOK
        '
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Location = New System.Drawing.Point(249, 305)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.TabIndex = 7
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(330, 305)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.TabIndex = 8
        '
        'FormBackground
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(420, 340)
        Me.Controls.Add(Me.PictureBoxBackground)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.ButtonClear)
        Me.Controls.Add(Me.CheckBoxVisible)
        Me.Controls.Add(Me.CheckBoxFirstPageOnly)
        Me.Controls.Add(Me.LabelStretch)
        Me.Controls.Add(Me.ComboBoxStretch)
        Me.Controls.Add(Me.LabelOpacity)
        Me.Controls.Add(Me.NumericUpDownOpacity)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBackground"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Page Background"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBoxBackground As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents ButtonClear As System.Windows.Forms.Button
    Friend WithEvents CheckBoxVisible As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFirstPageOnly As System.Windows.Forms.CheckBox
    Friend WithEvents LabelStretch As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStretch As System.Windows.Forms.ComboBox
    Friend WithEvents LabelOpacity As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
