' Draws a simple block with a depth effect: a filled rectangle for the front and a slanted outline
' above it for the top. Cube holds a face, a side and a top part, along with its own position and
' size. CubeFace and CubeTop keep their own position and size and draw from those, scaled by zoom
' and shifted by an offset. Cube's location methods move only the Cube itself, so each part has to
' be positioned through MyFace, MySide or MyTop. Cube.Draw paints the face first and the top after
' it.
Imports System.Drawing.Drawing2D

''' <summary>
''' Container for the three parts. The Width and Height given to the constructor are kept on the
''' Cube and are not passed on to any part.
''' </summary>
Public Class Cube
    Implements ICloneable, IDisposable

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        Me.Width = width
        Me.Height = height
    End Sub

    ' Property ----------------------------------------------------
    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _Top = Value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _Left = Value
        End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
    End Property

    ' Face ----------------------------------------------------
    Private _myFace As CubeFace = New CubeFace
    ''' <summary>
    ''' Each Cube starts with its own new face, side and top, and the setters let a caller replace
    ''' them.
    ''' </summary>
    Public Property MyFace() As CubeFace
        Get
            Return _myFace
        End Get
        Set(ByVal Value As CubeFace)
            _myFace = Value
        End Set
    End Property

    ' Side ----------------------------------------------------
    Private _mySide As CubeSide = New CubeSide
    Public Property MySide() As CubeSide
        Get
            Return _mySide
        End Get
        Set(ByVal Value As CubeSide)
            _mySide = Value
        End Set
    End Property

    ' Top ----------------------------------------------------
    Private _myTop As CubeTop = New CubeTop
    Public Property MyTop() As CubeTop
        Get
            Return _myTop
        End Get
        Set(ByVal Value As CubeTop)
            _myTop = Value
        End Set
    End Property

    ''' <summary>
    ''' Only Cube's own Left changes, and the parts keep their coordinates.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    ''' <summary>
    ''' Shifts only the Cube's stored Left, not the parts it holds.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
    End Sub

    ''' <summary>
    ''' The face is drawn before the top, so the top outline lands over the face along their shared
    ''' edge. MySide is not drawn by this method.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, _
                    ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        MyFace.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
        MyTop.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
    End Sub

    ''' <summary>
    ''' A shallow copy, so the clone shares the same face, side and top objects, and moving a part
    ''' through one cube moves it in both.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only records that disposal ran. No resources are released, and the parts are not
        ' disposed.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Front rectangle of the block, filled in Color, which is gray unless changed.
''' </summary>
Public Class CubeFace
    Implements ICloneable, IDisposable

    Public Sub New()

    End Sub

    ' Property ----------------------------------------------------
    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _Top = Value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _Left = Value
        End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
    End Property

    Private _color As Color = Color.Gray
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property

    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
    End Sub

    ''' <summary>
    ''' Scales position and size by zoom, then subtracts the offsets. For example, Left 10, Top 20
    ''' and Width 30 at zoom 2 with zero offsets fills from (20, 40) with width 60.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, _
                    ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Dim brush As New SolidBrush(Me.Color)

        Dim myX As Single = Me.Left * zoom - leftOffset
        Dim myY As Single = Me.Top * zoom - topOffset
        Dim myWidth As Single = Me.Width * zoom
        Dim myHeight As Single = Me.Height * zoom

        myGraphics.FillRectangle(brush, myX, myY, myWidth, myHeight)
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' All fields are integers and a Color structure, so this shallow copy is fully independent of
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Same pattern as Cube: sets the flag and releases nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Top of the block, drawn as a parallelogram that leans up and to the right from the top edge
''' starting at Left, Top.
''' </summary>
Public Class CubeTop
    Implements ICloneable, IDisposable

    ' Property ----------------------------------------------------
    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _Top = Value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _Left = Value
        End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
    End Property

    Private _color As Color = Color.Gray
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property

    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
    End Sub

    Public Sub Draw(ByVal myGraphics As Graphics, ByVal leftOffset As Integer, ByVal topOffset As Integer, _
                    ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Dim brush As New SolidBrush(Me.Color)

        Dim x As Single = Me.Left * zoom - leftOffset
        Dim y As Single = Me.Top * zoom - topOffset
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom

        ' A and D are the ends of the top edge, and B and C sit a quarter of the width to the
        ' right and a quarter of the height above them. With x 0, y 100, width 40 and height 40
        ' the points are (0,100), (10,90), (50,90) and (40,100).
        Dim A As New PointF(x, y)
        Dim B As New PointF(x + width * 0.25, y - height * 0.25)
        Dim C As New PointF(x + width * 1.25, y - height * 0.25)
        Dim D As New PointF(x + width, y)

        Dim myPath As GraphicsPath = New GraphicsPath

        ' CloseFigure adds the fourth side, from D back to A.
        myPath.StartFigure()
        myPath.AddLine(A, B)
        myPath.AddLine(B, C)
        myPath.AddLine(C, D)
        myPath.CloseFigure()

        ' Only the outline is drawn, in opaque red two pixels wide whatever the zoom. The shape is
        ' not filled.
        Dim myPen As New Pen(System.Drawing.Color.FromArgb(255, 255, 0, 0), 2)
        myGraphics.DrawPath(myPen, myPath)
        myPen.Dispose()
        myPath.Dispose()
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' All fields are value types, so the copy shares nothing with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Sets the flag only, since this part holds no resources of its own between draws.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
