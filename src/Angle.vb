' Draws an angle as two arrow-tipped rays from a shared vertex, one at BaseAngle and one at
' BaseAngle plus SweepAngle, with a small arc between them. Position and size are kept in unzoomed
' layout units, and Draw scales them by zoom and subtracts the scroll offsets. Angles run
' counterclockwise in degrees from the positive X axis, so GetPoint flips Y and DrawArc receives
' negated angles.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Angle
    Implements ICloneable

    Private _width As Integer = 160
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Private _height As Integer = 160
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Private _baseAngle As Integer = 180
    Public Property BaseAngle() As Integer
        Get
            Return _baseAngle
        End Get
        Set(ByVal value As Integer)
            _baseAngle = value
        End Set
    End Property

    Private _sweepAngle As Integer = 45
    Public Property SweepAngle() As Integer
        Get
            Return _sweepAngle
        End Get
        Set(ByVal value As Integer)
            _sweepAngle = value
        End Set
    End Property

    Private _color As Color = Color.Black
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Sub New(ByVal baseAngle As Integer, ByVal sweepAngle As Integer)
        Me.BaseAngle = baseAngle
        Me.SweepAngle = sweepAngle
    End Sub

    Public Sub Update(ByVal sweepAngle As Integer)
        Me.SweepAngle = sweepAngle
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer,
                       ByVal offsetTop As Integer)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim myPen As New Pen(Me.Color, 1)

        myPen.EndCap = LineCap.ArrowAnchor

        Const lineLength As Double = 1 ' This indicates the relative scale of the radius line.  1 is the standard length.

        ' The vertex is the center of the Width by Height box: with Width 160, Left 0, zoom 1 and
        ' no offset, the radius is 80 and the vertex X is 80.
        Dim angleRadius As Integer = (Me.Width \ 2) * zoom
        Dim angleLeft As Integer = Me.Left * zoom + angleRadius - offsetLeft
        Dim angleTop As Integer = Me.Top * zoom + CInt((Me.Height \ 2) * zoom) - offsetTop

        Dim centerPoint As New Point(angleLeft, angleTop)

        Dim radiusPoint As Point = GetPoint(Me.BaseAngle, angleRadius * lineLength, centerPoint)

        graphics.DrawLine(myPen, centerPoint, radiusPoint)

        ' For the defaults 180 and 45 this ray points at 225 degrees, which GetPoint places about
        ' 57 pixels left of and 57 pixels below the vertex at radius 80.
        radiusPoint = GetPoint(Me.SweepAngle + Me.BaseAngle, angleRadius * lineLength, centerPoint)

        graphics.DrawLine(myPen, centerPoint, radiusPoint)


        ' The arc box is 30% of the shape size and is centered on the shape center in unzoomed
        ' units before it is scaled; at Width 160 it is 48 wide, with its left edge at Left plus
        ' 56.
        Dim arcWidth As Integer = Me.Width * 0.3

        ' get height of arc (should be same as width)
        Dim arcHeight As Integer = Me.Height * 0.3

        ' set the left position of the arc
        Dim arcLeft As Integer = Me.Left + Me.Width \ 2 - arcWidth \ 2

        ' set the top position of the arc
        Dim arcTop As Integer = Me.Top + Me.Height \ 2 - arcHeight \ 2

        arcWidth = arcWidth * zoom
        arcHeight = arcHeight * zoom
        arcLeft = CInt(arcLeft * zoom) - offsetLeft
        arcTop = CInt(arcTop * zoom) - offsetTop

        Dim myRectangle = New Rectangle(arcLeft, arcTop, arcWidth, arcHeight)
        Dim arcPen = New Pen(Me.Color, 1)

        ' GDI+ measures arc angles clockwise, so both angles are negated to make the arc sweep the
        ' same way as the rays.
        graphics.DrawArc(arcPen, myRectangle, 0 - Me.BaseAngle, 0 - Me.SweepAngle)

        myPen.Dispose()
        arcPen.Dispose()
    End Sub

    ''' <summary>
    ''' Y is subtracted because screen Y grows downward, which makes positive angles turn
    ''' counterclockwise; each coordinate is rounded to the nearest pixel.
    ''' </summary>
    Private Shared Function GetPoint(ByVal degrees As Double, ByVal radius As Double, ByVal center As Point) As Point
        Dim radian As Double = degrees * (Math.PI / 180)

        Return New Point With {
            .X = CType(center.X + Math.Round(radius * Math.Cos(radian)), Integer),
            .Y = CType(center.Y - Math.Round(radius * Math.Sin(radian)), Integer)
        }
    End Function

    ''' <summary>
    ''' Every field is a value type, so the memberwise copy is fully independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone(), Angle)
    End Function
End Class
