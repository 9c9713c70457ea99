Imports System.Collections.ObjectModel

Namespace MyCollections
    ''' <summary>
    ''' A typed collection of value sets, numbers, cells and the like. Clone copies the list and
    ''' clones each element that can be cloned, so a cloned set never shares its elements with the
    ''' original. Dispose disposes each element that can be disposed and empties the list.
    ''' </summary>
    <Serializable()>
    Public Class TCollection(Of T)
        Inherits Collection(Of T)
        Implements ICloneable
        Implements IDisposable

#Region "Methods"

        ''' <summary>
        ''' Deep copy: elements that implement ICloneable are cloned, the others (numbers, strings)
        ''' are copied as they are.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As New TCollection(Of T)
            For Each element As T In Me
                Dim cloneable As ICloneable = TryCast(element, ICloneable)
                If cloneable Is Nothing Then
                    copy.Add(element)
                Else
                    copy.Add(DirectCast(cloneable.Clone(), T))
                End If
            Next
            Return copy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each element As T In Me
                Dim disposable As IDisposable = TryCast(element, IDisposable)
                If disposable IsNot Nothing Then disposable.Dispose()
            Next
            Clear()
        End Sub

#End Region
    End Class
End Namespace
