Namespace Geometry
    ''' <summary>
    ''' Dialog for the width and height, in inches, of one rectangle to measure. The exercise reads
    ''' TextBox1 and TextBox2 back after OK.
    ''' </summary>
    Public Class MeasuringRectanglesEditor

        Public Sub New()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            'set font -- avoids font inheritance bug
            Dim oFont As Font = System.Drawing.SystemFonts.MessageBoxFont
            Me.Font = New Font(oFont.Name, 9, oFont.Style)
        End Sub

        ''' <summary>
        ''' Digits, control keys and the decimal separator get through; a minus sign and letters are
        ''' dropped. Pasted text is not filtered, so IsValidEdit parses again.
        ''' </summary>
        Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
            e.Handled = Not (Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse MyMath.Utilities.IsDecimalSeparator(e.KeyChar))
        End Sub

        Private Function IsValidEdit() As Boolean
            Dim val As Decimal
            For Each box As TextBox In {Me.TextBox1, Me.TextBox2}
                If Not Decimal.TryParse(box.Text.Trim, val) Then
                    MsgBox("Not a valid number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
                    box.SelectionStart = 0
                    box.SelectionLength = box.Text.Length
                    box.Focus()
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Validates only on OK. Cancelling the close keeps the dialog open for correction.
        ''' </summary>
        Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            If Me.DialogResult = DialogResult.OK AndAlso Not IsValidEdit() Then
                e.Cancel = True
            End If
        End Sub

    End Class
End Namespace
