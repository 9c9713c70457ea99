''' <summary>
''' Modal dialog for editing the two factors of a multiplication exercise as text. Keystrokes are
''' filtered to digits, control keys, the decimal separator and minus. When the dialog closes with
''' OK, every box must parse as a Decimal, or the close is cancelled and the first bad box is
''' selected. TextBoxArray gives callers indexed access to the boxes.
''' </summary>
Public Class AdvancedMultiplicationEditor
    Friend TextBoxArray() As TextBox
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Dim fontElement As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the family and style of the system message box font but fixes the size at 9
        ' points.
        Font = New Font(fontElement.Name, 9, fontElement.Style)
        ' The order matters: index 0 is the first factor and index 1 the second, matching
        ' NumberGroup.Numbers in the caller.
        TextBoxArray = {TextBox1, TextBox2}
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        Const GOOD As Boolean = True
        If GOOD = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf GOOD = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf GOOD = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf GOOD = (CStr(e.KeyChar) = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim output As Decimal
        For i = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(i).Text, output) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; Cancel or the close box closes without checking.
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
End Class
