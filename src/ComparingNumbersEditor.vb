''' <summary>
''' Dialog for editing the two numbers of a comparison exercise. Keystrokes in both text boxes are
''' limited to characters that can form a number. Closing with OK is refused until both boxes parse
''' as Decimal. The caller fills the boxes and caption before ShowDialog and reads the text back
''' afterwards.
''' </summary>
Public Class ComparingNumbersEditor

    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim defaultfontsettings As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font face and style but fixes the size at 9 points.
        Me.Font = New Font(defaultfontsettings.Name, 9, defaultfontsettings.Style)
    End Sub

#Region "Private Sub Routines"

#Region "New Form"
    ''' <summary>
    ''' Each time the dialog is activated, the first value is focused and fully selected, so typing
    ''' replaces it.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub
#End Region

#Region "Key Press"
    ''' <summary>
    ''' Both boxes share this handler. It only blocks single keystrokes, so text like "1-2" can
    ''' still be typed and is rejected later by IsValidEdit.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim decimalSeparatorCharacter As Char = MyMath.Utilities.GetCurrentDecimalSeparator
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = decimalSeparatorCharacter
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
#End Region

#Region "Form Closing"

    Private Function IsValidEdit() As Boolean
        Dim value1 As Decimal
        Dim value2 As Decimal
        If Decimal.TryParse(TextBox1.Text, value1) = False Or Decimal.TryParse(TextBox2.Text, value2) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is validated. Cancelling the event keeps the dialog open, so ShowDialog
    ''' returns OK only when both values parse.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

#End Region

End Class
