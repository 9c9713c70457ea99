Namespace Components

    ''' <summary>
    ''' The rich labels of one exercise, in the order they were added, each also found by its Key.
    ''' </summary>
    Public Class XRichLabelCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRichLabel)
        Implements ICloneable

        ''' <summary>
        ''' Adds the label under key, which is stored in its Key.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As XRichLabel, ByVal key As String)
            item.Key = key
            Me.Add(item)
        End Sub

        ''' <summary>
        ''' The first label whose Key is key, or Nothing when there is none.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As XRichLabel
            Get
                For Each myLabel As XRichLabel In Me
                    If myLabel.Key = key Then Return myLabel
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A new collection holding a clone of each label.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As New XRichLabelCollection
            For Each myLabel As XRichLabel In Me
                myClone.Add(CType(myLabel.Clone(), XRichLabel))
            Next
            Return myClone
        End Function

    End Class

End Namespace
