' Modal editor dialog for a single fraction. Setup copies a Fraction's numerator and denominator
' into two text boxes, and key filtering limits typing to digits and control keys. Closing with OK
' is cancelled until both boxes hold positive integers, and callers then read the result through
' AcquireEditedValues.
Namespace Fractions
Public Class EquivalentFractionsEditor

    Public Sub New()
        InitializeComponent()
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Dim f As Font = SystemFonts.MessageBoxFont()
        Me.Font = New Font(f.Name, 9.0F, f.Style) 'MS Go UI Size
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length
    End Sub

    Public Sub Setup(fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) _
    Handles txtNum1.KeyPress, txtDen1.KeyPress
        Const allowIntegers As Boolean = True
        ' The constant is True, so digits pass here and control keys such as Backspace pass in the
        ' next branch; every other key is swallowed.
        If allowIntegers = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowIntegers = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        If Not IsPositiveInteger(txtNum1.Text) Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf Not IsPositiveInteger(txtDen1.Text) Then
            InvalidMessage(txtDen1)
            Return False
        Else
            Return True
        End If
    End Function

    Private Shared Function IsPositiveInteger(text As String) As Boolean
        Dim value As Integer
        ' Empty text, values outside Integer range, zero and negatives all fail, so "0" is
        ' rejected while "12" passes.
        Return Integer.TryParse(text, value) AndAlso value > 0
    End Function

    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation,
               Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        Dim totalSum As Fraction
        ' CInt is only safe here because FormClosing has already validated both boxes on an OK
        ' close; the order argument is always 0.
        totalSum = New Fraction(CInt(txtNum1.Text),
                                CInt(txtDen1.Text), 0)
        Return totalSum
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
End Namespace
