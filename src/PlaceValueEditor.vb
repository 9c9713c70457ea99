' Small numeric entry dialog for a place value exercise. It limits typing to digits, control keys
' and the current decimal separator. When the dialog is closed with OK, the text must parse as a
' Decimal or the dialog stays open.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio6.MyMath

Public Class PlaceValueEditor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Uses the system message box font face and style at 9 points for the whole form.
        Dim dfont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(dfont.Name, 9, dfont.Style)
    End Sub

    ''' <summary>
    ''' Focuses the box and selects all of its text each time the form activates, so typing replaces
    ''' the current value.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim dec_sep As Char = Utilities.GetCurrentDecimalSeparator()

        ' Digits, control characters such as backspace and the culture's decimal separator pass
        ' through, and every other key is suppressed, including the minus sign.
        Select Case Char.IsNumber(e.KeyChar)
            Case True
                e.Handled = False
            Case False
                Select Case Char.IsControl(e.KeyChar)
                    Case True
                        e.Handled = False
                    Case False
                        Select Case e.KeyChar = dec_sep
                            Case True
                                e.Handled = False
                            Case False
                                e.Handled = True
                        End Select
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Parses with the current culture; on failure it warns the user, reselects the text and
    ''' returns focus for correction.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim retValue As Decimal
        If Decimal.TryParse(Me.TextBox1.Text, retValue) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Validation applies only to OK; cancelling the close keeps the form open with the invalid
    ''' text selected.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
