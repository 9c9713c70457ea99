Option Explicit On
Option Infer Off

Public Class RomanNumeralsEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Use the current system font (which may vary from one computer to another)
        ' to keep MyEditor looking like the other additional forms, e.g., MsgBox, InputBox.
        Dim mySystemFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Set font to current system font instead of InitializeComponent's default setting
        Me.Font = New Font(mySystemFont.Name, 9, mySystemFont.Style)
    End Sub

    ''' <summary>
    ''' Selecting all the text means the first keystroke replaces the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'required here, not on gui designer
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Only digits and control keys get through. Char.IsNumber also accepts non-ASCII numeric
    ''' characters, and Ctrl+V passes as a control key, so IsValidEdit still checks the text on
    ''' close.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case True

            Case Char.IsNumber(e.KeyChar) = True
                'allow numbers
                e.Handled = False

            Case Char.IsControl(e.KeyChar) = True
                'allow control keys such as backspace and escape
                e.Handled = False

            Case Else
                'implement a filter for all other characters
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Empty text fails TryParse and is rejected. MaxLength 4 limits the input to 9999, which fits
    ''' in an Integer.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim result As Integer
        If Integer.TryParse(TextBox1.Text, result) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Cancelling the close keeps the dialog open so the user can correct the value. Only OK is
    ''' validated, so Cancel always closes.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
