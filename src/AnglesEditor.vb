' Dialog for entering a whole-number angle in degrees. On activation it selects the box's text so
' typing replaces it. Keystrokes are filtered to numeric and control characters. When closed with
' OK, it validates the text and blocks the close if that fails.
Partial Public Class AnglesEditor

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        'Set the sizeable font to match the current system font
        Dim sysFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(sysFont.Name, 9.0!, sysFont.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim AllowDecimal As Boolean = True
        Select Case True
            ' Select Case True picks the first test that holds; digits and control keys such as
            ' Backspace pass, and any other key is swallowed.
            Case Char.IsNumber(e.KeyChar) = AllowDecimal
                e.Handled = False
            Case Char.IsControl(e.KeyChar) = AllowDecimal
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim temp As Integer
        If Not Integer.TryParse(TextBox1.Text, temp) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Dim tValue As Integer = CInt(TextBox1.Text)
            Select Case tValue
                ' Accepts 1 to 359, so 0 and 360 are rejected; on failure the text is reselected
                ' for retyping.
                Case Is < 1, Is > 359
                    MsgBox("Not a valid angle value.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Application.ProductName)
                    TextBox1.SelectionStart = 0
                    TextBox1.SelectionLength = 20
                    TextBox1.Focus()
                    Return False
                Case Else
                    Return True
            End Select
        End If
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is checked, so Cancel always closes.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub

End Class
