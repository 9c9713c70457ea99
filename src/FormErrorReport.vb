''' <summary>
''' Adopts the workspace form's font on load and leaves the text box caret at the start with nothing
''' selected.
''' </summary>
Public Class FormErrorReport
    Private Sub FormErrorReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Font = FormWorkspace.Font
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = 0
    End Sub


End Class
