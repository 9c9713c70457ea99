' Builds the default category labels for a line graph: twelve DataLabel items named for the
' calendar months, January through December, in calendar order, placed in a new collection on
' every call.
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MakeALineGraph
Module MakeLineGraphUtilities
    Public Function GetDefaultItems() As TCollection(Of DataLabel)
        '[November 29, 2022]
        Dim defaultItems As New TCollection(Of DataLabel)

        ' A fresh DataLabel is created before each Add; reusing one instance would put the same
        ' object in the collection twelve times, all showing the last name set.
        Dim item As New DataLabel()
        item.Name = "January"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "February"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "March"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "April"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "May"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "June"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "July"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "August"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "September"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "October"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "November"
        defaultItems.Add(item)

        item = New DataLabel()
        item.Name = "December"
        defaultItems.Add(item)

        ' Callers get a new collection and new labels each time, so editing them does not change
        ' later defaults.
        Return defaultItems
    End Function
End Module

End Namespace
