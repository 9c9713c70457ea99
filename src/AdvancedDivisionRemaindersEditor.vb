''' <summary>
''' Provides a dialog for editing one exercise's dividend (TextBox1) and divisor (TextBox2). On
''' activation it selects all of the dividend text, so typing replaces it. Keystrokes are limited to
''' digits, control keys and the minus sign. When the dialog is closed with OK, both boxes are
''' checked before the close is allowed.
''' </summary>
Public Class AdvancedDivisionRemaindersEditor

    ''' <summary>
    ''' Holds both boxes in order so the validation loop can check each one.
    ''' </summary>
    Friend TextBoxArray As TextBox()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim o As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(o.Name, 9, o.Style)
        Me.TextBoxArray = New TextBox() {Me.TextBox1, Me.TextBox2}
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress 'eliminate non-numeric characters
        Dim x As Boolean = True
        ' Each test compares with True, so the branches allow digits, control keys such as
        ' backspace, and "-", and block every other character.
        If x = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf x = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf x = (e.KeyChar = "-") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        For i = 0 To TextBoxArray.Length - 1
            Dim v As Decimal
            ' Parsing uses the current culture. On failure the box's text is selected and focused
            ' so the user can retype it.
            If Decimal.TryParse(TextBoxArray(i).Text, v) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next
        ' Both boxes have already parsed at this point, so Decimal.Parse cannot throw here.
        If Decimal.Parse(TextBox2.Text) = 0D Then
            MsgBox("Divisor cannot be 0.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub AdvancedAdditionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.IsValidEdit = False Then
                ' Cancelling the close keeps the dialog open with the invalid box focused; closes
                ' with any result other than OK skip validation.
                e.Cancel = True
            End If
        End If
    End Sub
End Class
