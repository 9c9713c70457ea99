''' <summary>
''' Dialog that opens with TextBox1 focused and all of its text selected, using a 9-point font based
''' on the system message box font.
''' </summary>
Public Class MeanMedianModeEditor

#Region " Public Constructor"

	Public Sub New()
		InitializeComponent()
		Font = New Font(SystemFonts.MessageBoxFont.Name, 9, SystemFonts.MessageBoxFont.Style)
	End Sub

#End Region '/Public Constructor

#Region " Event Handlers "

	Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		TextBox1.Focus()
		TextBox1.SelectionStart = 0
		TextBox1.SelectionLength = TextBox1.Text.Length
	End Sub
	Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
	End Sub
	''' <summary>
	''' Only an OK close is checked; if IsValidEdit returned False the close would be cancelled, but
	''' it returns True in every case.
	''' </summary>
	Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		If DialogResult = Windows.Forms.DialogResult.OK Then
			If Not IsValidEdit() Then e.Cancel = True
		End If
	End Sub

#End Region '/Event Handlers
	Private Shared Function IsValidEdit() As Boolean
		Return True
	End Function
End Class
