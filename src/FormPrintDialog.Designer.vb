<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrintDialog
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
        Me.LabelPrinter = New System.Windows.Forms.Label()
        Me.ComboBoxPrinter = New System.Windows.Forms.ComboBox()
        Me.LabelPages = New System.Windows.Forms.Label()
        Me.NumericUpDownFromPage = New System.Windows.Forms.NumericUpDown()
        Me.LabelToPage = New System.Windows.Forms.Label()
        Me.NumericUpDownToPage = New System.Windows.Forms.NumericUpDown()
        Me.ComboBoxItemPages = New System.Windows.Forms.ComboBox()
        Me.LabelDocumentCopies = New System.Windows.Forms.Label()
        Me.NumericUpDownDocumentCopies = New System.Windows.Forms.NumericUpDown()
        Me.LabelAnswerKeyCopies = New System.Windows.Forms.Label()
        Me.NumericUpDownAnswerKeyCopies = New System.Windows.Forms.NumericUpDown()
        Me.ComboBoxItemCollating = New System.Windows.Forms.ComboBox()
        Me.CheckBoxItemRegenerate = New System.Windows.Forms.CheckBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        CType(Me.NumericUpDownFromPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownToPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownDocumentCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownAnswerKeyCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelPrinter
        '
        Me.LabelPrinter.AutoSize = True
        Me.LabelPrinter.Location = New System.Drawing.Point(12, 15)
        Me.LabelPrinter.Name = "LabelPrinter"
        Me.LabelPrinter.Text = "&Printer:"
        '
        'ComboBoxPrinter
        '
        Me.ComboBoxPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPrinter.Location = New System.Drawing.Point(130, 12)
        Me.ComboBoxPrinter.Name = "ComboBoxPrinter"
        Me.ComboBoxPrinter.Size = New System.Drawing.Size(260, 23)
        Me.ComboBoxPrinter.TabIndex = 0
        '
        'LabelPages
        '
        Me.LabelPages.AutoSize = True
        Me.LabelPages.Location = New System.Drawing.Point(12, 50)
        Me.LabelPages.Name = "LabelPages"
        Me.LabelPages.Text = "Pages &from:"
        '
        'NumericUpDownFromPage
        '
        Me.NumericUpDownFromPage.Location = New System.Drawing.Point(130, 47)
        Me.NumericUpDownFromPage.Name = "NumericUpDownFromPage"
        Me.NumericUpDownFromPage.Size = New System.Drawing.Size(60, 23)
        Me.NumericUpDownFromPage.TabIndex = 1
        '
        'LabelToPage
        '
        Me.LabelToPage.AutoSize = True
        Me.LabelToPage.Location = New System.Drawing.Point(200, 50)
        Me.LabelToPage.Name = "LabelToPage"
        Me.LabelToPage.Text = "&to:"
        '
        'NumericUpDownToPage
        '
        Me.NumericUpDownToPage.Location = New System.Drawing.Point(230, 47)
        Me.NumericUpDownToPage.Name = "NumericUpDownToPage"
        Me.NumericUpDownToPage.Size = New System.Drawing.Size(60, 23)
        Me.NumericUpDownToPage.TabIndex = 2
        '
        'ComboBoxItemPages
        '
        Me.ComboBoxItemPages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxItemPages.Location = New System.Drawing.Point(130, 80)
        Me.ComboBoxItemPages.Name = "ComboBoxItemPages"
        Me.ComboBoxItemPages.Size = New System.Drawing.Size(160, 23)
        Me.ComboBoxItemPages.TabIndex = 3
        '
        'LabelDocumentCopies
        '
        Me.LabelDocumentCopies.AutoSize = True
        Me.LabelDocumentCopies.Location = New System.Drawing.Point(12, 118)
        Me.LabelDocumentCopies.Name = "LabelDocumentCopies"
        Me.LabelDocumentCopies.Text = "&Document copies:"
        '
        'NumericUpDownDocumentCopies
        '
        Me.NumericUpDownDocumentCopies.Location = New System.Drawing.Point(160, 115)
        Me.NumericUpDownDocumentCopies.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownDocumentCopies.Name = "NumericUpDownDocumentCopies"
        Me.NumericUpDownDocumentCopies.Size = New System.Drawing.Size(60, 23)
        Me.NumericUpDownDocumentCopies.TabIndex = 4
        Me.NumericUpDownDocumentCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LabelAnswerKeyCopies
        '
        Me.LabelAnswerKeyCopies.AutoSize = True
        Me.LabelAnswerKeyCopies.Location = New System.Drawing.Point(12, 150)
        Me.LabelAnswerKeyCopies.Name = "LabelAnswerKeyCopies"
        Me.LabelAnswerKeyCopies.Text = "&Answer key copies:"
        '
        'NumericUpDownAnswerKeyCopies
        '
        Me.NumericUpDownAnswerKeyCopies.Location = New System.Drawing.Point(160, 147)
        Me.NumericUpDownAnswerKeyCopies.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownAnswerKeyCopies.Name = "NumericUpDownAnswerKeyCopies"
        Me.NumericUpDownAnswerKeyCopies.Size = New System.Drawing.Size(60, 23)
        Me.NumericUpDownAnswerKeyCopies.TabIndex = 5
        '
        'ComboBoxItemCollating
        '
        Me.ComboBoxItemCollating.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxItemCollating.Location = New System.Drawing.Point(230, 115)
        Me.ComboBoxItemCollating.Name = "ComboBoxItemCollating"
        Me.ComboBoxItemCollating.Size = New System.Drawing.Size(160, 23)
        Me.ComboBoxItemCollating.TabIndex = 6
        '
        'CheckBoxItemRegenerate
        '
        Me.CheckBoxItemRegenerate.AutoSize = True
        Me.CheckBoxItemRegenerate.Location = New System.Drawing.Point(15, 185)
        Me.CheckBoxItemRegenerate.Name = "CheckBoxItemRegenerate"
        Me.CheckBoxItemRegenerate.TabIndex = 7
        Me.CheckBoxItemRegenerate.Text = "&Generate new exercises for each copy"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(234, 220)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.ButtonOK.TabIndex = 8
        Me.ButtonOK.Text = "&Print"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(315, 220)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "Cancel"
        '
        'FormPrintDialog
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(404, 260)
        Me.Controls.Add(Me.LabelPrinter)
        Me.Controls.Add(Me.ComboBoxPrinter)
        Me.Controls.Add(Me.LabelPages)
        Me.Controls.Add(Me.NumericUpDownFromPage)
        Me.Controls.Add(Me.LabelToPage)
        Me.Controls.Add(Me.NumericUpDownToPage)
        Me.Controls.Add(Me.ComboBoxItemPages)
        Me.Controls.Add(Me.LabelDocumentCopies)
        Me.Controls.Add(Me.NumericUpDownDocumentCopies)
        Me.Controls.Add(Me.LabelAnswerKeyCopies)
        Me.Controls.Add(Me.NumericUpDownAnswerKeyCopies)
        Me.Controls.Add(Me.ComboBoxItemCollating)
        Me.Controls.Add(Me.CheckBoxItemRegenerate)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrintDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print"
        CType(Me.NumericUpDownFromPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownToPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownDocumentCopies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownAnswerKeyCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelPrinter As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPages As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownFromPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelToPage As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownToPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxItemPages As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDocumentCopies As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownDocumentCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelAnswerKeyCopies As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownAnswerKeyCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxItemCollating As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxItemRegenerate As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
