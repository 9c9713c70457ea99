Namespace Components

    ''' <summary>
    ''' The labels of one exercise, in the order they were added, each also found by its Key.
    ''' </summary>
    Public Class XLabelCollection
        Inherits System.Collections.ObjectModel.Collection(Of XLabel)
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Adds the label under key, which is stored in its Key.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String)
            item.Key = key
            Me.Add(item)
        End Sub

        ''' <summary>
        ''' Adds the label under key, with tag (the kind of label, e.g. "number" for an operand)
        ''' stored in its Tag1.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String, ByVal tag As String)
            item.Tag1 = tag
            Me.Add(item, key)
        End Sub

        ''' <summary>
        ''' The first label whose Key is key, or Nothing when there is none.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLabel
            Get
                For Each myLabel As XLabel In Me
                    If myLabel.Key = key Then Return myLabel
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A new collection holding a clone of each label.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As New XLabelCollection
            For Each myLabel As XLabel In Me
                myClone.Add(CType(myLabel.Clone(), XLabel))
            Next
            Return myClone
        End Function

        ''' <summary>
        ''' Disposes every label and empties the collection.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each myLabel As XLabel In Me
                myLabel.Dispose()
            Next
            Me.Clear()
        End Sub

    End Class

End Namespace
