''' <summary>
''' Edits one counting table: TextBox1 holds the number the count starts from, TextBox2 the step
''' and TextBox3 the table's instructions.
''' </summary>
Public Class CountingTableEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The group box holds the three labels and the three text boxes, which the constructor adds;
    ''' the two buttons sit on the form below it.
    ''' </summary>
    Friend WithEvents GroupBox1 As New GroupBox With {.Location = New Point(14, 6), .Size = New Size(261, 171)}
    Friend WithEvents TextBox1 As New TextBox With {.Location = New Point(10, 39), .Size = New Size(100, 20), .TextAlign = HorizontalAlignment.Right}
    Friend WithEvents TextBox2 As New TextBox With {.Location = New Point(130, 39), .Size = New Size(100, 20), .TextAlign = HorizontalAlignment.Right}
    Friend WithEvents TextBox3 As New TextBox With {.Location = New Point(10, 85), .Size = New Size(240, 70), .Multiline = True}
    Friend WithEvents ButtonOk As New Button With {.Text = "&OK", .Location = New Point(94, 184), .Size = New Size(87, 27)}
    ''' <summary>
    ''' Only Cancel has a DialogResult, so it closes the form by itself. OK closes the form only
    ''' through its Click handler, once both numbers parse.
    ''' </summary>
    Friend WithEvents ButtonCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(188, 184), .Size = New Size(87, 27)}

    Public Sub New()
        Text = "Edit Exercise"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(289, 222)
        GroupBox1.Controls.Add(New Label With {.Text = "Count From:", .AutoSize = True, .Location = New Point(7, 21)})
        GroupBox1.Controls.Add(TextBox1)
        GroupBox1.Controls.Add(New Label With {.Text = "Count By:", .AutoSize = True, .Location = New Point(127, 21)})
        GroupBox1.Controls.Add(TextBox2)
        GroupBox1.Controls.Add(New Label With {.Text = "Instructions:", .AutoSize = True, .Location = New Point(7, 66)})
        GroupBox1.Controls.Add(TextBox3)
        Controls.AddRange(New Control() {GroupBox1, ButtonOk, ButtonCancel})
        ' Enter runs ButtonOk_Click, and Escape closes the form with Cancel.
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    ''' <summary>
    ''' Closes with OK only when both numbers are whole numbers.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        Dim value As Integer
        ' The boxes are checked in order, TextBox1 then TextBox2. The first one that fails
        ' TryParse, for example "2.5" or an empty box, is selected and focused, and the form stays
        ' open. TextBox3 is not checked, so any instructions are accepted.
        For Each box In New TextBox() {TextBox1, TextBox2}
            If Not Integer.TryParse(box.Text, value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectAll()
                box.Focus()
                Exit Sub
            End If
        Next
        ' Setting DialogResult closes a modally shown form with OK.
        DialogResult = DialogResult.OK
    End Sub

End Class
