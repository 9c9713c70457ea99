''' <summary>
''' One whole number of a Base Ten Blocks exercise with its question and answer texts. The
''' exercise writes and reads these three values itself.
''' </summary>
Public Class BaseTenBlocksValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Public Property NumericValue As Integer
        Get
            Return _numericValue
        End Get
        Set(value As Integer)
            _numericValue = value
        End Set
    End Property

    Private _question As String = String.Empty
    Public Property Question As String
        Get
            Return _question
        End Get
        Set(value As String)
            _question = value
        End Set
    End Property

    Private _answer As String = String.Empty
    Public Property Answer As String
        Get
            Return _answer
        End Get
        Set(value As String)
            _answer = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
