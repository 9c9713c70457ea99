''' <summary>
''' Modal dialog for entering the whole number that a prime-numbers exercise works on. It uses the
''' system message-box font family and style at 9 points. Each time the form activates it selects
''' all the text, so typing replaces it. Keystrokes are filtered with a Select Case True block,
''' where the first matching Case wins, so only numeric characters and control keys such as
''' Backspace reach the box. When the dialog closes with OK, the text must parse as an Integer.
''' Otherwise a message is shown, the text is reselected and the close is cancelled, so a caller
''' that sees OK can convert the text directly.
''' </summary>
Public Class PrimeNumbersEditor

    Public Sub New()
        InitializeComponent()

        ' Force use of Windows MessageBox font.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Allow only numeric input.
        Const HANDLED As Boolean = True
        Const UNHANDLED As Boolean = False

        Select Case HANDLED
            Case Char.IsNumber(e.KeyChar)
                e.Handled = UNHANDLED
            Case Char.IsControl(e.KeyChar)
                e.Handled = UNHANDLED
            Case Else
                e.Handled = HANDLED
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        ' Check for invalid values in the editor's control(s) and reset focus if necessary.

        Dim intValue As Integer

        If Not Integer.TryParse(TextBox1.Text, intValue) Then
            MsgBox("Not a valid number.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle), Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Editor must return a proper value.
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
