Namespace MyMath
    ''' <summary>
    ''' One stretch of a value range in which every value has the same number of digits, as made by
    ''' Utilities.SetRanges. Balanced draws pick a DigitRange first.
    ''' </summary>
    Public Class DigitRange

        Private _low As Long
        Private _high As Long

        Public Sub New(ByVal low As Long, ByVal high As Long)
            _low = low
            _high = high
        End Sub

#Region "Properties"

        Public ReadOnly Property Min() As Long
            Get
                Return _low
            End Get
        End Property

        Public ReadOnly Property Max() As Long
            Get
                Return _high
            End Get
        End Property

#End Region
    End Class
End Namespace
