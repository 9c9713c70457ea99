' Provides a modal dialog with two text boxes for editing the operands of a subtraction exercise.
' Keystrokes are filtered as they are typed. When the dialog closes with OK, each box must parse
' as a Decimal, or the close is cancelled and the failing box is reselected.
Imports System.Windows.Forms

Public Class AdvancedSubtractionEditor
    Friend TextBoxArray() As TextBox

    Public Sub New()

        InitializeComponent()

        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, 9, f.Style)
        ' Index 0 is the minuend box and index 1 the subtrahend box, and callers fill and read the
        ' boxes through this array by position.
        TextBoxArray = {TextBox1, TextBox2}

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Focusing the first box and selecting its whole text lets typing replace the value at
        ' once.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim validKey As Boolean = True

        Select Case True
            ' validKey is True, so each case matches when its test returns True. Digits, control
            ' keys such as Backspace, the decimal separator and a minus sign anywhere pass
            ' through, and any other key is swallowed.
            Case validKey = Char.IsNumber(e.KeyChar) : e.Handled = False
            Case validKey = Char.IsControl(e.KeyChar) : e.Handled = False
            Case validKey = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) : e.Handled = False
            Case validKey = (e.KeyChar = "-") : e.Handled = False
            Case Else : e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim Index As Integer

        'numbers
        For Index = 0 To TextBoxArray.Length - 1
            Dim result As Decimal
            If Decimal.TryParse(TextBoxArray(Index).Text, result) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(Index).SelectionStart = 0
                TextBoxArray(Index).SelectionLength = 20
                TextBoxArray(Index).Focus()
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Only an OK close is checked, so Cancel skips validation. Setting e.Cancel keeps the dialog
    ''' open with the invalid box focused.
    ''' </summary>
    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
