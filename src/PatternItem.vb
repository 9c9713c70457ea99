''' <summary>
''' Holds one pattern string and an on/off flag. Clone returns a shallow member copy, and since both
''' fields are a string and a Boolean, the copy shares no changeable objects with the original.
''' </summary>
Public Class PatternItem
    Implements ICloneable

    Private _value As String
    Private _active As Boolean

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal strValue As String)
            _value = strValue
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal blnActive As Boolean)
            _active = blnActive
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

End Class
