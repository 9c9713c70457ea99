Imports ZallaLor.MathResourceStudio6.MyCollections

''' <summary>
''' Lets the user tick the unit pairs ("Minutes to Seconds", "Days to Weeks"...) that the time
''' conversions are drawn from. OK with none ticked is refused.
''' </summary>
Public Class TimeConversionSelector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ordered from the smallest unit to the largest. The two loops in the constructor rely on this
    ''' order to tell smaller-to-larger pairs from larger-to-smaller ones.
    ''' </summary>
    Private ReadOnly _units() As String = {"Seconds", "Minutes", "Hours", "Days", "Weeks", "Years"}
    Friend WithEvents CheckedListBoxPairs As New CheckedListBox
    Friend WithEvents ButtonOk As New Button
    Friend WithEvents ButtonCancel As New Button

    ''' <summary>
    ''' If selectedPairs is Nothing, every pair starts unticked.
    ''' </summary>
    Public Sub New(ByVal selectedPairs As TCollection(Of TimeConversionUnit))
        Text = "Select Time Conversions"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 420)
        Dim ff As Font = SystemFonts.MessageBoxFont
        Font = New Font(ff.Name, 9, ff.Style)

        CheckedListBoxPairs.Name = "CheckedListBoxPairs"
        ButtonOk.Name = "ButtonOk"
        ButtonCancel.Name = "ButtonCancel"
        CheckedListBoxPairs.SetBounds(12, 12, 236, 360)
        CheckedListBoxPairs.CheckOnClick = True
        ButtonOk.SetBounds(68, 382, 87, 27)
        ButtonOk.Text = "&OK"
        ButtonCancel.SetBounds(161, 382, 87, 27)
        ButtonCancel.Text = "&Cancel"
        ' Cancel closes the form through its DialogResult. OK has none, so its click handler
        ' decides whether the form closes.
        ButtonCancel.DialogResult = DialogResult.Cancel
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
        Controls.AddRange(New Control() {CheckedListBoxPairs, ButtonOk, ButtonCancel})

        Dim selectedNames As New List(Of String)
        If selectedPairs IsNot Nothing Then
            For Each pair As TimeConversionUnit In selectedPairs
                selectedNames.Add(pair.Name)
            Next
        End If
        ' Smaller to larger units first, then larger to smaller.
        For i As Integer = 0 To _units.Length - 1
            ' Six units give 15 forward pairs, from "Seconds to Minutes" through "Weeks to Years".
            ' The reverse loop then adds 15 more, from "Years to Weeks" through "Minutes to
            ' Seconds", for 30 items in all.
            For j As Integer = i + 1 To _units.Length - 1
                AddPair(_units(i) & " to " & _units(j), selectedNames)
            Next
        Next
        For i As Integer = _units.Length - 1 To 0 Step -1
            For j As Integer = i - 1 To 0 Step -1
                AddPair(_units(i) & " to " & _units(j), selectedNames)
            Next
        Next
    End Sub

    Private Sub AddPair(ByVal pairName As String, ByVal selectedNames As List(Of String))
        ' A pair is ticked only if its name exactly matches a selected name, including case. A
        ' selected name that matches no generated pair is dropped.
        CheckedListBoxPairs.Items.Add(pairName, selectedNames.Contains(pairName))
    End Sub

    ''' <summary>
    ''' The ticked pairs, in list order.
    ''' </summary>
    Public ReadOnly Property TimeConversionPairs As TCollection(Of TimeConversionUnit)
        Get
            Dim result As New TCollection(Of TimeConversionUnit)
            ' A new collection is built on each read. It holds only each pair's Name, in the order
            ' of the list.
            For Each pairName As String In CheckedListBoxPairs.CheckedItems
                result.Add(New TimeConversionUnit With {.Name = pairName})
            Next
            Return result
        End Get
    End Property

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' With nothing ticked, the warning is shown and DialogResult stays unset, so the form
        ' stays open.
        If CheckedListBoxPairs.CheckedItems.Count = 0 Then
            MsgBox("Select at least one conversion.", MsgBoxStyle.Exclamation, Application.ProductName)
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub

End Class
