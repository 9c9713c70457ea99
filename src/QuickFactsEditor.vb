''' <summary>
''' Edits the two values of one quick fact: TextBox1 holds the first value, TextBox2 the second.
''' </summary>
Public Class QuickFactsEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As New GroupBox With {.Location = New Point(14, 6), .Size = New Size(181, 125)}
    Friend WithEvents TextBox1 As New TextBox With {.Location = New Point(10, 39), .Size = New Size(146, 20), .TextAlign = HorizontalAlignment.Right}
    Friend WithEvents TextBox2 As New TextBox With {.Location = New Point(10, 85), .Size = New Size(146, 20), .TextAlign = HorizontalAlignment.Right}
    Friend WithEvents ButtonOk As New Button With {.Text = "&OK", .Location = New Point(13, 138), .Size = New Size(87, 27)}
    ''' <summary>
    ''' Setting DialogResult to Cancel lets this button close the form on its own, while ButtonOk
    ''' has no DialogResult and closes only when ButtonOk_Click sets one.
    ''' </summary>
    Friend WithEvents ButtonCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(107, 138), .Size = New Size(87, 27)}

    Public Sub New()
        Text = "Edit Exercise"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(209, 176)
        ' Each label sits just above its box (y 21 over 39, y 66 over 85) inside GroupBox1.
        GroupBox1.Controls.Add(New Label With {.Text = "First Value:", .AutoSize = True, .Location = New Point(7, 21)})
        GroupBox1.Controls.Add(TextBox1)
        GroupBox1.Controls.Add(New Label With {.Text = "Second Value:", .AutoSize = True, .Location = New Point(7, 66)})
        GroupBox1.Controls.Add(TextBox2)
        Controls.AddRange(New Control() {GroupBox1, ButtonOk, ButtonCancel})
        ' Enter runs ButtonOk_Click and its check; Escape closes the form with Cancel through
        ' CancelButton.
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    ''' <summary>
    ''' Closes with OK only when both boxes hold whole numbers.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        ' The parsed number is thrown away; TryParse only tests that the text is a whole number in
        ' Integer range.
        Dim value As Integer
        ' The boxes are checked in order, so if TextBox1 holds "12a" it is selected and TextBox2
        ' is not checked; Trim lets " 7 " pass.
        For Each box In New TextBox() {TextBox1, TextBox2}
            If Not Integer.TryParse(box.Text.Trim(), value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectAll()
                box.Focus()
                Exit Sub
            End If
        Next
        ' This closes the modal form, and ShowDialog returns OK.
        DialogResult = DialogResult.OK
    End Sub

End Class
