' Models one horizontal row of items during layout: a Width and Left fixed at construction, an
' item collection, and a CurrentLeft/CurrentTop position that starts at the row's left edge.
' AcquireActualRowHeight sets Height from the tallest item, so call it after all items are added.
' Dispose calls Dispose on each item.
#Region " Class "
Public Class DisplayRow

#Region " Fields "
    Private _myItems As New Items.ItemCollection
    Private _sectionIndex As Integer
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _currentLeft As Integer
    Private _currentTop As Integer
#End Region

#Region " Constructors "
    ''' <summary>
    ''' CurrentLeft starts equal to Left, so the first item goes at the row's left edge; CurrentTop
    ''' and Height stay 0.
    ''' </summary>
    Public Sub New(ByVal width As Integer, ByVal left As Integer)
        Me.Width = width
        Me.Left = left
        Me.CurrentLeft = left
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property MyItems() As Items.ItemCollection
        Get
            Return _myItems
        End Get
    End Property
    Public Property SectionIndex() As Integer
        Get
            Return _sectionIndex
        End Get
        Set(ByVal value As Integer)
            _sectionIndex = value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property
    Public Property CurrentLeft() As Integer
        Get
            Return _currentLeft
        End Get
        Set(ByVal value As Integer)
            _currentLeft = value
        End Set
    End Property
    Public Property CurrentTop() As Integer
        Get
            Return _currentTop
        End Get
        Set(ByVal value As Integer)
            _currentTop = value
        End Set
    End Property
#End Region

#Region " Functions "
    ''' <summary>
    ''' Keeps the largest item Height, stores it in Height and returns it. For heights 12, 20 and 15
    ''' the result is 20. An empty row gives 0, and because the maximum starts at 0, negative
    ''' heights never push it below 0.
    ''' </summary>
    Public Function AcquireActualRowHeight() As Integer
        Dim ActualRowHeight As Integer
        For Each Item As Items.Item In Me.MyItems
            If Item.Height > ActualRowHeight Then ActualRowHeight = Item.Height
        Next
        Me.Height = ActualRowHeight
        Return Me.Height
    End Function
    Public Sub Dispose()
        ' Each item is disposed but left in the collection; setting the loop variable to Nothing
        ' removes nothing.
        For Each Item As Items.Item In Me.MyItems
            Item.Dispose()
            Item = Nothing
        Next
    End Sub
#End Region

End Class
#End Region
