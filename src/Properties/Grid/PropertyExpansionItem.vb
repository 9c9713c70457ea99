Namespace Properties.Grid
''' <summary>
''' Records one grid entry's index, key, display name, whether it is expanded and the entries
''' under it. Expanded defaults to True.
''' </summary>
Public Class PropertyExpansionItem

#Region "Properties"

    Private _intIndex As Integer
    Property Index() As Integer
        Get
            Return _intIndex
        End Get
        Set(ByVal value As Integer)
            _intIndex = value
        End Set
    End Property

    Private _key As String = String.Empty
    Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    Private _title As String = String.Empty
    Property DisplayName() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Private _expanded As Boolean = True
    Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            _expanded = value
        End Set
    End Property

    Private _children As New List(Of PropertyExpansionItem)
    ReadOnly Property Children() As List(Of PropertyExpansionItem)
        Get
            Return _children
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The other fields are value types or immutable strings; the entries under this one are
    ''' cloned too, so the copy shares nothing that can change.
    ''' </summary>
    Public Function Clone() As Object
        Dim clonedItem As PropertyExpansionItem = DirectCast(Me.MemberwiseClone(), PropertyExpansionItem)
        clonedItem._children = Me._children.Select(Function(child) DirectCast(child.Clone(), PropertyExpansionItem)).ToList()
        Return clonedItem
    End Function

End Class
End Namespace
