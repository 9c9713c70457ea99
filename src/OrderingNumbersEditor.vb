''' <summary>
''' Edits the numbers of one Ordering Numbers or Circle the Numbers exercise: one box per number, in order; the exercise enables the boxes it fills.
''' </summary>
Public Class OrderingNumbersEditor

    Private _textBoxArray() As TextBox
    Public ReadOnly Property TextBoxArray As TextBox()
        Get
            Return _textBoxArray
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        _textBoxArray = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10}
        Dim font1 As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(font1.Name, 9.0!, font1.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress, TextBox9.KeyPress, TextBox10.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar), Char.IsControl(e.KeyChar), e.KeyChar = "-"c, MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Empty boxes are allowed (the exercise skips them); any other text must be a number.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        For Each box As TextBox In _textBoxArray
            If box.Text <> String.Empty AndAlso Not Decimal.TryParse(box.Text, value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
    End Sub

End Class
