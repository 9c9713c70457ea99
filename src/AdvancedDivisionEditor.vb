''' <summary>
''' Dialog that collects a dividend and a divisor as text. Keystrokes are limited to digits, control
''' keys, the decimal separator and minus, and both entries are checked only when the form closes
''' with OK. The caller fills TextBoxArray by index, shows the form modally, and reads the boxes
''' back only when the result is OK. A failed check cancels the close, so the dialog stays open.
''' </summary>
Public Class AdvancedDivisionEditor

    Friend TextBoxArray() As TextBox

    Public Sub New()
        InitializeComponent()
        Dim currentfont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Me.Font = New Font(currentfont.Name, 9, currentfont.Style)
        ' Index 0 is TextBox1 and index 1 is TextBox2, and callers fill and read the boxes in that
        ' order.
        Me.TextBoxArray = New TextBox() {TextBox1, TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        ' Filtering only limits which characters can be typed, so text such as "1-2" still gets
        ' through and is caught when IsValidEdit reparses on close.
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case CStr(e.KeyChar) = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub


#Region "Validations"
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim value As Decimal

        For i = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(i).Text, value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next

        ' TextBox2 is the divisor, and Parse cannot fail here because the loop above has already
        ' checked every box.
        If Decimal.Parse(Me.TextBox2.Text) = 0 Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox2.SelectionStart = 0
            Me.TextBox2.SelectionLength = 20
            Me.TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

#End Region

    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only OK closes are validated; any other close goes through without checks.
            If Not IsValidEdit() Then
                'must set cancel to true in this event, setting the dialogresult to None is not enough!
                e.Cancel = True
            End If
        End If
    End Sub

End Class
