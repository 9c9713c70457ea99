' Holds the multiplicand and multiplier settings objects for the multiplication exercise type.
' Each starts as a new instance with its own defaults and can be replaced as a whole through its
' property.
Partial Public Class BasicMultiplication
    Inherits BasicOperations

#Region "Declarations"

    Private _multiplicand As New BasicMultiplicationMultiplicand
    Private _multiplier As New BasicMultiplicationMultiplier

#End Region


#Region "Properties"

    Public Property Multiplicand As BasicMultiplicationMultiplicand
        Get
            Return Me._multiplicand
        End Get
        Set(value As BasicMultiplicationMultiplicand)
            Me._multiplicand = value
        End Set
    End Property

    Public Property Multiplier As BasicMultiplicationMultiplier
        Get
            Return Me._multiplier
        End Get
        Set(value As BasicMultiplicationMultiplier)
            Me._multiplier = value
        End Set
    End Property

#End Region

End Class
