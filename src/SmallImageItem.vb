''' <summary>
''' Holds one image together with a position number and an active flag; Clone makes a shallow copy
''' of all three.
''' </summary>
Public Class SmallImageItem
    Implements ICloneable

#Region "Properties"

    Private _index As Integer
    ''' <summary>
    ''' Index is a plain stored number; this class never renumbers it.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Private _myImage As Image
    Public Property MyImage() As Image
        Get
            Return _myImage
        End Get
        Set(ByVal value As Image)
            _myImage = value
        End Set
    End Property

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The copy shares the same Image object as the original, so disposing or changing the
        ' image through one instance affects both.
        Return MemberwiseClone()
    End Function

End Class
