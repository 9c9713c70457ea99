' A dialog for setting the decimal-place range of word problem answers. The constructor sizes
' fonts from the system message box font and starts both decimal inputs at zero. When the dialog
' closes with OK, the decimal check runs and can cancel the close. A key filter accepts only
' number-like characters.
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace CustomWordProblems
Public Class WordProblemsAnswerEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim winFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' The system font face is kept but fixed at 9 points, and the tooltip gets its own Font
        ' object.
        Me.Font = New Font(winFont.Name, 9, winFont.Style)
        Me.SuperTooltip1.DefaultFont = New Font(winFont.Name, 9, winFont.Style)

        Me.IntegerInputMinDecimals.Font = New Font(winFont.Name, 9.75!, winFont.Style)
        Me.IntegerInputMaxDecimals.Font = New Font(winFont.Name, 9.75!, winFont.Style)

        ' Starting both at zero lets the check pass until the user changes a value.
        Me.IntegerInputMinDecimals.Text = "0"
        Me.IntegerInputMaxDecimals.Text = "0"

    End Sub

    Private Sub WordProblemsAnswerEditor_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub WordProblemsAnswerEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only an OK close is checked, so Cancel or the window's close button skips validation.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then

            Dim validDecimals As Boolean = IsValidDecimals()
            If validDecimals = False Then
                ' Cancelling keeps the dialog open after the warning so the user can correct the
                ' values.
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)

        ' Handled = True discards the key, so only digits, control keys such as Backspace, the
        ' decimal separator and minus get through.
        If (Char.IsNumber(e.KeyChar) = True) Then

            e.Handled = False

        ElseIf (Char.IsControl(e.KeyChar) = True) Then

            e.Handled = False

        ElseIf (Utilities.IsDecimalSeparator(e.KeyChar) = True) Then

            e.Handled = False

        ElseIf (e.KeyChar = "-") Then

            e.Handled = False

        Else

            e.Handled = True

        End If

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click

    End Sub

    Private Function IsValidDecimals() As Boolean

        Dim minDecs As Integer = IntegerInputMinDecimals.Value
        Dim maxDecs As Integer = IntegerInputMaxDecimals.Value

        ' Equal values pass, such as minimum 2 and maximum 2, while minimum 3 with maximum 2
        ' fails.
        If (minDecs > maxDecs) Then
            Utilities.ShowWarningMessage("The minimum number of decimal places cannot be greater than the maximum number of decimal places.")
            Return False
        End If

        Return True

    End Function

End Class
End Namespace
