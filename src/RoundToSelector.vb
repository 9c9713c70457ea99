' A dialog that lists pattern items as check boxes, each checked if its item is active. It refuses
' to close with OK until at least one box is checked.
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class RoundToSelector


#Region "Constructor"
    Public Sub New(ByVal items As MyCollections.TCollection(Of PatternItem))
        InitializeComponent()
        'DO NOT FORGET THE BELOW CODE TO AVOID EMBEDDED FONTS
        Dim font As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(font.Name, 9, font.Style)
        Dim item As PatternItem
        For Each item In items
            ' Each item's Value is shown as the list text, and its Active flag sets the initial
            ' check state.
            Me.checkList.Items.Add(item.Value, item.Active)
        Next
    End Sub
#End Region

#Region "Event Handlers"
    Private Sub PolygonSelector_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'this prevents the form from closing when validation fails
        Dim okToClose As Boolean
        ' Only an OK result is validated; any other result closes without checking.
        If DialogResult = DialogResult.OK Then
            For i As Integer = 0 To Me.checkList.Items.Count - 1
                If Me.checkList.GetItemCheckState(i) = CheckState.Checked Then
                    okToClose = True
                    Exit For
                End If
            Next
            If Not okToClose Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                ' Cancelling the close keeps the dialog open so the user can tick an item.
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

End Class
