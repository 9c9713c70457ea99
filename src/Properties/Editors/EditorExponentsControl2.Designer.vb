Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorExponentsControl2
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chk3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk4N As System.Windows.Forms.CheckBox
    Friend WithEvents chk2N As System.Windows.Forms.CheckBox
    Friend WithEvents chk1N As System.Windows.Forms.CheckBox
    Friend WithEvents chk3N As System.Windows.Forms.CheckBox
    Friend WithEvents chk5N As System.Windows.Forms.CheckBox
    Friend WithEvents chk5 As System.Windows.Forms.CheckBox
    Friend WithEvents chk0 As System.Windows.Forms.CheckBox
    Friend WithEvents chk6 As System.Windows.Forms.CheckBox
    Friend WithEvents chk9 As System.Windows.Forms.CheckBox
    Friend WithEvents chk8 As System.Windows.Forms.CheckBox
    Friend WithEvents chk7 As System.Windows.Forms.CheckBox
    Friend WithEvents chk9N As System.Windows.Forms.CheckBox
    Friend WithEvents chk8N As System.Windows.Forms.CheckBox
    Friend WithEvents chk7N As System.Windows.Forms.CheckBox
    Friend WithEvents chk6N As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonClearAll As System.Windows.Forms.Button
    Friend WithEvents ButtonSelectAll As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.chk9N = New System.Windows.Forms.CheckBox()
        Me.ButtonClearAll = New System.Windows.Forms.Button()
        Me.chk0 = New System.Windows.Forms.CheckBox()
        Me.chk8N = New System.Windows.Forms.CheckBox()
        Me.chk7N = New System.Windows.Forms.CheckBox()
        Me.chk6N = New System.Windows.Forms.CheckBox()
        Me.chk6 = New System.Windows.Forms.CheckBox()
        Me.chk9 = New System.Windows.Forms.CheckBox()
        Me.chk8 = New System.Windows.Forms.CheckBox()
        Me.chk7 = New System.Windows.Forms.CheckBox()
        Me.chk2N = New System.Windows.Forms.CheckBox()
        Me.chk1N = New System.Windows.Forms.CheckBox()
        Me.chk3N = New System.Windows.Forms.CheckBox()
        Me.chk5N = New System.Windows.Forms.CheckBox()
        Me.chk5 = New System.Windows.Forms.CheckBox()
        Me.chk4N = New System.Windows.Forms.CheckBox()
        Me.chk4 = New System.Windows.Forms.CheckBox()
        Me.chk3 = New System.Windows.Forms.CheckBox()
        Me.chk1 = New System.Windows.Forms.CheckBox()
        Me.chk2 = New System.Windows.Forms.CheckBox()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.ButtonOk, 10)
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonOk.Location = New System.Drawing.Point(0, 93)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(321, 31)
        Me.ButtonOk.TabIndex = 21
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.ColumnCount = 10
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel.Controls.Add(Me.chk9N, 9, 1)
        Me.TableLayoutPanel.Controls.Add(Me.ButtonClearAll, 0, 2)
        Me.TableLayoutPanel.Controls.Add(Me.ButtonOk, 0, 3)
        Me.TableLayoutPanel.Controls.Add(Me.chk0, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk8N, 8, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk7N, 7, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk6N, 6, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk6, 6, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk9, 9, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk8, 8, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk7, 7, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk2N, 2, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk1N, 1, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk3N, 3, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk5N, 5, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk5, 5, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk4N, 4, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk4, 4, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk3, 3, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk1, 1, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk2, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ButtonSelectAll, 5, 2)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 4
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(321, 124)
        Me.TableLayoutPanel.TabIndex = 0
        '
        'chk9N
        '
        Me.chk9N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk9N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk9N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk9N.Location = New System.Drawing.Point(288, 31)
        Me.chk9N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk9N.Name = "chk9N"
        Me.chk9N.Size = New System.Drawing.Size(33, 31)
        Me.chk9N.TabIndex = 18
        Me.chk9N.Text = "-9"
        Me.chk9N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonClearAll
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.ButtonClearAll, 5)
        Me.ButtonClearAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonClearAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonClearAll.Location = New System.Drawing.Point(0, 62)
        Me.ButtonClearAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonClearAll.Name = "ButtonClearAll"
        Me.ButtonClearAll.Size = New System.Drawing.Size(160, 31)
        Me.ButtonClearAll.TabIndex = 19
        Me.ButtonClearAll.Text = "Clear All"
        Me.ButtonClearAll.UseVisualStyleBackColor = True
        '
        'chk0
        '
        Me.chk0.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk0.Location = New System.Drawing.Point(0, 0)
        Me.chk0.Margin = New System.Windows.Forms.Padding(0)
        Me.chk0.Name = "chk0"
        Me.TableLayoutPanel.SetRowSpan(Me.chk0, 2)
        Me.chk0.Size = New System.Drawing.Size(32, 62)
        Me.chk0.TabIndex = 0
        Me.chk0.Text = "0"
        Me.chk0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk8N
        '
        Me.chk8N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk8N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk8N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk8N.Location = New System.Drawing.Point(256, 31)
        Me.chk8N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk8N.Name = "chk8N"
        Me.chk8N.Size = New System.Drawing.Size(32, 31)
        Me.chk8N.TabIndex = 17
        Me.chk8N.Text = "-8"
        Me.chk8N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk7N
        '
        Me.chk7N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk7N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk7N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk7N.Location = New System.Drawing.Point(224, 31)
        Me.chk7N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk7N.Name = "chk7N"
        Me.chk7N.Size = New System.Drawing.Size(32, 31)
        Me.chk7N.TabIndex = 16
        Me.chk7N.Text = "-7"
        Me.chk7N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk6N
        '
        Me.chk6N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk6N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk6N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk6N.Location = New System.Drawing.Point(192, 31)
        Me.chk6N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk6N.Name = "chk6N"
        Me.chk6N.Size = New System.Drawing.Size(32, 31)
        Me.chk6N.TabIndex = 15
        Me.chk6N.Text = "-6"
        Me.chk6N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk6
        '
        Me.chk6.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk6.Location = New System.Drawing.Point(192, 0)
        Me.chk6.Margin = New System.Windows.Forms.Padding(0)
        Me.chk6.Name = "chk6"
        Me.chk6.Size = New System.Drawing.Size(32, 31)
        Me.chk6.TabIndex = 6
        Me.chk6.Text = "6"
        Me.chk6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk9
        '
        Me.chk9.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk9.Location = New System.Drawing.Point(288, 0)
        Me.chk9.Margin = New System.Windows.Forms.Padding(0)
        Me.chk9.Name = "chk9"
        Me.chk9.Size = New System.Drawing.Size(33, 31)
        Me.chk9.TabIndex = 9
        Me.chk9.Text = "9"
        Me.chk9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk8
        '
        Me.chk8.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk8.Location = New System.Drawing.Point(256, 0)
        Me.chk8.Margin = New System.Windows.Forms.Padding(0)
        Me.chk8.Name = "chk8"
        Me.chk8.Size = New System.Drawing.Size(32, 31)
        Me.chk8.TabIndex = 8
        Me.chk8.Text = "8"
        Me.chk8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk7
        '
        Me.chk7.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk7.Location = New System.Drawing.Point(224, 0)
        Me.chk7.Margin = New System.Windows.Forms.Padding(0)
        Me.chk7.Name = "chk7"
        Me.chk7.Size = New System.Drawing.Size(32, 31)
        Me.chk7.TabIndex = 7
        Me.chk7.Text = "7"
        Me.chk7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk2N
        '
        Me.chk2N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk2N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk2N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk2N.Location = New System.Drawing.Point(64, 31)
        Me.chk2N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk2N.Name = "chk2N"
        Me.chk2N.Size = New System.Drawing.Size(32, 31)
        Me.chk2N.TabIndex = 11
        Me.chk2N.Text = "-2"
        Me.chk2N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk1N
        '
        Me.chk1N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk1N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk1N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk1N.Location = New System.Drawing.Point(32, 31)
        Me.chk1N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk1N.Name = "chk1N"
        Me.chk1N.Size = New System.Drawing.Size(32, 31)
        Me.chk1N.TabIndex = 10
        Me.chk1N.Text = "-1"
        Me.chk1N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk3N
        '
        Me.chk3N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk3N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk3N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk3N.Location = New System.Drawing.Point(96, 31)
        Me.chk3N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk3N.Name = "chk3N"
        Me.chk3N.Size = New System.Drawing.Size(32, 31)
        Me.chk3N.TabIndex = 12
        Me.chk3N.Text = "-3"
        Me.chk3N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk5N
        '
        Me.chk5N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk5N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk5N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk5N.Location = New System.Drawing.Point(160, 31)
        Me.chk5N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk5N.Name = "chk5N"
        Me.chk5N.Size = New System.Drawing.Size(32, 31)
        Me.chk5N.TabIndex = 14
        Me.chk5N.Text = "-5"
        Me.chk5N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk5
        '
        Me.chk5.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk5.Location = New System.Drawing.Point(160, 0)
        Me.chk5.Margin = New System.Windows.Forms.Padding(0)
        Me.chk5.Name = "chk5"
        Me.chk5.Size = New System.Drawing.Size(32, 31)
        Me.chk5.TabIndex = 5
        Me.chk5.Text = "5"
        Me.chk5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk4N
        '
        Me.chk4N.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk4N.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk4N.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk4N.Location = New System.Drawing.Point(128, 31)
        Me.chk4N.Margin = New System.Windows.Forms.Padding(0)
        Me.chk4N.Name = "chk4N"
        Me.chk4N.Size = New System.Drawing.Size(32, 31)
        Me.chk4N.TabIndex = 13
        Me.chk4N.Text = "-4"
        Me.chk4N.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk4
        '
        Me.chk4.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk4.Location = New System.Drawing.Point(128, 0)
        Me.chk4.Margin = New System.Windows.Forms.Padding(0)
        Me.chk4.Name = "chk4"
        Me.chk4.Size = New System.Drawing.Size(32, 31)
        Me.chk4.TabIndex = 4
        Me.chk4.Text = "4"
        Me.chk4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk3
        '
        Me.chk3.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk3.Location = New System.Drawing.Point(96, 0)
        Me.chk3.Margin = New System.Windows.Forms.Padding(0)
        Me.chk3.Name = "chk3"
        Me.chk3.Size = New System.Drawing.Size(32, 31)
        Me.chk3.TabIndex = 3
        Me.chk3.Text = "3"
        Me.chk3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk1
        '
        Me.chk1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk1.Location = New System.Drawing.Point(32, 0)
        Me.chk1.Margin = New System.Windows.Forms.Padding(0)
        Me.chk1.Name = "chk1"
        Me.chk1.Size = New System.Drawing.Size(32, 31)
        Me.chk1.TabIndex = 1
        Me.chk1.Text = "1"
        Me.chk1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk2
        '
        Me.chk2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk2.Location = New System.Drawing.Point(64, 0)
        Me.chk2.Margin = New System.Windows.Forms.Padding(0)
        Me.chk2.Name = "chk2"
        Me.chk2.Size = New System.Drawing.Size(32, 31)
        Me.chk2.TabIndex = 2
        Me.chk2.Text = "2"
        Me.chk2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonSelectAll
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.ButtonSelectAll, 5)
        Me.ButtonSelectAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonSelectAll.Location = New System.Drawing.Point(160, 62)
        Me.ButtonSelectAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.Size = New System.Drawing.Size(161, 31)
        Me.ButtonSelectAll.TabIndex = 20
        Me.ButtonSelectAll.Text = "Select All"
        Me.ButtonSelectAll.UseVisualStyleBackColor = True
        '
        'EditorExponentsControl2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(300, 0)
        Me.Name = "EditorExponentsControl2"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Size = New System.Drawing.Size(327, 130)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
