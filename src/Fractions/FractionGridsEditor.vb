' Provides a dialog that edits a fraction's numerator and denominator in two text boxes. Setup
' fills the boxes, and key filtering allows only digits and control keys. When the dialog closes
' with OK, validation keeps it open if either box is empty or zero. AcquireEditedValues then
' builds a new Fraction from the text.
Namespace Fractions
Public Class FractionGridsEditor
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With SystemFonts.MessageBoxFont
            Font = New Font(.Name, 9, .Style)
        End With
    End Sub
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Selects the whole numerator on activation, so typing replaces it.
        txtNum1.Focus()
        txtNum1.SelectionStart = 0
        txtNum1.SelectionLength = txtNum1.Text.Length()
    End Sub
    Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException("fraction")
        End If

        txtNum1.Text = fraction.Numerator
        txtDen1.Text = fraction.Denominator
    End Sub
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _
        txtNum1.KeyPress, txtDen1.KeyPress

        Dim valid As Boolean = True
        ' Select Case on True runs the first case whose test is True. Digits and control keys such
        ' as Backspace pass, and every other key is swallowed.
        Select Case valid
            Case Char.IsNumber(e.KeyChar) : e.Handled = False
            Case Char.IsControl(e.KeyChar) : e.Handled = False
            Case Else : e.Handled = True

        End Select
    End Sub
    Private Function IsValidEdit() As Boolean
        ' Empty text and a zero value are rejected. MaxLength 2 keeps each value below 100.
        If txtNum1.Text = "" Or Val(txtNum1.Text) = 0 Then
            InvalidMessage(txtNum1)
            Return False
        End If

        If txtDen1.Text = "" Or Val(txtDen1.Text) = 0 Then
            InvalidMessage(txtDen1)
            Return False
        End If

        Return True
    End Function
    Private Shared Sub InvalidMessage(ByVal txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub
    Function AcquireEditedValues() As Fraction
        Return New Fraction(CType(txtNum1.Text, Integer), CType(txtDen1.Text, Integer), 0)
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Validation runs only for OK. Cancel closes without checks, and an invalid OK sets
        ' e.Cancel, which keeps the dialog open.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
