''' <summary>
''' Wraps a single Items.Item reference; its Dispose only sets that reference to Nothing and calls
''' nothing on the item itself.
''' </summary>
Public Class DisplayItem

#Region " Property "
    Private _dataItem As Items.Item
    Public Property MyDataItem() As Items.Item
        Get
            Return _dataItem
        End Get
        Set(ByVal value As Items.Item)
            _dataItem = value
        End Set
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
    End Sub
#End Region

#Region " Methods "
    Public Sub Dispose()
        Me.MyDataItem = Nothing
    End Sub
#End Region

End Class
