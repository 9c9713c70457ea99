<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNumbering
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNumbering))
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.RadioButtonByColumn = New System.Windows.Forms.RadioButton()
        Me.RadioButtonByRow = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ColorPickerButton1 = New DevComponents.DotNetBar.ColorPickerButton()
        Me.ComboBoxExFont = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.LabelSampleText = New DevComponents.DotNetBar.LabelX()
        Me.LabelFont = New System.Windows.Forms.Label()
        Me.ComboBoxExStyles = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.LabelFontStyle = New System.Windows.Forms.Label()
        Me.ComboBoxExSizes = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.LabelFontSize = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButtonStyleParenthesis = New System.Windows.Forms.RadioButton()
        Me.RadioButtonStylePeriod = New System.Windows.Forms.RadioButton()
        Me.RadioButtonStyleCircle = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButtonSystemDocument = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSystemExerciseSetLetterOnly = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSystemNone = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSystemExerciseSet = New System.Windows.Forms.RadioButton()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelEx1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.Label3)
        Me.PanelEx1.Controls.Add(Me.Panel4)
        Me.PanelEx1.Controls.Add(Me.Panel3)
        Me.PanelEx1.Controls.Add(Me.ColorPickerButton1)
        Me.PanelEx1.Controls.Add(Me.ComboBoxExFont)
        Me.PanelEx1.Controls.Add(Me.PanelEx2)
        Me.PanelEx1.Controls.Add(Me.LabelFont)
        Me.PanelEx1.Controls.Add(Me.ComboBoxExStyles)
        Me.PanelEx1.Controls.Add(Me.LabelFontStyle)
        Me.PanelEx1.Controls.Add(Me.ComboBoxExSizes)
        Me.PanelEx1.Controls.Add(Me.LabelFontSize)
        Me.PanelEx1.Controls.Add(Me.Label8)
        Me.PanelEx1.Controls.Add(Me.Label9)
        Me.PanelEx1.Controls.Add(Me.Label2)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Controls.Add(Me.Panel2)
        Me.PanelEx1.Controls.Add(Me.Panel1)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx1.Location = New System.Drawing.Point(5, 5)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(607, 368)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(10, 272)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Numbering direction:"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.RadioButtonByColumn)
        Me.Panel4.Controls.Add(Me.RadioButtonByRow)
        Me.Panel4.Location = New System.Drawing.Point(14, 291)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(140, 61)
        Me.Panel4.TabIndex = 5
        '
        'RadioButtonByColumn
        '
        Me.RadioButtonByColumn.AutoSize = True
        Me.RadioButtonByColumn.Location = New System.Drawing.Point(3, 30)
        Me.RadioButtonByColumn.Name = "RadioButtonByColumn"
        Me.RadioButtonByColumn.Size = New System.Drawing.Size(82, 19)
        Me.RadioButtonByColumn.TabIndex = 1
        Me.RadioButtonByColumn.Text = "By c&olumn"
        Me.RadioButtonByColumn.UseVisualStyleBackColor = True
        '
        'RadioButtonByRow
        '
        Me.RadioButtonByRow.AutoSize = True
        Me.RadioButtonByRow.Checked = True
        Me.RadioButtonByRow.Location = New System.Drawing.Point(3, 3)
        Me.RadioButtonByRow.Name = "RadioButtonByRow"
        Me.RadioButtonByRow.Size = New System.Drawing.Size(61, 19)
        Me.RadioButtonByRow.TabIndex = 0
        Me.RadioButtonByRow.TabStop = True
        Me.RadioButtonByRow.Text = "By ro&w"
        Me.RadioButtonByRow.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Panel3.Location = New System.Drawing.Point(197, 13)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(2, 346)
        Me.Panel3.TabIndex = 6
        '
        'ColorPickerButton1
        '
        Me.ColorPickerButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ColorPickerButton1.AutoExpandOnClick = True
        Me.ColorPickerButton1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ColorPickerButton1.Image = CType(resources.GetObject("ColorPickerButton1.Image"), System.Drawing.Image)
        Me.ColorPickerButton1.Location = New System.Drawing.Point(272, 121)
        Me.ColorPickerButton1.Name = "ColorPickerButton1"
        Me.ColorPickerButton1.SelectedColorImageRectangle = New System.Drawing.Rectangle(2, 2, 12, 12)
        Me.ColorPickerButton1.Size = New System.Drawing.Size(43, 27)
        Me.ColorPickerButton1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ColorPickerButton1.TabIndex = 14
        '
        'ComboBoxExFont
        '
        Me.ComboBoxExFont.DisplayMember = "Text"
        Me.ComboBoxExFont.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ComboBoxExFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExFont.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxExFont.FormattingEnabled = True
        Me.ComboBoxExFont.IntegralHeight = False
        Me.ComboBoxExFont.ItemHeight = 17
        Me.ComboBoxExFont.Location = New System.Drawing.Point(271, 28)
        Me.ComboBoxExFont.MaxDropDownItems = 12
        Me.ComboBoxExFont.MaximumSize = New System.Drawing.Size(429, 0)
        Me.ComboBoxExFont.Name = "ComboBoxExFont"
        Me.ComboBoxExFont.Size = New System.Drawing.Size(319, 23)
        Me.ComboBoxExFont.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxExFont.TabIndex = 8
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx2.Controls.Add(Me.LabelSampleText)
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Location = New System.Drawing.Point(271, 155)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelEx2.Size = New System.Drawing.Size(320, 69)
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.DockSiteBackColor2
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 20
        Me.PanelEx2.Text = "PanelEx2"
        '
        'LabelSampleText
        '
        Me.LabelSampleText.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.LabelSampleText.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.LabelSampleText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelSampleText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelSampleText.Location = New System.Drawing.Point(1, 1)
        Me.LabelSampleText.Name = "LabelSampleText"
        Me.LabelSampleText.Size = New System.Drawing.Size(318, 67)
        Me.LabelSampleText.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelSampleText.TabIndex = 0
        Me.LabelSampleText.Text = "AaBbCcXxYyZz"
        Me.LabelSampleText.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'LabelFont
        '
        Me.LabelFont.AutoSize = True
        Me.LabelFont.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelFont.Location = New System.Drawing.Point(211, 33)
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.Size = New System.Drawing.Size(34, 15)
        Me.LabelFont.TabIndex = 7
        Me.LabelFont.Text = "Font:"
        '
        'ComboBoxExStyles
        '
        Me.ComboBoxExStyles.DisplayMember = "Text"
        Me.ComboBoxExStyles.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExStyles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExStyles.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxExStyles.FormattingEnabled = True
        Me.ComboBoxExStyles.ItemHeight = 17
        Me.ComboBoxExStyles.Location = New System.Drawing.Point(271, 61)
        Me.ComboBoxExStyles.Name = "ComboBoxExStyles"
        Me.ComboBoxExStyles.Size = New System.Drawing.Size(125, 23)
        Me.ComboBoxExStyles.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxExStyles.TabIndex = 10
        '
        'LabelFontStyle
        '
        Me.LabelFontStyle.AutoSize = True
        Me.LabelFontStyle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelFontStyle.Location = New System.Drawing.Point(211, 66)
        Me.LabelFontStyle.Name = "LabelFontStyle"
        Me.LabelFontStyle.Size = New System.Drawing.Size(35, 15)
        Me.LabelFontStyle.TabIndex = 9
        Me.LabelFontStyle.Text = "Style:"
        '
        'ComboBoxExSizes
        '
        Me.ComboBoxExSizes.DisplayMember = "Text"
        Me.ComboBoxExSizes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExSizes.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxExSizes.FormattingEnabled = True
        Me.ComboBoxExSizes.ItemHeight = 17
        Me.ComboBoxExSizes.Location = New System.Drawing.Point(271, 91)
        Me.ComboBoxExSizes.MaxLength = 2
        Me.ComboBoxExSizes.Name = "ComboBoxExSizes"
        Me.ComboBoxExSizes.Size = New System.Drawing.Size(73, 23)
        Me.ComboBoxExSizes.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxExSizes.TabIndex = 12
        '
        'LabelFontSize
        '
        Me.LabelFontSize.AutoSize = True
        Me.LabelFontSize.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelFontSize.Location = New System.Drawing.Point(211, 96)
        Me.LabelFontSize.Name = "LabelFontSize"
        Me.LabelFontSize.Size = New System.Drawing.Size(30, 15)
        Me.LabelFontSize.TabIndex = 11
        Me.LabelFontSize.Text = "Size:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(211, 156)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 15)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Sample:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(211, 127)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 15)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Color:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(10, 158)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Numbering style:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(10, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Numbering system:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButtonStyleParenthesis)
        Me.Panel2.Controls.Add(Me.RadioButtonStylePeriod)
        Me.Panel2.Controls.Add(Me.RadioButtonStyleCircle)
        Me.Panel2.Location = New System.Drawing.Point(14, 177)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(140, 83)
        Me.Panel2.TabIndex = 3
        '
        'RadioButtonStyleParenthesis
        '
        Me.RadioButtonStyleParenthesis.AutoSize = True
        Me.RadioButtonStyleParenthesis.Location = New System.Drawing.Point(3, 30)
        Me.RadioButtonStyleParenthesis.Name = "RadioButtonStyleParenthesis"
        Me.RadioButtonStyleParenthesis.Size = New System.Drawing.Size(85, 19)
        Me.RadioButtonStyleParenthesis.TabIndex = 1
        Me.RadioButtonStyleParenthesis.Text = "Paren&thesis"
        Me.RadioButtonStyleParenthesis.UseVisualStyleBackColor = True
        '
        'RadioButtonStylePeriod
        '
        Me.RadioButtonStylePeriod.AutoSize = True
        Me.RadioButtonStylePeriod.Checked = True
        Me.RadioButtonStylePeriod.Location = New System.Drawing.Point(3, 3)
        Me.RadioButtonStylePeriod.Name = "RadioButtonStylePeriod"
        Me.RadioButtonStylePeriod.Size = New System.Drawing.Size(59, 19)
        Me.RadioButtonStylePeriod.TabIndex = 0
        Me.RadioButtonStylePeriod.TabStop = True
        Me.RadioButtonStylePeriod.Text = "&Period"
        Me.RadioButtonStylePeriod.UseVisualStyleBackColor = True
        '
        'RadioButtonStyleCircle
        '
        Me.RadioButtonStyleCircle.AutoSize = True
        Me.RadioButtonStyleCircle.Location = New System.Drawing.Point(3, 57)
        Me.RadioButtonStyleCircle.Name = "RadioButtonStyleCircle"
        Me.RadioButtonStyleCircle.Size = New System.Drawing.Size(55, 19)
        Me.RadioButtonStyleCircle.TabIndex = 2
        Me.RadioButtonStyleCircle.Text = "&Circle"
        Me.RadioButtonStyleCircle.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButtonSystemDocument)
        Me.Panel1.Controls.Add(Me.RadioButtonSystemExerciseSetLetterOnly)
        Me.Panel1.Controls.Add(Me.RadioButtonSystemNone)
        Me.Panel1.Controls.Add(Me.RadioButtonSystemExerciseSet)
        Me.Panel1.Location = New System.Drawing.Point(14, 31)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(176, 115)
        Me.Panel1.TabIndex = 1
        '
        'RadioButtonSystemDocument
        '
        Me.RadioButtonSystemDocument.AutoSize = True
        Me.RadioButtonSystemDocument.Checked = True
        Me.RadioButtonSystemDocument.Location = New System.Drawing.Point(3, 30)
        Me.RadioButtonSystemDocument.Name = "RadioButtonSystemDocument"
        Me.RadioButtonSystemDocument.Size = New System.Drawing.Size(81, 19)
        Me.RadioButtonSystemDocument.TabIndex = 1
        Me.RadioButtonSystemDocument.TabStop = True
        Me.RadioButtonSystemDocument.Text = "&Document"
        Me.RadioButtonSystemDocument.UseVisualStyleBackColor = True
        '
        'RadioButtonSystemExerciseSetLetterOnly
        '
        Me.RadioButtonSystemExerciseSetLetterOnly.AutoSize = True
        Me.RadioButtonSystemExerciseSetLetterOnly.Location = New System.Drawing.Point(3, 83)
        Me.RadioButtonSystemExerciseSetLetterOnly.Name = "RadioButtonSystemExerciseSetLetterOnly"
        Me.RadioButtonSystemExerciseSetLetterOnly.Size = New System.Drawing.Size(148, 19)
        Me.RadioButtonSystemExerciseSetLetterOnly.TabIndex = 3
        Me.RadioButtonSystemExerciseSetLetterOnly.Text = "Exercise set - &letter only"
        Me.RadioButtonSystemExerciseSetLetterOnly.UseVisualStyleBackColor = True
        '
        'RadioButtonSystemNone
        '
        Me.RadioButtonSystemNone.AutoSize = True
        Me.RadioButtonSystemNone.Location = New System.Drawing.Point(3, 3)
        Me.RadioButtonSystemNone.Name = "RadioButtonSystemNone"
        Me.RadioButtonSystemNone.Size = New System.Drawing.Size(54, 19)
        Me.RadioButtonSystemNone.TabIndex = 0
        Me.RadioButtonSystemNone.Text = "&None"
        Me.RadioButtonSystemNone.UseVisualStyleBackColor = True
        '
        'RadioButtonSystemExerciseSet
        '
        Me.RadioButtonSystemExerciseSet.AutoSize = True
        Me.RadioButtonSystemExerciseSet.Location = New System.Drawing.Point(3, 57)
        Me.RadioButtonSystemExerciseSet.Name = "RadioButtonSystemExerciseSet"
        Me.RadioButtonSystemExerciseSet.Size = New System.Drawing.Size(84, 19)
        Me.RadioButtonSystemExerciseSet.TabIndex = 2
        Me.RadioButtonSystemExerciseSet.Text = "&Exercise set"
        Me.RadioButtonSystemExerciseSet.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonCancel.Location = New System.Drawing.Point(521, 391)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonOK.Location = New System.Drawing.Point(427, 391)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'FormNumbering
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(617, 426)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.PanelEx1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormNumbering"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Numbering"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.PanelEx2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents RadioButtonSystemNone As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonStyleParenthesis As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonStylePeriod As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonStyleCircle As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonSystemDocument As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSystemExerciseSetLetterOnly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSystemExerciseSet As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColorPickerButton1 As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents ComboBoxExFont As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelSampleText As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents ComboBoxExStyles As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents LabelFontStyle As System.Windows.Forms.Label
    Friend WithEvents ComboBoxExSizes As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents LabelFontSize As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonByColumn As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonByRow As System.Windows.Forms.RadioButton
End Class
