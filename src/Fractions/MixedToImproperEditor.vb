' Dialog for editing a mixed number as whole, numerator and denominator boxes. A caller fills it
' with Setup and, after the dialog closes with OK, reads the result through AcquireEditedValues.
' Closing with OK is cancelled until IsValidEdit accepts the fields.
Namespace Fractions
Public Class MixedToImproperEditor
#Region "Constructors"
    Public Sub New()
        InitializeComponent()

        Dim myFont As Font = SystemFonts.MessageBoxFont
        ' Uses the system message-box font family and style at a fixed 9 pt.
        Me.Font = New Font(myFont.Name, 9, myFont.Style)
    End Sub
#End Region

#Region "Implementation"
    ''' <summary>
    ''' Focuses the whole-number box with all of its text selected, so typing replaces the current
    ''' value.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        'set focus
        txtWhl1.Focus()
        txtWhl1.SelectionStart = 0
        txtWhl1.SelectionLength = txtWhl1.Text.Length
    End Sub
    ''' <summary>
    ''' A whole part of 0 is shown as an empty box. For example, 3/4 appears as blank, 3, 4.
    ''' </summary>
    Public Sub Setup(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException(NameOf(fraction))

        If fraction.CardinalNumber = 0 Then
            txtWhl1.Text = String.Empty
        Else
            txtWhl1.Text = CStr(fraction.CardinalNumber)
        End If
        txtNum1.Text = CStr(fraction.Numerator)
        txtDen1.Text = CStr(fraction.Denominator)
    End Sub
    ''' <summary>
    ''' Keeps digits and control keys such as Backspace and discards every other keystroke.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object,
                                 e As System.Windows.Forms.KeyPressEventArgs) Handles txtDen1.KeyPress,
                                                                                      txtNum1.KeyPress,
                                                                                      txtWhl1.KeyPress
        'Cancels the keystroke if it is not any of the following values: BackSpace, Delete, Zero...Nine.
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Checks the numerator, then the denominator, then the whole part. The first field that fails
    ''' shows the message and receives focus.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        ' The whole number may be empty, because empty stands for zero.
        Dim whole As Integer
        If Not IsPositiveNumber(txtNum1.Text) Then
            InvalidMessage(txtNum1)
            Return False
        ElseIf Not IsPositiveNumber(txtDen1.Text) Then
            InvalidMessage(txtDen1)
            Return False
        ElseIf txtWhl1.Text <> "" AndAlso Not Integer.TryParse(txtWhl1.Text, whole) Then
            InvalidMessage(txtWhl1)
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns False for text that does not parse as an Integer and for values of 0 or less.
    ''' </summary>
    Private Shared Function IsPositiveNumber(ByVal text As String) As Boolean
        Dim value As Integer
        Return Integer.TryParse(text, value) AndAlso value > 0
    End Function
    Private Shared Sub InvalidMessage(ByVal txtBox As Windows.Forms.TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)

        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub
    Public Function AcquireEditedValues() As Fraction
        ' An empty whole part is written back as "0" before conversion. The Fraction constructor
        ' takes numerator, denominator, then whole.
        If txtWhl1.Text = String.Empty Then txtWhl1.Text = CStr(0)

        Dim temp As New Fraction(CInt(txtNum1.Text), CInt(txtDen1.Text), CInt(txtWhl1.Text))

        Return temp
    End Function
    Private Sub MyEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only when closing with OK, so Cancel always closes.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then e.Cancel = True
        End If
    End Sub
#End Region

End Class
End Namespace
