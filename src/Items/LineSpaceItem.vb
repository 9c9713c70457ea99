' Represents a blank strip of layout space of a given height and width, which paints itself as a
' filled rectangle in BackgroundColor (white unless changed). Positioning calls only set or shift
' the inherited Left and Top. Edit returns False and WriteXml writes nothing.
Namespace Items
    Public Class LineSpaceItem
        Inherits Item

#Region "Properties"

        Private _backgroundColor As Color = Color.White
        Public Property BackgroundColor() As Color
            Get
                Return _backgroundColor
            End Get
            Set(ByVal value As Color)
                _backgroundColor = value
            End Set
        End Property


#End Region

#Region "Constructors"

        ''' <summary>
        ''' No ItemType is assigned in this constructor.
        ''' </summary>
        Public Sub New(ByVal height As Integer, ByVal width As Integer)
            Me.Height = height
            Me.Width = width
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' The column width is ignored; the strip keeps the width given to the constructor.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' BackgroundColor is a structure, so the shallow copy does not share it with the
            ' original.
            Dim newLineSpaceItem As LineSpaceItem = DirectCast(MemberwiseClone(), LineSpaceItem)
            Return newLineSpaceItem
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim mySolidBrush As New SolidBrush(Me.BackgroundColor)
            ' Layout coordinates are scaled by zoom and then shifted by the pixel offsets. Left 20
            ' at zoom 1.5 with offsetLeft 10 starts at x 20.
            Dim x As Single = Me.Left * zoom - offsetLeft
            Dim y As Single = Me.Top * zoom - offsetTop
            Dim rectWidth As Single = Me.Width * zoom
            Dim rectHeight As Single = Me.Height * zoom
            Dim rect As New RectangleF(x, y, rectWidth, rectHeight)
            ' The strip covers whatever was drawn beneath it within its scaled rectangle.
            graphics.FillRectangle(mySolidBrush, rect)
            mySolidBrush.Dispose()
        End Sub

        Public Overrides Function Edit() As Boolean
            'Can't edit a line space item
            Return False
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

#End Region

    End Class
End Namespace
