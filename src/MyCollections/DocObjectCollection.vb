Imports System.Collections.ObjectModel

Namespace DocData
    ''' <summary>
    ''' The sections of a document or the elements of a section. Every change of order renumbers
    ''' the objects, so each one's Index stays equal to its position in the list.
    ''' </summary>
    Public MustInherit Class DocObjectCollection(Of T As DocObject)
        Inherits Collection(Of T)
        Implements IDisposable

#Region "Methods"

        ''' <summary>
        ''' The object lands at position index; the object there and those after it move down one.
        ''' </summary>
        Public Sub InsertBefore(ByVal index As Integer, ByVal item As T)
            Insert(index, item)
        End Sub

        ''' <summary>
        ''' The object lands just after position index: index 2 puts it at 3, Count - 1 appends it.
        ''' </summary>
        Public Sub InsertAfter(ByVal index As Integer, ByVal item As T)
            Insert(index + 1, item)
        End Sub

        Public Sub RemoveItemAt(ByVal index As Integer)
            RemoveAt(index)
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            ResetIndexing()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            ResetIndexing()
        End Sub

        Private Sub ResetIndexing()
            For i As Integer = 0 To Count - 1
                Items(i).Index = i
            Next
        End Sub

        ''' <summary>
        ''' The collection owns its objects and disposes each of them; they stay in the list.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each item As T In Items
                item.Dispose()
            Next
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' The elements of a section, in document order.
    ''' </summary>
    Public Class ElementCollection
        Inherits DocObjectCollection(Of Element)
    End Class

    ''' <summary>
    ''' The sections of a document, one per activity or design element block, in document order.
    ''' </summary>
    Public Class SectionCollection
        Inherits DocObjectCollection(Of Section)
    End Class
End Namespace
