Option Strict On


Namespace Measurement
  ''' <summary>
  ''' A single horizontal tick line of a scale. Left, Top, Length and LineWidth are in unzoomed
  ''' units and are only scaled by zoom and shifted by the offsets when drawn.
  ''' </summary>
  Public Class Increment
    Implements ICloneable
    Implements IDisposable

#Region "Private Declarations"
    'Used for most measures of length
    Private _spacing As Single      'distance between increments of measure
    Private _left As Single         'left starting point of series of increments
    Private _top As Single          'top of increments
    Private _visible As Boolean = True 'indicates if the ruler should show the increment
    Private _lineWidth As Single = 0.7F  'width of line
    Private _length As Single            'Length of lines
    Private _isExtendedLength As Boolean 'flag indicating if line is longer than normal
    Private _isMidExtendedLength As Boolean 'flag indicating if line is long enough to create minor interval in mid
    Private _myColor As Color = Color.Gray

    'Used when just need one integer value for location that is not considered a length
    Private _value As Integer

#End Region

#Region "Public Properties"
    'Used for most measures of length
    Public Property Spacing() As Single      'distance between increments of measure
      Get
        Return _spacing
      End Get
      Set(ByVal Value As Single)
        _spacing = Value
      End Set
    End Property

    Public Property Left() As Single         'left starting point of series of increments
      Get
        Return _left
      End Get
      Set(ByVal Value As Single)
        _left = Value
      End Set
    End Property

    Public Property Top() As Single         'top of increments
      Get
        Return _top
      End Get
      Set(ByVal Value As Single)
        _top = Value
      End Set
    End Property

    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal Value As Boolean)
        _visible = Value
      End Set
    End Property

    Public Property LineWidth() As Single
      Get
        Return _lineWidth
      End Get
      Set(ByVal Value As Single)
        _lineWidth = Value
      End Set
    End Property

    Public Property Length() As Single
      Get
        Return _length
      End Get
      Set(ByVal Value As Single)
        _length = Value
      End Set
    End Property

    Public Property IsExtendedLength() As Boolean
      Get
        Return _isExtendedLength
      End Get
      Set(ByVal value As Boolean)
        _isExtendedLength = value
      End Set
    End Property
    Public Property IsMidExtendedLength() As Boolean
      Get
        Return _isMidExtendedLength
      End Get
      Set(ByVal value As Boolean)
        _isMidExtendedLength = value
      End Set
    End Property

    Public Property MyColor() As Color
      Get
        Return _myColor
      End Get
      Set(ByVal Value As Color)
        _myColor = Value
      End Set
    End Property

    'Used when just need one integer value for location that is not considered a length
    Public Property Value() As Integer
      Get
        Return _value
      End Get
      Set(ByVal Value As Integer)
        _value = Value
      End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Scales by zoom first, then subtracts the offset, so the offset is in zoomed pixels. For
    ''' example, Left 10 at zoom 2 with offsetLeft 5 gives x = 15.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")

      If Visible = True Then
        Using myPen As New Pen(MyColor, CInt(LineWidth * zoom))
          Dim myWidth As Integer = 0
          Dim myX1 As Single
          Dim myX2 As Single
          Dim myY1 As Single
          Dim myY2 As Single

          ' CInt rounds to the nearest integer, so the default 0.7 gives a width of 1 at zoom 1
          ' and 0 at zoom 0.5 (0.35 rounds down).
          myWidth = CInt(LineWidth * zoom)

          myX1 = (Left) * zoom - offsetLeft
          myX2 = (Left + Length) * zoom - offsetLeft
          ' Both ends use Top, so the line is always horizontal. It runs right from Left for
          ' Length units.
          myY1 = (Top) * zoom - offsetTop
          myY2 = (Top) * zoom - offsetTop

          Try
            ' A GDI+ ExternalException is caught and ignored, so one failed line does not stop the
            ' caller drawing the rest.
            myGraphics.DrawLine(myPen, myX1, myY1, myX2, myY2)
          Catch ex As System.Runtime.InteropServices.ExternalException
          End Try
        End Using
      End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim returnThis As Increment

      ' Every field is a value type (Single, Boolean, Integer and the Color structure), so the
      ' memberwise copy shares no state with the original.
      returnThis = DirectCast(MemberwiseClone(), Increment)
      Return returnThis
    End Function

#End Region

#Region "IDisposable Implementation"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' No disposable fields are held, so disposing only sets the flag.
      If Not Me.disposedValue Then
        If disposing Then
        End If
      End If
      Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region
  End Class

  ''' <summary>
  ''' The filled column of a thermometer, drawn as a solid rectangle. Position and size are in
  ''' unzoomed units.
  ''' </summary>
  Public Class Mercury
    Implements ICloneable
    Implements IDisposable

#Region "Private Declarations"
    Private _width As Single        'width of mercury
    Private _height As Single      'height of mercury
    Private _left As Single      'left of mercury
    Private _top As Single      'top of mercury
    Private _visible As Boolean = True 'indicates if the ruler should show the mercury
#End Region

#Region "Public Properties"
    Public Property Width() As Single        'width of mercury
      Get
        Return _width
      End Get
      Set(ByVal Value As Single)
        _width = Value
      End Set
    End Property

    Public Property Height() As Single      'height of mercury
      Get
        Return _height
      End Get
      Set(ByVal Value As Single)
        _height = Value
      End Set
    End Property

    Public Property Left() As Single      'left of mercury
      Get
        Return _left
      End Get
      Set(ByVal Value As Single)
        _left = Value
      End Set
    End Property

    Public Property Top() As Single      'top of mercury
      Get
        Return _top
      End Get
      Set(ByVal Value As Single)
        _top = Value
      End Set
    End Property

    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal Value As Boolean)
        _visible = Value
      End Set
    End Property
#End Region

#Region "Public Methods"
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")

      If Visible = True Then
        Using myBrush As New SolidBrush(Color.Red)
          Dim myX1 As Single
          Dim myY1 As Single
          Dim myWidth As Single
          Dim myHeight As Single

          ' Only the position is shifted by the offsets. Width and height are only scaled, so
          ' Width 8 at zoom 1.5 draws 12 wide wherever the thermometer sits.
          myX1 = Left * zoom - offsetLeft
          myY1 = Top * zoom - offsetTop
          myWidth = Width * zoom
          myHeight = Height * zoom

          Dim mercuryRect As New RectangleF(myX1, myY1, myWidth, myHeight)
          Try
            ' Drawing errors from GDI+ are swallowed here as in Increment.Draw.
            myGraphics.FillRectangle(myBrush, mercuryRect)
          Catch ex As System.Runtime.InteropServices.ExternalException
          End Try
        End Using
      End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim returnThis As Mercury

      ' All fields are value types, so this copy is fully independent.
      returnThis = DirectCast(MemberwiseClone(), Mercury)
      Return returnThis
    End Function
#End Region

#Region "IDisposable Implementation"
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
        End If
      End If
      Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region
  End Class
End Namespace
