' Draws a circle with a line showing either its diameter or its radius, with the value text
' centered just above that line. Geometry is stored in unzoomed units and scaled by zoom at draw
' time, and the font is enlarged the same way on each draw. The circle owns its Font: the setter
' and Clone each store a private copy and Dispose releases it, so each instance must be disposed
' separately.
Imports System.Drawing

Public Class Circle
    Implements ICloneable, IDisposable

#Region "  Class Level Variables  "
    Private _width As Integer = 160
    Private _height As Integer = 160
    Private _left As Integer
    Private _top As Integer
    Private _radius As Integer = 5
    Private _font As New Font(FontFamily.GenericSansSerif, 12)
    Private _color As Color = Color.Black
    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Diameter
    Private _value As String = String.Empty
#End Region

#Region "  Properties  "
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

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Radius() As Integer
        Get
            Return _radius
        End Get
        Set(ByVal value As Integer)
            _radius = value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            ' The incoming font is cloned and the old one is disposed only after the swap, so the
            ' caller keeps ownership of the font it passed in.
            Dim oldFont As Font = _font
            _font = DirectCast(value.Clone(), Font)
            If oldFont IsNot Nothing Then oldFont.Dispose()
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            _displayedValue = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property
#End Region

#Region "  Class Functions  "
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer,
                    ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' We want the displayed value to be the size in total pixels so we need to modify it by 
        ' the current zoom factor.
        Dim displayedFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        ' Draw the circle
        Dim myPen As New Pen(Me.Color, 1)
        Dim circleBounds As Rectangle
        ' Bounds are scaled and shifted into device pixels; with Left 10, Width 160, zoom 1.5 and
        ' no offset, the circle starts at 15 and is 240 wide.
        Dim circleLeft As Integer = (Me.Left * zoom) - offsetLeft
        Dim circleTop As Integer = (Me.Top * zoom) - offsetTop
        Dim circleWidth As Integer = Me.Width * zoom
        Dim circleHeight As Integer = Me.Height * zoom

        circleBounds = New Rectangle(circleLeft, circleTop, circleWidth, circleHeight)
        graphics.DrawEllipse(myPen, circleBounds)

        ' Draw the line for the displayed value
        Dim point1X As Integer
        Dim point1Y As Integer
        Dim point2X As Integer
        Dim point2Y As Integer
        ' Text width is measured with the unzoomed font and then scaled, so it can be compared
        ' with the scaled circle width.
        Dim firstStringWidth As Integer = Utilities.GetStringWidth(Me.Value, Me.Font) * zoom

        ' Both lines run along the vertical middle starting from the left edge: the diameter line
        ' goes to the right edge and the radius line goes to the center. The text box is widened
        ' to at least the line length so the centered text sits over the line; for a 160-wide
        ' circle and a 40-wide value, the diameter box becomes 160.
        Select Case Me.DisplayedValue
            Case CirclesDisplayedValuesEnumeration.Diameter
                point1X = circleLeft
                point1Y = circleTop + (circleHeight \ 2)
                point2X = circleLeft + circleWidth
                point2Y = circleTop + (circleHeight \ 2)

                If circleWidth > firstStringWidth Then firstStringWidth = circleWidth
            Case CirclesDisplayedValuesEnumeration.Radius
                point1X = circleLeft
                point1Y = circleTop + (circleHeight \ 2)
                point2X = circleLeft + (circleWidth \ 2)
                point2Y = circleTop + (circleHeight \ 2)

                If (circleWidth \ 2) > firstStringWidth Then firstStringWidth = circleWidth \ 2
        End Select

        graphics.DrawLine(myPen, point1X, point1Y, point2X, point2Y)

        ' Draw the text for the displayed value
        Dim myBrush As New SolidBrush(Me.Color)
        ' Height is measured with the unzoomed font wrapped at Width and then scaled, and the box
        ' is placed so that its bottom edge rests on the line.
        Dim firstStringHeight As Integer = Utilities.GetStringHeight(Me.Value, Me.Font, Me.Width) * zoom
        Dim firstPoint = New Point(circleLeft, point1Y - firstStringHeight)
        Dim drawStringBounds As Rectangle

        ' The caller's format is cloned before centering is applied, so the StringFormat passed in
        ' is left unchanged.
        Dim endFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
        endFormat.Alignment = StringAlignment.Center
        endFormat.LineAlignment = StringAlignment.Center

        drawStringBounds = New Rectangle(firstPoint.X, firstPoint.Y, firstStringWidth, firstStringHeight)
        graphics.DrawString(Me.Value, displayedFont, myBrush, drawStringBounds, endFormat)

        ' Every GDI+ object created in this method is disposed here.
        myBrush.Dispose()
        endFormat.Dispose()
        myPen.Dispose()
        displayedFont.Dispose()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated Dispose calls harmless; the owned font is the only resource
        ' released.
        If Not Me.disposedValue Then
            If disposing Then
                ' Each clone holds its own copy of this Font, so disposing one circle leaves the
                ' others usable.
                Me._font.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies only the Font reference, so the clone's font is replaced with a
        ' fresh copy.
        Dim myClone As Circle = DirectCast(MyBase.MemberwiseClone(), Circle)
        myClone._font = DirectCast(Me._font.Clone(), Font)

        Return myClone
    End Function
#End Region
End Class
