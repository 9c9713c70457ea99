''' <summary>
''' A dialog for entering one whole number. When the form activates, the text box gets focus and its
''' whole content is selected so typing replaces it. Keystrokes that are neither numeric nor control
''' characters are discarded. When the form closes with an OK result, the text must parse as an
''' Integer; otherwise the close is cancelled and the text is reselected for correction.
''' </summary>
Public Class MultiplesEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim systemMessageFont As Font = SystemFonts.MessageBoxFont
        ' The system message-box font's family and style are kept, but the size is fixed at 9
        ' points.
        Me.Font = New Font(systemMessageFont.Name, 9, systemMessageFont.Style)
    End Sub
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim allow As Boolean = True
        ' Select Case True idiom: the first case whose expression is True wins. Control characters
        ' such as Backspace and Ctrl+V are let through, so pasted or over-long text can still be
        ' non-numeric and is checked again on close.
        Select Case allow
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim ok As Integer
        ' TryParse also fails on overflow, so ten typed digits such as 9999999999 are rejected
        ' here even though every key was accepted.
        If Integer.TryParse(TextBox1.Text, ok) = False Then
            MsgBox("Not a valid number.", vbOKOnly + vbExclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; Cancel or the close box leave the form without checking
        ' the text.
        If DialogResult = DialogResult.OK Then
            If IsValidEdit() = True Then
                'allow
            Else
                e.Cancel = True
            End If
        End If
    End Sub
End Class
