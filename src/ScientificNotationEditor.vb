Imports System
Imports ZallaLor.MathResourceStudio6.MyMath

''' <summary>
''' Dialog for editing one numeric value; OK closes only when the text parses as a Decimal.
''' </summary>
Public Class ScientificNotationEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim btnFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Replaces the designer font with the system message box font at 9 points.
        Font = New Font(btnFont.Name, 9, btnFont.Style)
    End Sub

    ''' <summary>
    ''' Runs on every activation, including after a rejected OK, so the whole text is selected and
    ''' typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
    ''' <summary>
    ''' Filters characters only, not their position or count, so text like "1-2" still gets through
    ''' and is rejected when the dialog closes.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) _
         Handles TextBox1.KeyPress
        Const allow As Boolean = True
        'The key the user typed is a number.
        If allow = Char.IsNumber(e.KeyChar) Then
            e.Handled = False

            'The key the user typed is a control character (backspace, del, etc.).
        ElseIf allow = Char.IsControl(e.KeyChar) Then
            e.Handled = False

            'The key the user typed is a decimal.
        ElseIf allow = Utilities.IsDecimalSeparator(e.KeyChar) _
            Then
            e.Handled = False

            'The key the user typed is a negative sign.
        ElseIf allow = (e.KeyChar = "-") _
            Then
            e.Handled = False

            'Any other key.
        Else
            e.Handled = True
        End If
    End Sub
    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        ' Parsed with the current culture, matching the culture-based separator check on key
        ' press.
        If Not Decimal.TryParse(TextBox1.Text, value) Then
            MsgBox("Not a valid number.",
                   MsgBoxStyle.Exclamation,
                   Application.ProductName)
            TextBox1.SelectionStart = 0
            ' Exceeds MaxLength, so the whole text is selected.
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(sender As Object,
                                     e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles Me.FormClosing
        'If default DialogResult is OK validate entries on closing
        If DialogResult = DialogResult.OK Then
            'Make sure edit is valid. If it's not, don't close.
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
