' Holds an integer index with singular and plural strings. Clone is a plain MemberwiseClone, which
' suffices because the fields are an Integer and two immutable strings.
Namespace CustomQuestions
Public Class CustomObject
    Implements ICloneable

    ''' <summary>
    ''' Both strings start empty and stay non-Nothing unless a setter assigns Nothing.
    ''' </summary>
    Private _index As Integer
    Private _singular As String = String.Empty
    Private _plural As String = String.Empty

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(value As Integer)
            _index = value
        End Set
    End Property
    Public Property Singular() As String
        Get
            Return _singular
        End Get
        Set(ByVal value As String)
            _singular = value
        End Set
    End Property
    Public Property Plural() As String
        Get
            Return _plural
        End Get
        Set(ByVal value As String)
            _plural = value
        End Set
    End Property
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class
End Namespace
