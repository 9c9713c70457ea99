' Keeps an ordered list of Item objects in which each item's Index property mirrors its position,
' and the add, insert and remove helpers keep that numbering in step. Clone copies Height and
' clones every item through Add, and Dispose disposes every contained item.
Option Explicit On
Option Strict On

Imports System.Collections.ObjectModel

Namespace Items
    Public Class ItemCollection
        Inherits Collection(Of Item)
        Implements ICloneable
        Implements IDisposable

#Region "Properties"

        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Each item is cloned and appended through Add, which sets the copy's Index to its new
        ''' position. The copy's numbering therefore runs from 0 even if the source's Index values
        ''' had drifted.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myItemCollection As New ItemCollection
            myItemCollection.Height = Me.Height
            Dim currentItem As Item
            For i As Integer = 0 To Count - 1
                currentItem = Items(i)
                myItemCollection.Add(DirectCast(currentItem.Clone(), Item))
            Next
            Return myItemCollection
        End Function

        Public Overloads Sub Add(ByVal item As Item)
            If (item Is Nothing) Then
                Throw New ArgumentNullException("item")
            End If
            MyBase.Add(item)
            ' The new item is now the last element, so with 3 items already present it gets Index
            ' 3.
            item.Index = Me.Count - 1
        End Sub

        Public Sub RemoveItemAt(ByVal index As Integer)
            MyBase.RemoveItem(index)
            ' Removing an item shifts every later item down one place, so all Index values are
            ' rewritten. After removing position 1 from four items, the former positions 2 and 3
            ' become 1 and 2.
            ResetIndexing()

        End Sub

        Public Sub InsertBefore(ByVal index As Integer, ByVal item As Item)
            MyBase.InsertItem(index, item)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' index names the item to follow, so InsertAfter(2, x) places x at position 3 and pushes
        ''' the old position 3 to 4.
        ''' </summary>
        Public Sub InsertAfter(ByVal index As Integer, ByVal item As Item)
            Insert(index + 1, item)
            ResetIndexing()
        End Sub

        Private Sub ResetIndexing()
            ' The whole list is walked, so each insert or removal costs time in proportion to the
            ' collection size.
            For i = 0 To (Me.Count - 1)
                Items(i).Index = i
            Next
        End Sub


#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Items are released only on the managed path (disposing True). The flag is
                    ' set on both paths, so repeated calls do nothing.
                    For Each currentItem As Item In Me.Items
                        currentItem.Dispose()
                    Next
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region
#End Region
    End Class
End Namespace
