Public Class ExpandedNotationEditor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim myFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message box font face and style but fixes the size at 9 points, so the
        ' designer layout, built at 9 point, still fits.
        Me.Font = New Font(myFont.Name, 9.0!, myFont.Style)

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' select default Textbox contents upon entry to editor
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim bAllow As Boolean = True
        ' bAllow is always True, so each test just asks whether the key is a digit, a control key
        ' or the decimal separator. Every other key is dropped, including the minus sign.
        If bAllow = Char.IsNumber(e.KeyChar) Then
            ' Digits are OK
            e.Handled = False
        ElseIf bAllow = Char.IsControl(e.KeyChar) Then
            ' Let the edit control handle control and non-printable characters
            e.Handled = False
        ElseIf bAllow = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            ' decimal separator OK
            e.Handled = False
        Else
            ' Consume this invalid key
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A failed TryParse exits first, so only a parsed value is checked for being negative.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim input As Decimal
        ' make sure it is a number at all
        If Not (Decimal.TryParse(TextBox1.Text.Trim(), input)) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        ' make sure it is not negative
        If (input < 0) Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()
            Return False
        End If
        ' make sure it does not have more than 3 decimal places
        If (input <> 0) Then
            Dim Remainder As Decimal = input - Decimal.Truncate(input)
            ' Negative values were rejected above, so only a fraction part above zero reaches this
            ' check. Whole numbers skip it.
            If (Remainder > 0) Then
                Dim sRemainder As String = CStr(Remainder)
                ' Example: 12.3456 leaves "0.3456", 6 characters, which is rejected. 12.345 leaves
                ' "0.345", 5 characters, which is accepted. A typed trailing zero keeps its place
                ' in a Decimal, so 1.2500 is rejected too.
                If (sRemainder.Length > 5) Then ' remember that Remainder likely has a leading zero and decimal point, so we are really looking for 3 decimal places
                    MsgBox("Decimal places cannot be greater than three.", MsgBoxStyle.Exclamation, Application.ProductName)
                    TextBox1.SelectionStart = 0
                    TextBox1.SelectionLength = 0
                    TextBox1.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is checked. Setting e.Cancel keeps the dialog open with the text intact.
    ''' Enter closes with OK through AcceptButton, so it is checked as well.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
