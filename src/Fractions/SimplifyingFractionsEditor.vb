' Dialog for editing one fraction as a whole number, numerator and denominator. Setup fills the
' boxes, and key filtering limits typing to digits. Closing with OK runs validation that keeps the
' form open on bad input, and the caller then reads the result with AcquireEditedValues.
Namespace Fractions
Public Class SimplifyingFractionsEditor

    Public Sub New()
        InitializeComponent()    ' This call is required by the designer.
        Dim messageFont As Font = System.Drawing.SystemFonts.MessageBoxFont    ' Add any initialization after the InitializeComponent() call.
        Font = New Font(messageFont.Name, 9.0!, messageFont.Style)
    End Sub


    ''' <summary>
    ''' Selects the whole-number text each time the form activates, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) _
                                   Handles Me.Activated
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub


    ''' <summary> Initialize Exercise Editor </summary>
    Public Sub Setup(fraction As Fraction)

        If fraction Is Nothing Then Throw New ArgumentNullException(NameOf(fraction))

        ' A zero whole part is shown as an empty box.
        If fraction.CardinalNumber = 0 Then txtWhl1.Text = String.Empty Else txtWhl1.Text = CStr(fraction.CardinalNumber)
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)

    End Sub


    ''' <summary>
    ''' Digits and control keys such as Backspace pass through; other keys are swallowed, so minus
    ''' signs and decimal points cannot be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress _
        (ByVal sender As Object, ByVal e As KeyPressEventArgs) _
    Handles txtNum1.KeyPress, txtDen1.KeyPress, txtWhl1.KeyPress

        'Allow only numerical values in the text box

        Const validChars As Boolean = True

        If validChars = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf validChars = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Boxes are checked in order (numerator, denominator, whole number), and the first bad one
    ''' gets the message and focus.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        ' Numerator and denominator must be whole numbers other than 0. The whole number may be empty.
        Dim value As Integer
        If Not Integer.TryParse(txtNum1.Text, value) OrElse value = 0 Then
            InvalidMessage(txtNum1)
            Return False

        ElseIf Not Integer.TryParse(txtDen1.Text, value) OrElse value = 0 Then
            InvalidMessage(txtDen1)
            Return False

        ElseIf txtWhl1.Text <> String.Empty AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False

        Else
            Return True

        End If

    End Function


    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.",
                MsgBoxStyle.Exclamation,
                Application.ProductName)

        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()

    End Sub


    ''' <summary>
    ''' An empty whole part becomes 0 and is written back into the box, so CInt does not fail; this
    ''' should be called only after validation has passed.
    ''' </summary>
    Public Function AcquireEditedValues() As Fraction

        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

        Dim editedFraction As Fraction

        editedFraction = New Fraction(CInt(txtNum1.Text),
                                   CInt(txtDen1.Text), CInt(txtWhl1.Text))

        Return editedFraction

    End Function


    ''' <summary>
    ''' Only an OK close is validated; any other close goes ahead without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

        If Not IsValidEdit() Then e.Cancel = True

    End Sub


End Class
End Namespace
