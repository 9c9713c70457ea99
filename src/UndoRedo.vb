Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.MyCollections

''' <summary>
''' Keeps an undo/redo history of DocumentData snapshots. After SetCurrent or AddToStack,
''' CurrentDocData holds a clone of the latest state. AddToStack records a new state by pushing the
''' previous current snapshot onto the undo stack and emptying the redo stack. UndoPull and RedoPull
''' move the current snapshot to the opposite stack, make the popped snapshot current, and return a
''' further clone so the caller's edits cannot alter stored snapshots. Close releases everything and
''' must be the last call.
''' </summary>
Public Class UndoRedo

    Private _currentDocData As DocumentData
    Private _undoStack As New TCollection(Of DocumentData)
    Private _redoStack As New TCollection(Of DocumentData)


#Region " Properties"


    Public Property CurrentDocData() As DocumentData
        Get
            Return Me._currentDocData
        End Get
        Set(ByVal value As DocumentData)
            Me._currentDocData = value
        End Set
    End Property

    Public ReadOnly Property UndoStack() As TCollection(Of DocumentData)
        Get
            Return Me._undoStack
        End Get
    End Property


    Public ReadOnly Property RedoStack() As TCollection(Of DocumentData)
        Get
            Return Me._redoStack
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Replaces the current snapshot with a clone and leaves both stacks unchanged.
    ''' </summary>
    Public Sub SetCurrent(ByVal docData As DocumentData)

        If docData Is Nothing Then
            Throw New ArgumentNullException("docData")
        End If

        Dim cloneDocData As DocumentData = DirectCast(docData.Clone(), DocumentData)
        Me.CurrentDocData = cloneDocData

    End Sub

    Public Sub AddToStack(ByVal docData As DocumentData)

        RedoStack.Clear()
        ' Before anything is current there is nothing to push onto the undo stack.
        If Not Me.CurrentDocData Is Nothing Then UndoStack.Add(Me.CurrentDocData)

        Dim cloneDocData As DocumentData = DirectCast(docData.Clone(), DocumentData)
        CurrentDocData = cloneDocData

        ' With six entries after the push, index 0 (the oldest snapshot) is dropped, leaving five.
        RemoveStackBottom()

    End Sub

    Public Function UndoPull() As DocumentData

        ' Nothing tells the caller there is no history to undo.
        If UndoStack.Count = 0 Then Return Nothing
        RedoStack.Add(Me.CurrentDocData)

        Dim popDocData As DocumentData = UndoStack(UndoStack.Count - 1)
        Me.CurrentDocData = popDocData

        Dim clonedDocData As DocumentData = DirectCast(popDocData.Clone(), DocumentData)
        UndoStack.Remove(popDocData)
        Return (clonedDocData)

    End Function

    Public Function RedoPull() As DocumentData

        ' Mirrors UndoPull: the current snapshot moves to the undo stack, and the newest redo
        ' entry becomes current.
        UndoStack.Add(Me.CurrentDocData)

        Dim popDocData As DocumentData = RedoStack(RedoStack.Count - 1)
        CurrentDocData = popDocData

        Dim clonedDocData As DocumentData = DirectCast(popDocData.Clone(), DocumentData)
        RedoStack.Remove(popDocData)
        Return (clonedDocData)

    End Function

    Private Sub RemoveStackBottom()

        If UndoStack.Count > 5 Then
            UndoStack.RemoveAt(0)
        End If

    End Sub

    Public Sub Close()

        UndoStack.Clear()
        ' Because the stacks become Nothing here, no other member may be called on this instance
        ' afterwards.
        _undoStack = Nothing
        RedoStack.Clear()
        _redoStack = Nothing

        CurrentDocData = Nothing

    End Sub


End Class
