' Provides a dialog for editing two decimal operands. Both text boxes are grouped in TextBoxArray
' so the exercise code can fill and read them by index. Keystrokes are filtered as they are typed,
' and closing with OK is refused until every box parses as a Decimal.
Imports System.Windows.Forms

Public Class AdvancedAdditionEditor
    Friend TextBoxArray() As TextBox
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim captionFont As Font
        ' The form font takes the name and style of the system message box font but a fixed size
        ' of 9 points.
        captionFont = SystemFonts.MessageBoxFont
        Me.Font = New Font(captionFont.Name, 9, captionFont.Style)

        ReDim TextBoxArray(1)
        'grouping the textboxes
        TextBoxArray(0) = TextBox1
        TextBoxArray(1) = TextBox2
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim bln_ok As Boolean = True
        ' Select Case on True runs the first Case whose expression is True, so digits, control
        ' keys such as Backspace, the decimal separator and the minus sign get through, and any
        ' other key is marked handled and dropped.
        Select Case bln_ok
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case MyMath.Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Stops at the first box that fails to parse, warns, selects its text and focuses it so the
    ''' user lands on the bad entry.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        Dim i As Integer
        Dim d As Decimal
        For i = 0 To TextBoxArray.Length - 1
            If Not Decimal.TryParse(TextBoxArray(i).Text, d) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(i).SelectionStart = 0
                TextBoxArray(i).SelectionLength = 20
                TextBoxArray(i).Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            'run control checks here
            If Not IsValidEdit() Then
                ' Cancelling keeps the dialog open; results other than OK close without checks.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
