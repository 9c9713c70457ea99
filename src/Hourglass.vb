''' <summary>
''' Shows the wait cursor for the life of a Using block and restores the previous cursor on
''' Dispose.
''' </summary>
Friend NotInheritable Class Hourglass
    Implements IDisposable

    Private ReadOnly _previous As Cursor

    Public Sub New()
        _previous = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cursor.Current = _previous
    End Sub
End Class
