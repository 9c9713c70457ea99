Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorListControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CheckList As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckList = New System.Windows.Forms.CheckedListBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CheckList
        '
        Me.CheckList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CheckList.CheckOnClick = True
        Me.CheckList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckList.IntegralHeight = False
        Me.CheckList.Name = "CheckList"
        Me.CheckList.TabIndex = 0
        '
        'ButtonOk
        '
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(160, 28)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'EditorListControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.CheckList)
        Me.Controls.Add(Me.ButtonOk)
        Me.Name = "EditorListControl"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(160, 220)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
