<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExceptions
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
        Me.LabelErrorApp = New System.Windows.Forms.Label()
        Me.LabelErrorTitle = New System.Windows.Forms.Label()
        Me.TextBoxErrorReport = New System.Windows.Forms.TextBox()
        Me.ButtonCopy = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelErrorApp
        '
        Me.LabelErrorApp.Name = "LabelErrorApp"
        Me.LabelErrorApp.AutoSize = True
        Me.LabelErrorApp.Location = New System.Drawing.Point(12, 12)
        '
        'LabelErrorTitle
        '
        Me.LabelErrorTitle.Name = "LabelErrorTitle"
        Me.LabelErrorTitle.AutoSize = True
        Me.LabelErrorTitle.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelErrorTitle.Location = New System.Drawing.Point(12, 36)
        '
        'TextBoxErrorReport
        '
        Me.TextBoxErrorReport.Name = "TextBoxErrorReport"
        Me.TextBoxErrorReport.Location = New System.Drawing.Point(12, 64)
        Me.TextBoxErrorReport.Multiline = True
        Me.TextBoxErrorReport.ReadOnly = True
        Me.TextBoxErrorReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxErrorReport.Size = New System.Drawing.Size(496, 284)
        Me.TextBoxErrorReport.WordWrap = False
        Me.TextBoxErrorReport.TabIndex = 0
        '
        'ButtonCopy
        '
        Me.ButtonCopy.Name = "ButtonCopy"
        Me.ButtonCopy.Location = New System.Drawing.Point(12, 360)
        Me.ButtonCopy.Size = New System.Drawing.Size(130, 27)
        Me.ButtonCopy.Text = "&Copy to Clipboard"
        Me.ButtonCopy.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(433, 360)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.ButtonOK.Text = "Close"
        Me.ButtonOK.TabIndex = 2
        '
        'FormExceptions
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonOK
        Me.ClientSize = New System.Drawing.Size(520, 400)
        Me.Controls.Add(Me.LabelErrorApp)
        Me.Controls.Add(Me.LabelErrorTitle)
        Me.Controls.Add(Me.TextBoxErrorReport)
        Me.Controls.Add(Me.ButtonCopy)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormExceptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Problem Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelErrorApp As System.Windows.Forms.Label
    Friend WithEvents LabelErrorTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxErrorReport As System.Windows.Forms.TextBox
    Friend WithEvents ButtonCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
