''' <summary>
''' A dialog for typing a number into Textbox1: keystrokes are limited to digits, control keys and
''' the decimal separator, all text is selected when the form activates, and closing with OK is
''' refused until the text parses as a Decimal.
''' </summary>
Public Class CirclesEditor

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim systemFont As Font = SystemFonts.MessageBoxFont
        ' Uses the system message box font's family and style at 9 points.
        Font = New Font(systemFont.Name, 9, systemFont.Style)

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' All text is selected so that typing replaces the current value.
        Textbox1.Focus()
        Textbox1.SelectionStart = 0
        Textbox1.SelectionLength = Textbox1.Text.Length

    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim valid As Boolean = True

        ' Matches True against each test in turn: the first case that holds lets the key through,
        ' and any other key is swallowed.
        Select Case valid

            Case Char.IsNumber(e.KeyChar) = valid
                e.Handled = False

            Case Char.IsControl(e.KeyChar) = valid
                e.Handled = False

            Case ZallaLor.MathResourceStudio6.MyMath.Utilities.IsDecimalSeparator(e.KeyChar) = valid
                e.Handled = False

            Case Else
                e.Handled = True

        End Select


    End Sub

    Private Function IsValidEdit() As Boolean

        Dim valueX As Decimal

        If Decimal.TryParse(textbox1.Text, valueX) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            Textbox1.SelectionStart = 0
            Textbox1.SelectionLength = 20
            Textbox1.Focus()
            Return False
        End If

        Return True

    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Only an OK close is validated; other results close without checking.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
