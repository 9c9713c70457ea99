''' <summary>
''' Holds one vertical column of a laid-out section: its list of DisplayElements, its size, its left
''' edge, a current top/left placement position, and a background color. DisplaySection creates
''' these columns and sets Width, SectionIndex and BackgroundColor on each, while Height, Left and
''' the placement position stay 0 until a caller sets them. Disposing the column calls Dispose on
''' its element collection.
''' </summary>
Public Class DisplayColumn
    Implements IDisposable

#Region " Fields "
    ''' <summary>
    ''' Created with the column and exposed only through a read-only property, so callers add to
    ''' this same collection instead of replacing it.
    ''' </summary>
    Private _elements As New MyCollections.TCollection(Of DisplayElement)
    Private _sectionIndex As Integer
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    ''' <summary>
    ''' CurrentTop and CurrentLeft act as a placement position separate from Left; both start at 0.
    ''' </summary>
    Private _currentTop As Integer
    Private _currentLeft As Integer
    ''' <summary>
    ''' Defaults to white, but DisplaySection overwrites it with the section's own background color.
    ''' </summary>
    Private _backgroundColor As Color = Color.White
#End Region

#Region " Constructors "
    Public Sub New()
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property Elements() As MyCollections.TCollection(Of DisplayElement)
        Get
            Return _elements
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
    Public Property CurrentTop() As Integer
        Get
            Return _currentTop
        End Get
        Set(ByVal value As Integer)
            _currentTop = value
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
    Public Property BackgroundColor() As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
        End Set
    End Property
#End Region

#Region " Dispose "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set after this check, so a second Dispose call never reaches
        ' _elements.Dispose again.
        If Not Me.disposedValue Then
            If disposing Then
                _elements.Dispose()
            End If
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Once disposal has run, the runtime is told this object needs no finalization.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
