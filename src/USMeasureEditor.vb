' Dialog for entering a non-negative decimal value. Activation selects the text box's contents,
' each keystroke is filtered to digits, control keys and decimal separators, and an OK close
' validates the trimmed text. If that text is not a number or starts with a minus sign, a message
' is shown and the close is cancelled. The caller fills TextBox1 before ShowDialog and reads it
' back after OK.
Imports System.Windows.Forms

Public Class USMeasureEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        ' Add any initialization after the InitializeComponent() call.
        InitializeComponent()

        'Sets the default font for each individual editor.
        Dim msgBoxFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Me.Font = New Font(msgBoxFont.Name, 9.0F, msgBoxFont.Style)

    End Sub

    ''' <summary>
    ''' Selecting the whole text on every activation lets the first keystroke replace the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Setting e.Handled to True drops the character; digits, control characters such as
        ' Backspace, and whatever IsDecimalSeparator accepts pass through. A typed minus sign or
        ' letter is therefore ignored, but pasted text is not filtered here, which is why
        ' IsValidEdit checks again on close.
        Select Case Char.IsNumber(e.KeyChar)
            Case True : e.Handled = False
            Case Else
                Select Case Char.IsControl(e.KeyChar)
                    Case True : e.Handled = False
                    Case Else
                        Select Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                            Case True : e.Handled = False
                            Case Else : e.Handled = True
                        End Select
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' On failure it shows a message, puts the caret at the start with nothing selected, refocuses
    ''' the box and returns False.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        Select Case Decimal.TryParse(TextBox1.Text.Trim, value)
            Case True
            Case Else
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 0
                TextBox1.Focus()
                Return False
        End Select

        ' Substring(0, 1) cannot fail here because empty or blank text already failed TryParse
        ' above; "-0" parses as zero but is still rejected by this check.
        Select Case TextBox1.Text.Trim.Substring(0, 1)
            Case "-"
                MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 0
                TextBox1.Focus()
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Only OK closes are validated, so Cancel or the close box never check; setting e.Cancel keeps
    ''' the dialog open and ShowDialog does not return.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub

End Class
