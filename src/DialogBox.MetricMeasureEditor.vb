' Runs a small modal dialog that collects one non-negative decimal in TextBox1. Keystrokes are
' filtered as they are typed, and when the form closes with an OK result the text is parsed again
' and the close is cancelled if it fails.
Option Explicit On
Option Infer Off
Option Strict On

Imports ZallaLor.MathResourceStudio6.MyMath

Public Class MetricMeasureEditor

    Public Sub New()
        InitializeComponent()
        ' Keeps the system message-box font family and style but fixes the size at 9 points.
        Dim defaultFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(defaultFont.Name, 9.0!, defaultFont.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If Char.IsNumber(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = True Then
            e.Handled = False
        ElseIf Utilities.IsDecimalSeparator(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim number As Decimal
        ' TryParse here uses the current culture, which matches the separator the key filter
        ' allows; it also accepts a leading sign, so negatives need the separate check below.
        If Decimal.TryParse(Me.TextBox1.Text.Trim, number) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If
        ' A successful parse means the trimmed text is non-empty, so taking its first character is
        ' safe; " -3" trims to "-3" and is rejected.
        If Me.TextBox1.Text.Trim.Substring(0, 1) = "-" Then
            MsgBox("Value cannot be negative.", MsgBoxStyle.Exclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is validated; cancelling or closing the window skips the checks.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
