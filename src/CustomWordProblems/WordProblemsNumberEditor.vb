' Dialog where the user types a low and a high number and gets a random number between them. The
' constructor sets fonts and puts "0" in both bounds, and Load selects the low box. The Check
' button calls CheckRange and shows its result in the third box. Closing with OK runs CheckRange
' again and cancels the close when it returns an empty string. CheckRange shows a warning and
' returns an empty string on every failure.
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar
Imports System.Drawing

Namespace CustomWordProblems
Public Class WordProblemsNumberEditor

    Private m_arrayTextBox As TextBox()

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim f As Font = SystemFonts.MessageBoxFont
        Font = New Font(f.Name, 9.0F, f.Style)
        SuperTooltip1.DefaultFont = New Font(f.Name, 9.0F, f.Style)

        ' The order matters: CheckRange uses index 0 for the low box and index 1 for the high box.
        m_arrayTextBox = New TextBox() {TextBoxLowRange, TextBoxHighRange, TextBoxCheckRange}
        For i As Integer = 0 To m_arrayTextBox.Length - 1
            m_arrayTextBox(i).Font = New Font(f.Name, 9.75F, f.Style)
        Next

        TextBoxLowRange.Text = "0"
        TextBoxHighRange.Text = "0"

    End Sub

    Private Sub WordProblemsNumberEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxLowRange.Focus()
        ' Selects text from the start so typing replaces it.
        TextBoxLowRange.SelectionStart = 0
        TextBoxLowRange.SelectionLength = 9
    End Sub

    Private Sub WordProblemsNumberEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only validity matters here. The random value is thrown away, and a bad range keeps
            ' the dialog open after the warning.
            If CheckRange() = String.Empty Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxLowRange.KeyPress, TextBoxHighRange.KeyPress

        Const ACCEPTED As Boolean = True

        ' Select Case True runs the first Case whose condition is True. Setting Handled to False
        ' lets digits, control keys, decimal separators and "-" through, and every other key is
        ' dropped.
        Select Case ACCEPTED
            Case Char.IsNumber(e.KeyChar)
                e.Handled = Not ACCEPTED

            Case Char.IsControl(e.KeyChar)
                e.Handled = Not ACCEPTED

            Case (MyMath.Utilities.IsDecimalSeparator(e.KeyChar))
                e.Handled = Not ACCEPTED

            Case (e.KeyChar = "-")
                e.Handled = Not ACCEPTED

            Case Else
                e.Handled = Not Not ACCEPTED

        End Select

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

    End Sub

    Private Sub ButtonCheck_Click(sender As Object, e As EventArgs) Handles ButtonCheck.Click

        Dim strValue As String = CheckRange()
        ' On failure the previous result stays in the box.
        If strValue <> String.Empty Then
            TextBoxCheckRange.Text = strValue
        End If

    End Sub

    Private Function CheckRange() As String

        'Proposed range
        Dim strLow As String = TextBoxLowRange.Text
        Dim strHigh As String = TextBoxHighRange.Text

        Dim decLow As Decimal
        ' The low box is checked first, so only the first bad box gets focus.
        If Not Decimal.TryParse(strLow, decLow) Then
            Utilities.ShowWarningMessage("The low range value is not a valid number.")
            m_arrayTextBox(0).SelectionStart = 0
            m_arrayTextBox(0).SelectionLength = 9
            m_arrayTextBox(0).Focus()
            Return String.Empty
        End If

        Dim decHigh As Decimal
        If Not Decimal.TryParse(strHigh, decHigh) Then
            Utilities.ShowWarningMessage("The high range value is not a valid number.")
            m_arrayTextBox(1).SelectionStart = 0
            m_arrayTextBox(1).SelectionLength = 9
            m_arrayTextBox(1).Focus()
            Return String.Empty
        End If


        ' Equal bounds pass, so "2" and "2" yield 2.
        If decLow > decHigh Then
            Utilities.ShowWarningMessage("The low range value cannot be greater than the high range value.")
            Return String.Empty
        End If

        Dim intDecPlaces As Integer = WordProblemsUtilities.GetGreatestNumberOfDecimalPlaces(decLow, decHigh)
        Dim decRanNum As Decimal = WordProblemsUtilities.GetRandomDecimal(decLow, decHigh, intDecPlaces)
        ' CStr formats the value with the current culture.
        Return CStr(decRanNum)

    End Function


End Class
End Namespace
