''' <summary>
''' What the editors of two whole numbers (Exponents, Greatest Common Factor, Lowest Common
''' Multiple) do alike: the message-box font at 9 points, the first box selected on showing, only
''' digits (and, where allowed, the minus sign) typed, and both numbers checked on OK.
''' </summary>
Public NotInheritable Class TwoNumberEditor

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gives editor that behaviour, for its boxes textBox1 and textBox2. Call after InitializeComponent.
    ''' </summary>
    Public Shared Sub Attach(ByVal editor As Form, ByVal textBox1 As TextBox, ByVal textBox2 As TextBox, ByVal allowMinus As Boolean)
        Dim font1 As Font = System.Drawing.SystemFonts.MessageBoxFont
        editor.Font = New Font(font1.Name, 9.0!, font1.Style)

        AddHandler editor.Activated, Sub()
                                         textBox1.Focus()
                                         textBox1.SelectionStart = 0
                                         textBox1.SelectionLength = textBox1.Text.Length
                                     End Sub

        Dim keyPress As KeyPressEventHandler = Sub(sender As Object, e As KeyPressEventArgs)
                                                   e.Handled = Not (Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse (allowMinus AndAlso e.KeyChar = "-"c))
                                               End Sub
        AddHandler textBox1.KeyPress, keyPress
        AddHandler textBox2.KeyPress, keyPress

        ' Pasted text skips the key filter, so the values are checked again on OK.
        AddHandler editor.FormClosing, Sub(sender As Object, e As FormClosingEventArgs)
                                           Dim value As Integer
                                           If editor.DialogResult = DialogResult.OK AndAlso (Not Integer.TryParse(textBox1.Text.Trim(), value) OrElse Not Integer.TryParse(textBox2.Text.Trim(), value)) Then
                                               MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                                               textBox1.Focus()
                                               e.Cancel = True
                                           End If
                                       End Sub
    End Sub

End Class
