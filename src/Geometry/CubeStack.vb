Imports System.ComponentModel

Namespace Geometry

    ''' <summary>
    ''' One line of the outline of a layer seen from above: its length in cubes and how many cubes
    ''' in from the left it starts.
    ''' </summary>
    Public Class TopCubeLine
        Implements IWriteRead, ICloneable

        Private _lengthInCubes As Integer
        Private _leftIndentInCubes As Integer

        <Browsable(True)>
        Public Property LengthInCubes As Integer
            Get
                Return _lengthInCubes
            End Get
            Set(value As Integer)
                _lengthInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property LeftIndentInCubes As Integer
            Get
                Return _leftIndentInCubes
            End Get
            Set(value As Integer)
                _leftIndentInCubes = value
            End Set
        End Property

        Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me)
            End If
        End Sub

        Public Function WriteXml(myWriter As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
            myWriter.WriteStartElement("TopCubeLine")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, String.Empty)
            myWriter.WriteEndElement()
            Return myWriter
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' The picture of a stack design: every cube drawn in oblique view (front face, top and right
    ''' side), from the back row to the front and from the bottom layer up. Layers(0) is the top
    ''' layer; each layer sits LeftIndentInCubes rows back and loses its cut-out at its front right
    ''' corner, as CubesValueSet.CalculateSolution counts it.
    ''' </summary>
    Public Class CubeStack
        Implements ICloneable, IDisposable

        Private _cubes As New List(Of Integer())
        Private _cubeSize As Integer
        Private _left As Integer
        Private _top As Integer
        Private _width As Integer
        Private _height As Integer
        Private _depthInCubes As Integer
        Private _heightInCubes As Integer

        Public ReadOnly Property Width As Integer
            Get
                Return _width
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return _height
            End Get
        End Property

        ''' <summary>
        ''' Lays out the cubes of the design at cubeSize pixels a cube.
        ''' </summary>
        Public Sub Build(design As CubeStackDesign, cubeSize As Integer)
            _cubes.Clear()
            _cubeSize = cubeSize
            Dim widthInCubes As Integer
            _depthInCubes = 0
            _heightInCubes = design.Layers.Count
            For index As Integer = 0 To design.Layers.Count - 1
                Dim layer As CubeLayerDesign = design.Layers(index)
                Dim level As Integer = design.Layers.Count - 1 - index
                For x As Integer = 0 To layer.WidthInCubes - 1
                    For z As Integer = 0 To layer.DepthInCubes - 1
                        Dim inCutOut As Boolean = x >= layer.WidthInCubes - layer.CutOutWidthInCubes AndAlso z < layer.CutOutDepthInCubes
                        If Not inCutOut Then _cubes.Add(New Integer() {x, level, z + layer.LeftIndentInCubes})
                    Next
                Next
                widthInCubes = Math.Max(widthInCubes, layer.WidthInCubes)
                _depthInCubes = Math.Max(_depthInCubes, layer.DepthInCubes + layer.LeftIndentInCubes)
            Next
            ' Back rows first, then bottom layers, then left to right, so nearer cubes cover farther ones.
            _cubes.Sort(Function(a, b) If(a(2) <> b(2), b(2).CompareTo(a(2)), If(a(1) <> b(1), a(1).CompareTo(b(1)), a(0).CompareTo(b(0)))))
            _width = widthInCubes * cubeSize + _depthInCubes * cubeSize \ 2 + 1
            _height = _heightInCubes * cubeSize + _depthInCubes * cubeSize \ 2 + 1
        End Sub

        Public Sub SetLocationLeft(left As Integer)
            _left = left
        End Sub

        Public Sub SetLocationTop(top As Integer)
            _top = top
        End Sub

        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            _left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)
            _top += topAdjustment
        End Sub

        Public Sub Draw(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer, myStringFormat As StringFormat)
            Dim size As Single = _cubeSize * zoom
            Dim shift As Single = size / 2
            Using outline As New Pen(Color.Black, 1), faceBrush As New SolidBrush(Color.Gainsboro),
                  topBrush As New SolidBrush(Color.WhiteSmoke), sideBrush As New SolidBrush(Color.DarkGray)
                For Each cube As Integer() In _cubes
                    ' Front face corner: x to the right, each row back half a cube up and right.
                    Dim x As Single = (_left + cube(0) * _cubeSize + cube(2) * _cubeSize \ 2) * zoom - offsetLeft
                    Dim y As Single = (_top + (_heightInCubes - 1 - cube(1)) * _cubeSize + (_depthInCubes - cube(2)) * _cubeSize \ 2) * zoom - offsetTop
                    Dim topFace() As PointF = {New PointF(x, y), New PointF(x + shift, y - shift), New PointF(x + size + shift, y - shift), New PointF(x + size, y)}
                    Dim sideFace() As PointF = {New PointF(x + size, y), New PointF(x + size + shift, y - shift), New PointF(x + size + shift, y + size - shift), New PointF(x + size, y + size)}
                    graphics.FillPolygon(topBrush, topFace)
                    graphics.DrawPolygon(outline, topFace)
                    graphics.FillPolygon(sideBrush, sideFace)
                    graphics.DrawPolygon(outline, sideFace)
                    graphics.FillRectangle(faceBrush, x, y, size, size)
                    graphics.DrawRectangle(outline, x, y, size, size)
                Next
            End Using
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myCopy As CubeStack = DirectCast(MemberwiseClone(), CubeStack)
            myCopy._cubes = New List(Of Integer())(_cubes)
            Return myCopy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _cubes.Clear()
        End Sub

    End Class

End Namespace
