' Keeps undo and redo history of epigraph collections as snapshots, with CurrentData as the latest
' one. AddToStack pushes the previous snapshot onto the undo list and clears redo. UndoPull and
' RedoPull move CurrentData to the opposite list and make that list's top entry current.
' SetCurrent sets a baseline without touching either list.
Imports System.Xml.Serialization, System.IO

Namespace DesignElements
Public Class EpigraphsUndoRedo

#Region "Private storage"

    Sub New()
        _undoStack = New ArrayList()
        _redoStack = New ArrayList()
    End Sub

    Private _currentData As MyCollections.TCollection(Of Epigraph)
    Private _undoStack As ArrayList
    Private _redoStack As ArrayList

#End Region

#Region "Properties"

    Public ReadOnly Property CurrentData() As MyCollections.TCollection(Of Epigraph)
        Get
            Return _currentData
        End Get
    End Property

    Public ReadOnly Property UndoStack() As ArrayList
        Get
            Return _undoStack
        End Get
    End Property

    Public ReadOnly Property RedoStack() As ArrayList
        Get
            Return _redoStack
        End Get
    End Property

#End Region

    Friend Sub SetCurrent(ByVal data As MyCollections.TCollection(Of Epigraph))
        ' Stores the result of Clone rather than the caller's collection itself.
        _currentData = DirectCast(data.Clone(), ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Epigraph))
    End Sub

    Friend Sub AddToStack(ByVal data As MyCollections.TCollection(Of Epigraph))
        'update the undo/redo stacks
        RedoStack.Clear()
        ' Nothing is pushed while there is no current snapshot, so after Clear the first
        ' AddToStack only sets the baseline.
        If CurrentData IsNot Nothing Then
            UndoStack.Add(CurrentData)
        End If
        _currentData = DirectCast(data.Clone(), ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Epigraph))
        'remove stack level 10 to avoid overflows
        RemoveStackBottom()
    End Sub

    ''' <summary>
    ''' Example: after SetCurrent(A) and AddToStack(B), undo holds A and current is B; UndoPull puts
    ''' B on redo, makes A current and returns a clone of A rather than the stored A. An empty undo
    ''' list returns Nothing and changes nothing.
    ''' </summary>
    Public Function UndoPull() As MyCollections.TCollection(Of Epigraph)
        If UndoStack.Count = 0 Then Return Nothing

        RedoStack.Add(CurrentData)

        Dim temp As MyCollections.TCollection(Of Epigraph) = DirectCast(UndoStack(UndoStack.Count - 1), ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Epigraph))
        _currentData = temp
        Dim out As MyCollections.TCollection(Of Epigraph) = DirectCast(temp.Clone(), ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Epigraph))
        UndoStack.Remove(temp)

        Return out
    End Function

    Public Function RedoPull() As MyCollections.TCollection(Of Epigraph)
        'update the undo/redo stack
        UndoStack.Add(CurrentData)

        Dim temp As MyCollections.TCollection(Of Epigraph) = DirectCast(RedoStack(RedoStack.Count - 1), ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Epigraph))
        _currentData = temp
        Dim out As MyCollections.TCollection(Of Epigraph) = DirectCast(temp.Clone(), ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Epigraph))
        RedoStack.Remove(temp)

        Return out
    End Function

    Private Sub RemoveStackBottom()
        'preserves a stack of only 10 elements, to avoid memory overflows or sluggish performance
        If UndoStack.Count > 10 Then
            UndoStack.RemoveAt(0)
        End If
    End Sub

    Public Sub Clear()
        UndoStack.Clear()
        RedoStack.Clear()
        _currentData = Nothing
    End Sub

End Class
End Namespace
