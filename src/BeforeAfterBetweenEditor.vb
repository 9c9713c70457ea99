''' <summary>
''' Dialog that edits a single integer in TextBox1. Keystrokes are filtered to digits and control
''' keys, and closing with OK is cancelled until the text parses as an Int32, so a caller that
''' receives OK gets parseable text.
''' </summary>
Public Class BeforeAfterBetweenEditor

    Public Sub New()
        InitializeComponent()
        Dim defaultFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(defaultFont.Name, 9, defaultFont.Style)
    End Sub

    ''' <summary>
    ''' Selects the whole text on each activation so that typing replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim AllowNegatives As Boolean = True
        ' Because AllowNegatives is True, the two comparisons pass digits and control keys such as
        ' Backspace; every other key is suppressed.
        If AllowNegatives = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf AllowNegatives = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        If Int32.TryParse(TextBox1.Text, value) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
