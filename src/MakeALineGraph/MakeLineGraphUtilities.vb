Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MakeALineGraph
Module MakeLineGraphUtilities
    ''' <summary>
    ''' Builds a new collection on each call, so callers can change these labels without altering
    ''' later defaults. Holds twelve labels in calendar order, January at index 0.
    ''' </summary>
    Public Function GetDefaultItems() As TCollection(Of DataLabel)
        '[November 29, 2022]
        Dim params As New TCollection(Of DataLabel)

        ' The order of the Add calls is the order of the labels.
        Dim item As New DataLabel()
        item.Name = "January"
        params.Add(item)

        item = New DataLabel()
        item.Name = "February"
        params.Add(item)

        item = New DataLabel()
        item.Name = "March"
        params.Add(item)

        item = New DataLabel()
        item.Name = "April"
        params.Add(item)

        item = New DataLabel()
        item.Name = "May"
        params.Add(item)

        item = New DataLabel()
        item.Name = "June"
        params.Add(item)

        item = New DataLabel()
        item.Name = "July"
        params.Add(item)

        item = New DataLabel()
        item.Name = "August"
        params.Add(item)

        item = New DataLabel()
        item.Name = "September"
        params.Add(item)

        item = New DataLabel()
        item.Name = "October"
        params.Add(item)

        item = New DataLabel()
        item.Name = "November"
        params.Add(item)

        item = New DataLabel()
        item.Name = "December"
        params.Add(item)

        Return params
    End Function
End Module

End Namespace
