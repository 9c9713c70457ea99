Namespace DesignElements
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEpigraphs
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
        Me.LabelEpigraphs = New System.Windows.Forms.Label()
        Me.ListBoxEpigraphs = New System.Windows.Forms.ListBox()
        Me.LabelSelection = New System.Windows.Forms.Label()
        Me.TextBoxSelection = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelEpigraphs
        '
        Me.LabelEpigraphs.Name = "LabelEpigraphs"
        Me.LabelEpigraphs.AutoSize = True
        Me.LabelEpigraphs.Location = New System.Drawing.Point(12, 12)
        Me.LabelEpigraphs.Text = "&Epigraphs:"
        '
        'ListBoxEpigraphs
        '
        Me.ListBoxEpigraphs.Name = "ListBoxEpigraphs"
        Me.ListBoxEpigraphs.HorizontalScrollbar = True
        Me.ListBoxEpigraphs.Location = New System.Drawing.Point(12, 32)
        Me.ListBoxEpigraphs.Size = New System.Drawing.Size(496, 154)
        Me.ListBoxEpigraphs.TabIndex = 0
        '
        'LabelSelection
        '
        Me.LabelSelection.Name = "LabelSelection"
        Me.LabelSelection.AutoSize = True
        Me.LabelSelection.Location = New System.Drawing.Point(12, 195)
        Me.LabelSelection.Text = "&Text:"
        '
        'TextBoxSelection
        '
        Me.TextBoxSelection.Name = "TextBoxSelection"
        Me.TextBoxSelection.Location = New System.Drawing.Point(12, 215)
        Me.TextBoxSelection.MaxLength = 1000
        Me.TextBoxSelection.Multiline = True
        Me.TextBoxSelection.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxSelection.Size = New System.Drawing.Size(496, 96)
        Me.TextBoxSelection.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Location = New System.Drawing.Point(352, 322)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.TabIndex = 2
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(433, 322)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.TabIndex = 3
        '
        'FormEpigraphs
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(520, 360)
        Me.Controls.Add(Me.LabelEpigraphs)
        Me.Controls.Add(Me.ListBoxEpigraphs)
        Me.Controls.Add(Me.LabelSelection)
        Me.Controls.Add(Me.TextBoxSelection)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEpigraphs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Epigraph"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelEpigraphs As System.Windows.Forms.Label
    Friend WithEvents ListBoxEpigraphs As System.Windows.Forms.ListBox
    Friend WithEvents LabelSelection As System.Windows.Forms.Label
    Friend WithEvents TextBoxSelection As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
