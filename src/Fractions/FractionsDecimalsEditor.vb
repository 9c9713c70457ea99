' Edits a fraction given as a whole part, numerator and denominator in a modal dialog with three
' text boxes. Setup fills the boxes before the dialog is shown. The boxes accept only digit and
' control keystrokes, and IsValidEdit checks the text when the dialog closes with OK. Only after
' that check passes does AcquireEditedValues turn the text into a new Fraction.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Fractions
Public Class FractionsDecimalsEditor
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Dim myFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font's name and style but fixes its size at 9 points.
        Me.Font = New Font(myFont.Name, 9, myFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Every activation focuses the whole-number box and selects all of its text, so typing
        ' replaces the old value.
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = (txtWhl1.Text.Length)
    End Sub

    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        ' A zero whole part shows as an empty box, and AcquireEditedValues turns an empty box back
        ' into 0.
        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum1.KeyPress, txtWhl1.KeyPress, txtDen1.KeyPress
        Const WE_WANT_THIS_CHARACTER As Boolean = True
        With e
            ' Select Case True runs the first Case whose expression is True, so digits and control
            ' keys such as Backspace pass and every other key is swallowed.
            Select Case WE_WANT_THIS_CHARACTER
                Case Char.IsNumber(CChar(.KeyChar))
                    .Handled = False
                Case Char.IsControl(CChar(.KeyChar))
                    .Handled = False
                Case Else
                    .Handled = True
            End Select
        End With
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim value As Integer
        ' A blank whole part is allowed because it counts as zero, but numerator and denominator
        ' must parse and be above zero, so "0" or an empty denominator fails.
        If txtWhl1.Text <> "" AndAlso Not Integer.TryParse(txtWhl1.Text, value) Then
            InvalidMessage(txtWhl1)
            Return False
        End If

        If Not Integer.TryParse(txtNum1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtNum1)
            Return False
        End If

        If Not Integer.TryParse(txtDen1.Text, value) OrElse value <= 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If
        Return True
    End Function

    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        ' Integer text is at most 11 characters long, so a length of 20 covers any valid entry.
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    Public Function AcquireEditedValues() As Fraction
        ' The blank is written back as "0" so the CInt below cannot fail on it; the other two
        ' boxes rely on the check made in FormClosing.
        If txtWhl1.Text = String.Empty Then
            txtWhl1.Text = CStr(0)
        End If
        Dim fraction As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))
        Return (fraction)
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with OK is cancelled while a box holds no valid number or the numerator or
        ' denominator is blank or zero, so AcquireEditedValues only reads checked values. Closing
        ' with Cancel skips the check.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Not IsValidEdit() Then e.Cancel = True
    End Sub
End Class
End Namespace
