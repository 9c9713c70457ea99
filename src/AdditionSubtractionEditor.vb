''' <summary>
''' Edits the values of one exercise of several numbers, up to ten: TextBoxArray(i) holds value i.
''' Boxes start disabled; the exercise enables one per number. A negative value is a subtraction.
''' </summary>
Public Class AdditionSubtractionEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>The most values an exercise has (EditorValues, EditorAddends: 2 to 10).</summary>
    Private Const MaximumValues As Integer = 10

    Friend WithEvents GroupBox1 As New GroupBox With {.Location = New Point(14, 6), .Size = New Size(330, 190)}
    Friend WithEvents ButtonOk As New Button With {.Text = "&OK", .Location = New Point(164, 204), .Size = New Size(87, 27)}
    Friend WithEvents ButtonCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(257, 204), .Size = New Size(87, 27)}
    Friend TextBoxArray(MaximumValues - 1) As TextBox
    Protected ReadOnly LabelArray(MaximumValues - 1) As Label

    Public Sub New()
        Text = "Edit Exercise"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(358, 242)
        For i As Integer = 0 To MaximumValues - 1
            ' Two columns of five: values 1 to 5 on the left, 6 to 10 on the right.
            Dim left As Integer = 10 + (i \ 5) * 160
            Dim top As Integer = 22 + (i Mod 5) * 33
            LabelArray(i) = New Label With {.Text = "Value " & (i + 1) & ":", .AutoSize = True, .Location = New Point(left, top + 3)}
            TextBoxArray(i) = New TextBox With {.Location = New Point(left + 70, top), .Size = New Size(80, 20), .TextAlign = HorizontalAlignment.Right, .Enabled = False}
            GroupBox1.Controls.Add(LabelArray(i))
            GroupBox1.Controls.Add(TextBoxArray(i))
        Next
        Controls.AddRange(New Control() {GroupBox1, ButtonOk, ButtonCancel})
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    ''' <summary>
    ''' Closes with OK only when every enabled box is empty (taken as 0) or holds a number.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        Dim value As Decimal
        For Each box As TextBox In TextBoxArray
            If box.Enabled AndAlso box.Text <> String.Empty AndAlso Not Decimal.TryParse(box.Text, value) Then
                MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectAll()
                box.Focus()
                Exit Sub
            End If
        Next
        DialogResult = DialogResult.OK
    End Sub

End Class
