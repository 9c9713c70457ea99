' Shows a dialog with a checked list of polygon names, each ticked according to its Active flag.
' It can be closed with OK only when at least one polygon is ticked.
Imports ZallaLor.MathResourceStudio6.Geometry
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class PolygonSelector

    Public Sub New(polygonItems As TCollection(Of PolygonItem))
        InitializeComponent()
        Dim defaultFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(defaultFont.Name, 9.0F, defaultFont.Style)

        ' Items are added in collection order, so list index i matches the i-th polygon item.
        For Each item As PolygonItem In polygonItems
            CheckListValues.Items.Add(item.Name, item.Active)
        Next
    End Sub

    Private Sub PolygonSelector_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim found As Boolean
        ' Only an OK close is checked, so Cancel or any other result closes without the check.
        ' Cancelling the close keeps the dialog open until the user ticks an item.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To CheckListValues.Items.Count - 1
                If CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                    found = True
                    Exit For
                End If
            Next
            If found = False Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                e.Cancel = True
            End If
        End If
    End Sub
End Class
