' Defines a straight line element whose endpoint coordinates X1/Y1 and X2/Y2 are kept in step with
' the Left and Top it inherits from Item. Each positioning call sets or shifts the box and both
' endpoints together, so a line placed by SetLocationLeft and SetLocationTop runs horizontally
' from Left to Left plus Width at height Top. Draw scales those endpoints by zoom, subtracts the
' offsets and strokes them with a pen of the chosen colour, width and dash style. Edit returns
' False and WriteXml hands the writer back untouched.
Imports System.Drawing.Drawing2D

Namespace Items
    Public Class LineItem
        Inherits Item

#Region "Properties"

        ''' <summary>
        ''' Endpoints are stored in unscaled layout units; only Draw applies zoom and offsets to
        ''' them.
        ''' </summary>
        Private _x1 As Integer
        Public Property X1() As Integer
            Get
                Return _x1
            End Get
            Set(ByVal value As Integer)
                _x1 = value
            End Set
        End Property

        Private _x2 As Integer
        Public Property X2() As Integer
            Get
                Return _x2
            End Get
            Set(ByVal value As Integer)
                _x2 = value
            End Set
        End Property

        Private _y1 As Integer
        Public Property Y1() As Integer
            Get
                Return _y1
            End Get
            Set(ByVal value As Integer)
                _y1 = value
            End Set
        End Property

        Private _y2 As Integer
        Public Property Y2() As Integer
            Get
                Return _y2
            End Get
            Set(ByVal value As Integer)
                _y2 = value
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

        Private _lineWidth As Integer = 1
        Public Property LineWidth() As Integer
            Get
                Return _lineWidth
            End Get
            Set(ByVal value As Integer)
                _lineWidth = value
            End Set
        End Property

        Private _dashstyle As DashStyle = DashStyle.Solid
        Public Property DashStyle() As DashStyle
            Get
                Return _dashstyle
            End Get
            Set(ByVal value As DashStyle)
                _dashstyle = value
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
            ItemType = Enumerations.ItemTypeEnumeration.Line
        End Sub

        ''' <summary>
        ''' Height is set to the line thickness so a layout reserves vertical room for the stroke; a
        ''' 3-unit line occupies 3 units of height.
        ''' </summary>
        Public Sub New(ByVal color As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            ItemType = Enumerations.ItemTypeEnumeration.Line
            Me.Color = color
            Me.Width = width
            Me.LineWidth = lineWidth
            Me.Height = lineWidth
        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            ' The line spans the item's full width from its left edge, so Left 10 and Width 100
            ' give X1 10 and X2 110. columnWidth plays no part.
            Me.X1 = Me.Left
            Me.X2 = Me.Left + Me.Width
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            ' Both endpoints move by the same amount as the box, so the line keeps its length when
            ' shifted.
            Me.X1 += leftAdjustment
            Me.X2 += leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ' Placing the top puts both ends at the same Y, which makes the line horizontal.
            Me.Y1 = Me.Top
            Me.Y2 = Me.Top
        End Sub


        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            Me.Y1 += topAdjustment
            Me.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' Every field declared here is a number, a Color structure or an enum, so the shallow
            ' copy shares none of them with the original.
            Dim newLineItem As LineItem = DirectCast(MemberwiseClone(), LineItem)
            Return newLineItem
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim myPen As Pen
            Dim penWidth As Single = Me.LineWidth * zoom
            ' GDI+ centres a stroke on its path, so the path is pushed down by half the width to
            ' keep the stroke inside the band reserved below Top. CInt rounds halves to even:
            ' width 3 gives 1.5, which becomes 2, and width 5 gives 2.5, which also becomes 2.
            Dim shift As Integer = CInt(Me.LineWidth / 2)
            Dim startX As Single = Me.X1 * zoom - offsetLeft
            Dim endX As Single = Me.X2 * zoom - offsetLeft
            ' The shift is added before scaling. At zoom 2, a line with Y1 50 and width 4 is drawn
            ' at (50 + 2) * 2 - offsetTop, which is 104 - offsetTop.
            Dim startY As Single = (Me.Y1 + shift) * zoom - offsetTop
            Dim endY As Single = (Me.Y2 + shift) * zoom - offsetTop
            myPen = New Pen(Me.Color, penWidth)
            ' Dot and Dash use custom patterns measured in multiples of the pen width: 1 on, 3 off
            ' for Dot and 3 on, 3 off for Dash. Any other style keeps the pen's default solid
            ' stroke.
            If Me.DashStyle = DashStyle.Dot Then
                myPen.DashPattern = New Single() {1, 3}
            ElseIf Me.DashStyle = DashStyle.Dash Then
                myPen.DashPattern = New Single() {3, 3}
            End If
            graphics.DrawLine(myPen, startX, startY, endX, endY)
            myPen.Dispose()
        End Sub

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

#End Region

    End Class
End Namespace
