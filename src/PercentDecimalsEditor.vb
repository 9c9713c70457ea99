' Dialog for editing one mixed number through whole, numerator and denominator boxes. The caller
' calls Setup before showing it and AcquireEditedValues after OK. Keystrokes are limited to digits
' and control keys, and closing with OK is cancelled while IsValidEdit fails.
Imports ZallaLor.MathResourceStudio6.Fractions

Public Class PercentDecimalsEditor

    Public Sub New()
        InitializeComponent()
        Dim messageFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(messageFont.Name, 9, messageFont.Style)
    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Selects the whole-part text so typing replaces it.
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = 10
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        ' A zero whole part shows as blank; AcquireEditedValues turns blank back into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWhl1.KeyPress, txtNum1.KeyPress, _
        txtDen1.KeyPress
        ' With mode True, each comparison checks whether the test is true; control keys such as
        ' Backspace still pass. Char.IsNumber also accepts other numeric characters, which
        ' IsValidEdit's parsing still checks.
        Dim mode As Boolean = True
        If mode = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf mode = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The whole part may be blank, but the numerator and denominator must parse and be above zero;
    ''' the first box that fails gets focus.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim value As Integer
        If txtWhl1.Text <> String.Empty AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False
        End If
        If Not Integer.TryParse(txtNum1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtNum1)
            Return False
        Else
            If Not Integer.TryParse(txtDen1.Text, value) OrElse value <= 0 Then
                InvalidMessage(txtDen1)
                Return False
            Else
                Return True
            End If
        End If

    End Function

    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)
        Dim newFraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        Return newFraction
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only OK is validated; Cancel closes without checks.
        If DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
End Class
