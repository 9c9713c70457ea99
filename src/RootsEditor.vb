''' <summary>
''' Dialog for editing one roots exercise, with TextBox1 holding the root degree and TextBox2 the
''' value. Keystroke filters limit what can be typed, and closing with OK runs IsValidEdit, which
''' keeps the dialog open until both fields parse and the root is between 2 and 6.
''' </summary>
Public Class RootsEditor

    Public Sub New()
        InitializeComponent()
        ' Uses the system message-box font face and style at a fixed 9 points.
        Dim messageFont As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(messageFont.Name, 9.0!, messageFont.Style)
    End Sub

    ''' <summary>
    ''' Selects all of the root text on activation so typing replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyInput As String = String.Empty
        Const controlflag As Boolean = True
        If Char.IsNumber(e.KeyChar) = controlflag Then
            keyInput = e.KeyChar
            ' Only the digits 2 through 6 are accepted, so other digits never reach the root box;
            ' control keys such as Backspace still pass.
            If keyInput = "2" OrElse keyInput = "3" OrElse keyInput = "4" OrElse keyInput = "5" OrElse keyInput = "6" Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        ElseIf Char.IsControl(e.KeyChar) = controlflag Then 'if control key such as erase pressed
            e.Handled = False 'allow
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any numeric character or control key is allowed; the value is checked only by IsValidEdit.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Const controlflag As Boolean = True
        If Char.IsNumber(e.KeyChar) = controlflag Then  'if number was pressed
            e.Handled = False 'allow
        ElseIf Char.IsControl(e.KeyChar) = controlflag Then 'if control key such as erase pressed
            e.Handled = False 'allow
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim x As Integer
        Dim root As Integer
        If Integer.TryParse(TextBox1.Text, root) = False OrElse root < 2 OrElse root > 6 Or Integer.TryParse(TextBox2.Text, x) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Only an OK result is validated; setting e.Cancel keeps the dialog open for correction, while
    ''' other results close without checks.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub
End Class
