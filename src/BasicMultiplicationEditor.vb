''' <summary>
''' Dialog for editing the two numbers of a multiplication exercise. Both text boxes accept only
''' digits and control keys, and an OK close is cancelled until each box parses as a decimal.
''' </summary>
Public Class BasicMultiplicationEditor

#Region "  Declarations  "

    ''' <summary>
    ''' The boxes checked by IsValidEdit, in array order.
    ''' </summary>
    Friend TextBoxArray() As TextBox

#End Region

#Region "  Construction  "

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim SystemFont As Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(SystemFont.Name, 9, SystemFont.Style)
        ' TextBox1 comes first, so it is validated first.
        TextBoxArray = {Me.TextBox1, TextBox2}

    End Sub

#End Region

#Region "  Eventhandlers  "

    ''' <summary>
    ''' Focuses TextBox1 and selects all its text, so typing replaces the old value.
    ''' </summary>
    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        Me.TextBox1.Focus()
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = Me.TextBox1.Text.Length

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles TextBox1.KeyPress, TextBox2.KeyPress

        Const unWanted As Boolean = True

        ' A digit or a control key such as Backspace passes through. Any other key is marked
        ' handled and discarded.
        Dim UnwantedKeyFound As Boolean = unWanted = Char.IsNumber(e.KeyChar)

        If UnwantedKeyFound = False Then

            UnwantedKeyFound = unWanted = Char.IsControl(e.KeyChar)

            If UnwantedKeyFound = False Then

                e.Handled = True

            Else

                e.Handled = False

            End If

        Else

            e.Handled = False

        End If

    End Sub

#End Region

#Region "  Methods  "

    ''' <summary>
    ''' Stops at the first box whose text does not parse as a decimal. It shows a message, selects
    ''' the text and focuses the box so it can be retyped.
    ''' </summary>
    Private Function IsValidEdit() As Boolean

        Dim index As Integer
        Dim MyDecimal As Decimal

        For index = 0 To TextBoxArray.Length - 1
            If Decimal.TryParse(TextBoxArray(index).Text, MyDecimal) = False Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                TextBoxArray(index).SelectionStart = 0
                TextBoxArray(index).SelectionLength = 20
                TextBoxArray(index).Focus()
                Return False
            End If
        Next

        Return True

    End Function


#Region "EventHandlers"

    Private Sub MyEditor_FormClosing(ByVal sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only an OK close is validated; any other close goes through without checks.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region


#End Region

End Class
