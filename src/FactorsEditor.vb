''' <summary>
''' Dialog for editing one whole number in TextBox1, using the message-box font family at 9 points.
''' On activation it selects all the text, and KeyPress discards any key that is neither numeric nor
''' a control key. Closing with OK runs IsValidEdit, which cancels the close and reselects the text
''' when Integer.TryParse fails, for example on an empty box or a number too large for Integer.
''' </summary>
Public Class FactorsEditor

    Public Sub New()
        InitializeComponent()
        Dim font1 As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(font1.Name, 9.0!, font1.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length

    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim allowed As Boolean = True
        ' Select Case on True runs the first Case whose test is true.
        Select Case allowed
            Case = Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case = Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        If Not Integer.TryParse(TextBox1.Text, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult <> DialogResult.OK Then Exit Sub
        'Validate responses    
        If Not Me.IsValidEdit Then e.Cancel = True
    End Sub
End Class
