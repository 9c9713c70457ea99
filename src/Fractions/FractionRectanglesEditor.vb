' Provides a modal dialog for editing a fraction's numerator and denominator. The caller fills the
' boxes with Setup, shows the form, and after an OK result reads them back through
' AcquireEditedValues. Key filtering limits input to digits and control keys, and the closing
' handler runs IsValidEdit so an OK close is refused while either box is empty or zero.
Namespace Fractions
Public Class FractionRectanglesEditor

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim messageFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(messageFont.Name, 9.0F, messageFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'select the focus location
        txtNum1.Focus()
        ' Selecting all the numerator text lets the user type straight over it.
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        'display values in text boxes
        txtNum1.Text = fraction.Numerator
        txtDen1.Text = fraction.Denominator
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtDen1.KeyPress
        ' Control characters such as Backspace stay unhandled so editing keys work; anything else,
        ' including a minus sign or decimal point, is swallowed.
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        'test numerator
        If txtNum1.Text = "" Or Val(txtNum1.Text) = 0 Then
            InvalidMessage(txtNum1)
            Return False
        End If
        'test denominator
        If txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If

        'return true if no test failed and form is valid
        Return True
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        ' Relies on FormClosing having validated the boxes, so CInt only sees nonempty digit text.
        Return New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), 0)
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; any other close skips the checks.
        If Me.DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
