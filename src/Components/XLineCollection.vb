Namespace Components

    ''' <summary>
    ''' The lines of one exercise, in the order they were added, each also found by its Key.
    ''' </summary>
    Public Class XLineCollection
        Inherits System.Collections.ObjectModel.Collection(Of XLine)
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Adds the line under key, which is stored in its Key.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As XLine, ByVal key As String)
            item.Key = key
            Me.Add(item)
        End Sub

        ''' <summary>
        ''' The first line whose Key is key, or Nothing when there is none.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLine
            Get
                For Each myLine As XLine In Me
                    If myLine.Key = key Then Return myLine
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A new collection holding a clone of each line.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As New XLineCollection
            For Each myLine As XLine In Me
                myClone.Add(CType(myLine.Clone(), XLine))
            Next
            Return myClone
        End Function

        ''' <summary>
        ''' Disposes every line and empties the collection.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each myLine As XLine In Me
                myLine.Dispose()
            Next
            Me.Clear()
        End Sub

    End Class

End Namespace
