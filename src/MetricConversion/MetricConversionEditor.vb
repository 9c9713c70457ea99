' Implements the dialog used to type a new value to convert. On construction it takes the system
' message-box font family and style at 9 points. Each time the form is activated, all text in
' TextBox1 is selected. Keystrokes are filtered to digits, control keys and the decimal separator.
' A close with an OK result is validated, and the form stays open until the text parses as a
' non-negative decimal.
Namespace MetricConversion
Public Class MetricConversionEditor
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim messageSystemFont As Font = SystemFonts.MessageBoxFont
        ' Only the size is fixed at 9 points, so the dialog follows the user's system font face
        ' and style.
        Me.Font = New Font(messageSystemFont.Name, 9.0F, messageSystemFont.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object,
                                   e As System.EventArgs) Handles Me.Activated
        ' Selecting all of the text means the first keystroke replaces the preset value instead of
        ' adding to it.
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object,
                                  e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Valid characters are numbers, decimal mark, and backspace (control).
        Dim acceptKeystroke As Boolean = True
        ' Select Case True runs the first branch whose test is True. For example, "7" matches
        ' IsNumber and leaves Handled False, so it is kept. "x" falls to Case Else, which sets
        ' Handled True, so the key is discarded.
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = Not acceptKeystroke
            ' Control characters such as backspace must get through, or the user could not delete
            ' text.
            Case Char.IsControl(e.KeyChar)
                e.Handled = Not acceptKeystroke
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = Not acceptKeystroke
            Case Else
                e.Handled = acceptKeystroke
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim measureValue As Decimal
        ' TryParse runs on the trimmed text with the current culture, so blank text is rejected
        ' here.
        If Not Decimal.TryParse(TextBox1.Text.Trim, measureValue) Then
            MsgBox("Not a valid number.",
                   MsgBoxStyle.Exclamation,
                   Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If
        ' This check only runs after TryParse succeeded, so the trimmed text has at least one
        ' character for Substring.
        If Me.TextBox1.Text.Trim.Substring(0, 1) = "-" Then
            MsgBox("Value cannot be negative.",
                   MsgBoxStyle.Exclamation,
                   Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object,
                                     e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only an OK result is validated; Cancel or the close box closes the form without any
        ' check.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                ' Cancelling keeps ShowDialog from returning until the entry is valid or the user
                ' closes without OK.
                e.Cancel = True ' cancel closing
            End If
        End If
    End Sub

End Class
End Namespace
