' Provides a small dialog for typing one numeric answer. Keystrokes are limited to digits, control
' keys, the decimal separator and a minus sign, and the full text must parse as a Decimal before
' OK can close the dialog.
Namespace Measurement
Public Class TemperatureConversionEditor

    Public Sub New()
        InitializeComponent()
        Dim userFont As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9.
        Me.Font = New Font(userFont.Name, 9, userFont.Style)
    End Sub

    ''' <summary>
    ''' Selects all existing text when the dialog activates, so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim allowNegatives = True

        ' Select Case on True runs the first case whose condition is true. Any key matching none
        ' of the cases is swallowed.
        Select Case allowNegatives
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            ' The minus sign is accepted anywhere, so text like "5-" can still be typed;
            ' IsValidEdit rejects it at close.
            Case CStr(e.KeyChar) = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Protected Overridable Function IsValidEdit() As Boolean
        Dim val As Decimal
        If Not Decimal.TryParse(Me.TextBox1.Text.Trim, val) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Only an OK close is validated. Cancelling the close keeps the dialog open with the invalid
    ''' text.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
End Namespace
