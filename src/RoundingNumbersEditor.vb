''' <summary>
''' Dialog for entering the number to round. The constructor sets a 9-point message-box font. On
''' activation all the text is selected. Key presses are filtered to digit, control,
''' decimal-separator and minus characters. Closing with OK is cancelled until the text parses as a
''' Double.
''' </summary>
Public Class RoundingNumbersEditor

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        ' Only the size is fixed; the family and style follow the system message-box font.
        Me.Font = New Font(messageBoxFont.Name, 9.0!, messageBoxFont.Style)

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TextBox1.Focus()
        ' Selecting everything lets the user overwrite the prefilled value.
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Control characters such as Backspace pass so editing works; pasted text is not filtered,
    ''' which is why the closing check still parses the text.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim decimalSeparator As Char = MyMath.Utilities.GetCurrentDecimalSeparator()

        Select Case True
            Case Char.IsNumber(e.KeyChar) : e.Handled = False
            Case Char.IsControl(e.KeyChar) : e.Handled = False
            ' The separator comes from the current culture, matching the culture that
            ' Double.TryParse uses on close.
            Case (e.KeyChar = decimalSeparator) : e.Handled = False
            Case (e.KeyChar = "-"c) : e.Handled = False
            Case Else : e.Handled = True
        End Select

    End Sub

    Private Function IsValidEdit() As Boolean

        Dim tmp As Double

        'Check entered text is a valid number
        If Not Double.TryParse(Me.TextBox1.Text, tmp) Then
            MsgBox("Not a valid number.", vbOKOnly + vbExclamation, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 20
            Me.TextBox1.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Cancel and the close box skip validation; only an OK result must hold a valid number.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                e.Cancel = True
            End If
        End If
    End Sub


End Class
