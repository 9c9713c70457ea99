''' <summary>
''' Edits the two whole numbers of one exercise: the base (TextBox1) and the exponent (TextBox2) of
''' an Exponents exercise, or the two values of a greatest common factor or lowest common multiple
''' exercise.
''' </summary>
Public Class TwoNumberEditor

    Private _allowNegative As Boolean
    ''' <summary>
    ''' Whether the minus sign may be typed (Exponents); otherwise only digits.
    ''' </summary>
    Public Property AllowNegative() As Boolean
        Get
            Return _allowNegative
        End Get
        Set(ByVal value As Boolean)
            _allowNegative = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        Dim font1 As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(font1.Name, 9.0!, font1.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar), Char.IsControl(e.KeyChar), AllowNegative AndAlso e.KeyChar = "-"c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Pasted text skips the key filter, so the values are checked again on OK.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        If Not Integer.TryParse(TextBox1.Text.Trim(), value) OrElse Not Integer.TryParse(TextBox2.Text.Trim(), value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
    End Sub

End Class
