''' <summary>
''' A dialog for editing two numbers in TextBox1 and TextBox2. Keystrokes are limited to digits and
''' control characters. Each time the form is activated, the first box gets focus with its text
''' selected. When the form closes with OK, each box must parse as a Decimal; otherwise the close is
''' cancelled and the failing box is focused. TextBoxArray is filled in the constructor and gives
''' IsValidEdit its order of boxes.
''' </summary>
Public Class BasicAdditionEditor
    Inherits System.Windows.Forms.Form

    Friend TextBoxArray As System.Windows.Forms.TextBox()

    Public Sub New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        Dim systemFont As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the message-box font's family and style but fixes the size at 9 points.
        Me.Font = New System.Drawing.Font(systemFont.Name, 9.0!, systemFont.Style)

        ' Add any initialization after the InitializeComponent() call.
        TextBoxArray = New System.Windows.Forms.TextBox() {Me.TextBox1, Me.TextBox2}
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim numberOnly As Boolean = True
        ' Select Case True: the first Case whose test is True wins, so digits and control keys
        ' such as Backspace pass through and every other key, including a decimal point or minus
        ' sign, is discarded.
        Select Case numberOnly
            Case (Char.IsNumber(e.KeyChar))
                e.Handled = False
            Case (Char.IsControl(e.KeyChar))
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim decTmp As Decimal
        For i = 0 To Me.TextBoxArray.Length - 1
            ' Checks boxes in array order and stops at the first failure; an empty box fails too,
            ' because TryParse rejects it.
            If Not (Decimal.TryParse(Me.TextBoxArray(i).Text, decTmp)) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                Me.TextBoxArray(i).SelectionStart = 0
                Me.TextBoxArray(i).SelectionLength = 20
                Me.TextBoxArray(i).Focus()
                Return False
            End If
        Next i
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Validation only runs for an OK result; other results close without checks, and
            ' setting Cancel keeps the dialog open for correction.
            If Not (IsValidEdit()) Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
