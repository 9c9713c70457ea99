Namespace Money

    ''' <summary>
    ''' An item on a shopping price list: its name and the price of one.
    ''' </summary>
    Public Class ShoppingItem
        Implements ICloneable

        Private _singular As String = String.Empty
        Public Property Singular() As String
            Get
                Return _singular
            End Get
            Set(ByVal value As String)
                _singular = value
            End Set
        End Property

        ''' <summary>
        ''' The price of one item; CalculateTotalItemsCost adds each item's UnitPrice once, so a
        ''' pencil at 0.25 and a pen at 0.95 total 1.20.
        ''' </summary>
        Private _unitPrice As Decimal
        Public Property UnitPrice() As Decimal
            Get
                Return _unitPrice
            End Get
            Set(ByVal value As Decimal)
                _unitPrice = value
            End Set
        End Property

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The copy gets both fields, an immutable String and a Decimal value, so setting the
            ' copy's properties leaves the original item unchanged.
            Return MemberwiseClone()
        End Function

    End Class

End Namespace
