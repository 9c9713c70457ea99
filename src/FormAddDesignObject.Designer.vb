<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormAddDesignObject
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.ButtonOk = New System.Windows.Forms.Button()
    Me.ButtonCancel = New System.Windows.Forms.Button()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.PictureBoxThumbnail = New System.Windows.Forms.PictureBox()
    Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
    Me.TextBoxName = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
    CType(Me.PictureBoxThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelEx1.SuspendLayout()
    Me.PanelEx2.SuspendLayout()
    Me.SuspendLayout()
    '
    'ButtonOk
    '
    Me.ButtonOk.Enabled = False
    Me.ButtonOk.Location = New System.Drawing.Point(224, 346)
    Me.ButtonOk.Name = "ButtonOk"
    Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
    Me.ButtonOk.TabIndex = 1
    Me.ButtonOk.Text = "&OK"
    Me.ButtonOk.UseVisualStyleBackColor = True
    '
    'ButtonCancel
    '
    Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.ButtonCancel.Location = New System.Drawing.Point(319, 346)
    Me.ButtonCancel.Name = "ButtonCancel"
    Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
    Me.ButtonCancel.TabIndex = 2
    Me.ButtonCancel.Text = "&Cancel"
    Me.ButtonCancel.UseVisualStyleBackColor = True
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(9, 10)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(191, 15)
    Me.Label2.TabIndex = 0
    Me.Label2.Text = "Type a name for this design group:"
    '
    'PictureBoxThumbnail
    '
    Me.PictureBoxThumbnail.BackColor = System.Drawing.Color.White
    Me.PictureBoxThumbnail.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PictureBoxThumbnail.Location = New System.Drawing.Point(1, 1)
    Me.PictureBoxThumbnail.Name = "PictureBoxThumbnail"
    Me.PictureBoxThumbnail.Size = New System.Drawing.Size(202, 241)
    Me.PictureBoxThumbnail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.PictureBoxThumbnail.TabIndex = 5
    Me.PictureBoxThumbnail.TabStop = False
    '
    'PanelEx1
    '
    Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
    Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
    Me.PanelEx1.Controls.Add(Me.PictureBoxThumbnail)
    Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
    Me.PanelEx1.Location = New System.Drawing.Point(102, 66)
    Me.PanelEx1.Name = "PanelEx1"
    Me.PanelEx1.Padding = New System.Windows.Forms.Padding(1)
    Me.PanelEx1.Size = New System.Drawing.Size(204, 243)
    Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
    Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
    Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
    Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
    Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
    Me.PanelEx1.Style.GradientAngle = 90
    Me.PanelEx1.TabIndex = 2
    Me.PanelEx1.Text = "PanelEx1"
    '
    'TextBoxName
    '
    Me.TextBoxName.BackColor = System.Drawing.Color.White
    '
    '
    '
    Me.TextBoxName.Border.Class = "TextBoxBorder"
    Me.TextBoxName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxName.DisabledBackColor = System.Drawing.Color.White
    Me.TextBoxName.ForeColor = System.Drawing.Color.Black
    Me.TextBoxName.Location = New System.Drawing.Point(12, 31)
    Me.TextBoxName.MaxLength = 50
    Me.TextBoxName.Name = "TextBoxName"
    Me.TextBoxName.Size = New System.Drawing.Size(376, 23)
    Me.TextBoxName.TabIndex = 1
    '
    'PanelEx2
    '
    Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
    Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
    Me.PanelEx2.Controls.Add(Me.Label2)
    Me.PanelEx2.Controls.Add(Me.TextBoxName)
    Me.PanelEx2.Controls.Add(Me.PanelEx1)
    Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
    Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Top
    Me.PanelEx2.Location = New System.Drawing.Point(5, 5)
    Me.PanelEx2.Name = "PanelEx2"
    Me.PanelEx2.Size = New System.Drawing.Size(404, 324)
    Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
    Me.PanelEx2.Style.BackColor1.Color = System.Drawing.Color.White
    Me.PanelEx2.Style.BackColor2.Color = System.Drawing.Color.White
    Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
    Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
    Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
    Me.PanelEx2.Style.GradientAngle = 90
    Me.PanelEx2.TabIndex = 0
    '
    'FormAddDesignObject
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.CancelButton = Me.ButtonCancel
    Me.ClientSize = New System.Drawing.Size(414, 381)
    Me.Controls.Add(Me.PanelEx2)
    Me.Controls.Add(Me.ButtonCancel)
    Me.Controls.Add(Me.ButtonOk)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FormAddDesignObject"
    Me.Padding = New System.Windows.Forms.Padding(5)
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Add Design Group"
    CType(Me.PictureBoxThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelEx1.ResumeLayout(False)
    Me.PanelEx2.ResumeLayout(False)
    Me.PanelEx2.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ButtonOk As System.Windows.Forms.Button
  Friend WithEvents ButtonCancel As System.Windows.Forms.Button
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents PictureBoxThumbnail As System.Windows.Forms.PictureBox
  Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
  Friend WithEvents TextBoxName As DevComponents.DotNetBar.Controls.TextBoxX
  Friend WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
End Class
