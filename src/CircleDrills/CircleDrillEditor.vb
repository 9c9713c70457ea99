' Modal dialog for editing a circle drill's target number. Keystrokes are filtered to digits,
' control keys, the culture's decimal separator and the minus sign. On an OK close the text must
' parse as a Decimal no greater than 9999, otherwise the close is cancelled; closing any other way
' skips the check.
Imports ZallaLor.MathResourceStudio6.My.Resources.Resources


Namespace CircleDrills
Public Class CircleDrillEditor
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim standard As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box typeface and style but fixes the size at 9 points.
        Font = New Font(standard.Name, 9, standard.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Selecting the whole text on activation means the first keystroke replaces the current
        ' target instead of appending to it.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' The filter does not check position or count, so text such as "1-2" can still be typed;
    ''' IsValidEdit catches such text when the dialog closes.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Allows numeric values, control keys, the decimal separator and the minus sign.
        Dim decimalSeparator As Char = MyMath.Utilities.GetCurrentDecimalSeparator()
        Select Case True
            Case Char.IsNumber(e.KeyChar) = True
                e.Handled = False
            Case Char.IsControl(e.KeyChar) = True
                '  Allow control keys, such as backspace.
                e.Handled = False
            Case e.KeyChar = decimalSeparator
                e.Handled = False
            Case e.KeyChar = "-"c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns False, after warning the user, for text Decimal.TryParse rejects or for a value
    ''' above 9999; negative values pass this check.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim i As Decimal
        If Not Decimal.TryParse(TextBox1.Text, i) Then
            Utilities.ShowWarningMessage(MessageNotValidNumber)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        If i > 9999 Then
            Utilities.ShowWarningMessage(MessageNumberCannotBeGreaterThan & " " & 9999)
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                ' Cancelling keeps the dialog open so the user can correct the text, and the
                ' caller then reads TextBox1 only after a valid OK close.
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
