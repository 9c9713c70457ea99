' Dialog for editing one division exercise, where the numerator and denominator boxes hold the
' fraction operand and the whole box holds the whole-number operand. Setup fills the boxes, and
' key filtering limits typing to digits and control keys. Closing with OK validates the inputs and
' cancels the close if any check fails. After an OK result, the caller reads the fraction with
' AcquireFraction1 and the whole number with AcquireFraction2; each writes 0 into an empty box
' before converting it.
Namespace Fractions

    Public Class DivisionWholeNumbersEditor

#Region "Constructor"

        Public Sub New()

            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.

            ' use the message box font
            Dim messageBoxFont As Font = Drawing.SystemFonts.MessageBoxFont
            ' Keeps the system message-box typeface and style but fixes the size at 9 points.
            Me.Font = New Drawing.Font(messageBoxFont.Name, 9, messageBoxFont.Style)

        End Sub

#End Region

#Region "Event Procedures"

        Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
            ' Starts the user on the numerator with its whole text selected, so typing replaces
            ' it.
            txtNum.Focus()
            'highlight the value
            txtNum.SelectionStart = 0
            txtNum.SelectionLength = txtNum.Text.Length
        End Sub

#End Region

#Region "Methods"

        Public Sub Setup(ByVal fraction As Fraction, ByVal wholeNumber As Integer)
            If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

            If fraction.CardinalNumber = 0 Then
                txtWhl.Text = String.Empty
            Else
                txtWhl.Text = fraction.CardinalNumber
            End If
            txtNum.Text = fraction.Numerator
            txtDen.Text = fraction.Denominator
            txtWhl.Text = wholeNumber
        End Sub

        Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNum.KeyPress, txtDen.KeyPress, txtWhl.KeyPress
            ' Digits and control characters such as Backspace pass through, and everything else is
            ' swallowed, so a minus sign or decimal point cannot be typed into any box.
            Const ALLOW_KEY As Boolean = True
            If Char.IsNumber(e.KeyChar) = ALLOW_KEY Then
                e.Handled = False ' ALLOW
            ElseIf Char.IsControl(e.KeyChar) = ALLOW_KEY Then
                e.Handled = False ' ALLOW
            Else
                e.Handled = True ' block everything else
            End If
        End Sub

        ''' <summary>
        ''' Checks the boxes in order and stops at the first failure, so only one message is shown.
        ''' The numerator and denominator must be non-empty and non-zero by Val, while the whole box
        ''' may hold 0.
        ''' </summary>
        Private Function IsValidEdit() As Boolean
            'Number cannot be nothing or zero
            If txtNum.Text.Trim = "" OrElse Val(txtNum.Text.Trim) = 0 Then
                InvalidMessage(txtNum)
                Return False
            End If

            'Denominator cannot be nothing or zero
            If txtDen.Text.Trim = "" OrElse Val(txtDen.Text.Trim) = 0 Then
                InvalidMessage(txtDen)
                Return False
            End If

            'Whole part cannot be nothing.
            If txtWhl.Text.Trim = "" Then
                InvalidMessage(txtWhl)
                Return False
            End If
            Return True
        End Function

        Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
            MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
            txtBox.SelectionStart = 0
            ' Selects up to the first 20 characters so the user can retype the rejected value.
            txtBox.SelectionLength = 20
            txtBox.Focus()
        End Sub

        Public Function AcquireFraction1() As Fraction
            Dim fraction As Fraction = Nothing
            'the textboxes are initialized as empty so make sure that a zero appears there instead if nothing
            'is entered.
            If txtNum.Text.Trim = String.Empty Then txtNum.Text = 0
            If txtDen.Text.Trim = String.Empty Then txtDen.Text = 0
            fraction = New Fraction(CInt(txtNum.Text.Trim), CInt(txtDen.Text.Trim), 0)
            Return fraction

        End Function

        Public Function AcquireFraction2() As Fraction
            Dim fraction As Fraction = Nothing
            If txtWhl.Text = String.Empty Then txtWhl.Text = 0
            fraction = New Fraction(0, 0, CInt(txtWhl.Text.Trim))
            Return fraction
        End Function

#End Region

#Region "Event Procedures"

        Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

            ' Validation only runs on an OK close, so Cancel or the close button exits unchecked;
            ' setting e.Cancel keeps the dialog open for correction.
            If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
            If IsValidEdit() = False Then e.Cancel = True

        End Sub

#End Region

    End Class
End Namespace
