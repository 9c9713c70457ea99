Imports System.Windows.Forms

Public Class PercentBasicEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = New System.Drawing.Font(System.Drawing.SystemFonts.MessageBoxFont.Name, 9, System.Drawing.SystemFonts.MessageBoxFont.Style)
    End Sub

    ''' <summary>
    ''' Activated fires each time the dialog regains focus, so the percent text is reselected and
    ''' typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Only digit characters and control keys such as Backspace or Ctrl+V get through, so minus
    ''' signs and decimal points are dropped. Pasted text is not filtered here, which is why
    ''' IsValidEdit parses again.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Const LETS_HANDLE_THIS As Boolean = True

        ' Find out if we're dealing with a Number
        Select Case LETS_HANDLE_THIS = Char.IsNumber(e.KeyChar)
            Case True
                e.Handled = False
                Exit Sub
        End Select

        ' Find out if the Key is Control Key like Delete key
        Select Case LETS_HANDLE_THIS = Char.IsControl(e.KeyChar)
            Case True
                e.Handled = False
                Exit Sub
        End Select

        ' If we get here the key is one that we hadn't assumed should be processed
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Both boxes must parse as Int32, and empty text fails. Focus goes back to the percent box
    ''' whichever field failed.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim number As Integer
        If Int32.TryParse(Me.TextBox1.Text, number) = False _
        Or Int32.TryParse(Me.TextBox2.Text, number) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is checked, so Cancel and the close box always close. Setting e.Cancel
    ''' keeps the dialog open, so ShowDialog never returns OK with text that won't parse.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        If Me.IsValidEdit() = False Then
            e.Cancel = True
        End If
    End Sub

End Class
