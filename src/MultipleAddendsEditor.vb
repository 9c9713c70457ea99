''' <summary>
''' Edits the addends of one multiple-addends exercise: the values editor with its boxes named
''' Addend 1 to Addend 10.
''' </summary>
Public Class MultipleAddendsEditor
    Inherits AdditionSubtractionEditor

    Public Sub New()
        For i As Integer = 0 To LabelArray.Length - 1
            LabelArray(i).Text = "Addend " & (i + 1) & ":"
        Next
    End Sub

End Class
