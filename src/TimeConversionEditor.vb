'Note: UI not localized.
Public Class TimeConversionEditor

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ff = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the face and style of the system message box font but fixes the size at 9 points.
        Me.Font = New Font(ff.Name, 9, ff.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each time the dialog is activated, the whole value is selected so that the first
        ' keystroke replaces it.
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim acceptationValue As Boolean = True
        ' Select Case True: the first Case whose test is True wins. Digits, control keys such as
        ' Backspace and the decimal separator pass, and every other key is discarded.
        Select Case acceptationValue
            Case (Char.IsNumber(e.KeyChar))
                e.Handled = False
            Case (Char.IsControl(e.KeyChar))
                e.Handled = False
            Case (MyMath.Utilities.IsDecimalSeparator(e.KeyChar))
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        If Not Decimal.TryParse(Me.TextBox1.Text.Trim, value) Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        ElseIf Me.TextBox1.Text.Trim.Substring(0, 1) = "-" Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated. Setting e.Cancel keeps the dialog open with the text in
        ' place.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
End Class
