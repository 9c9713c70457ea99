''' <summary>
''' Dialog for editing one exercise's number. Keys other than digits and control characters are
''' dropped, the text is selected whenever the form activates, and closing with OK is cancelled
''' until the text parses as an Integer.
''' </summary>
Public Class BaseTenBlocksEditor

#Region " Constructor "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fontBase As Font
        fontBase = SystemFonts.MessageBoxFont
        ' Uses the system message box font's name and style at a fixed 9 points.
        Font = New Font(fontBase.Name, 9, fontBase.Style)

    End Sub
#End Region

#Region " Triggers "
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
#End Region

#Region " Validations "
    ''' <summary>
    ''' Digits and control characters such as Backspace pass through; any other key is marked
    ''' handled and never reaches the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim allow As Boolean = True

        Select Case allow = Char.IsNumber(e.KeyChar)
            Case True
                e.Handled = False
            Case Else
                Select Case allow = Char.IsControl(e.KeyChar)
                    Case True
                        e.Handled = False
                    Case Else
                        e.Handled = True
                End Select
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim edit As Integer
        If Not Integer.TryParse(TextBox1.Text, edit) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is validated, so Cancel is not blocked here. Text such as 99999999999
    ''' overflows Integer, fails TryParse and keeps the form open.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'suppress close if form fails validation
        If Me.DialogResult = DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
#End Region

End Class
