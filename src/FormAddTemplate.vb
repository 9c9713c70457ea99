''' <summary>
''' Asks for the name under which the document is saved as a quick document (template). PictureBox
''' shows the document's thumbnail; TextBoxName holds the name after OK.
''' </summary>
Public Class FormAddTemplate

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
    End Sub

    ''' <summary>OK needs a name that can stand as a file name.</summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim name As String = TextBoxName.Text.Trim
        If name = String.Empty OrElse name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
            Utilities.ShowInfoMessage("Enter a name that can be used as a file name.")
            TextBoxName.Focus()
            Return
        End If
        TextBoxName.Text = name
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
