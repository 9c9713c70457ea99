Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components

Namespace Coordinates

    ''' <summary>
    ''' A four-quadrant grid from -XAxisMaxValue to XAxisMaxValue and -YAxisMaxValue to
    ''' YAxisMaxValue, with its axes, their numbers and their x and y labels. The classes that
    ''' inherit draw their points or line on it. Parts are kept relative to the grid's corner;
    ''' Left and Top place it on the page.
    ''' </summary>
    Public MustInherit Class QuadrantGrid
        Inherits XDrawing

        ''' <summary>
        ''' Half-ranges of the grid in units, kept at 1 or more by SetRange.
        ''' </summary>
        Protected XMax As Integer = 1
        Protected YMax As Integer = 1
        ''' <summary>
        ''' Pixels per unit at zoom 1. It stays 10 until Refresh sizes it.
        ''' </summary>
        Protected Cell As Integer = 10
        Protected Font As Font
        ''' <summary>
        ''' MyColor draws points the student reads; KeyColor draws answer-key marks and the key
        ''' line.
        ''' </summary>
        Protected MyColor As Color = Color.Black
        Protected KeyColor As Color = Color.Red

        Protected Sub SetRange(ByVal xMax As Integer, ByVal yMax As Integer)
            ' A range of at least 1 keeps the integer division in Refresh from dividing by zero.
            Me.XMax = Math.Max(1, xMax)
            Me.YMax = Math.Max(1, yMax)
        End Sub

        ''' <summary>
        ''' The grid's own x of a value along the horizontal axis.
        ''' </summary>
        Protected Function GridX(ByVal x As Single) As Single
            ' With XMax 5 and Cell 10, x = -5 maps to 0, x = 0 to 50 and x = 5 to 100.
            Return (x + XMax) * Cell
        End Function

        Protected Function GridY(ByVal y As Single) As Single
            ' Inverted because screen y grows downward. With YMax 5 and Cell 10, y = 5 maps to 0
            ' and y = -5 maps to 100.
            Return (YMax - y) * Cell
        End Function

        ''' <summary>
        ''' Square cells: the larger axis fills gridSize.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
            ' Falls back to an 8-point sans-serif font. Me.Font must be set before NewLabel runs,
            ' since NewLabel uses it.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(8.0F)
            Me.Font = font
            Me.MyColor = color
            Me.KeyColor = keyColor
            ' gridSize 200 with XMax 10 and YMax 5 gives 200 \ 20 = 10, so the grid is 200 by 100.
            ' The floor of 4 can make the grid larger than gridSize: 50 \ 20 = 2 becomes 4, giving
            ' a width of 80.
            Cell = Math.Max(4, gridSize \ (2 * Math.Max(XMax, YMax)))
            ' Rebuilt from scratch, so calling Refresh again does not pile up lines or labels.
            Lines = New List(Of XLine)
            Labels = New List(Of XLabel)
            For x As Integer = -XMax To XMax
                ' The zero line is skipped here because the axis is added separately below, wider
                ' and in its own color. The outer lines at plus and minus XMax form the border.
                If x <> 0 Then Lines.Add(New XLine With {.X1 = CInt(GridX(x)), .Y1 = 0, .X2 = CInt(GridX(x)), .Y2 = CInt(GridY(-YMax)), .Color = gridLineColor})
            Next
            For y As Integer = -YMax To YMax
                If y <> 0 Then Lines.Add(New XLine With {.X1 = 0, .Y1 = CInt(GridY(y)), .X2 = CInt(GridX(XMax)), .Y2 = CInt(GridY(y)), .Color = gridLineColor})
            Next
            ' The axes are always added; showAxes only controls their numbers.
            Lines.Add(New XLine With {.X1 = CInt(GridX(0)), .Y1 = 0, .X2 = CInt(GridX(0)), .Y2 = CInt(GridY(-YMax)), .Color = axesLineColor, .Width = 2})
            Lines.Add(New XLine With {.X1 = 0, .Y1 = CInt(GridY(0)), .X2 = CInt(GridX(XMax)), .Y2 = CInt(GridY(0)), .Color = axesLineColor, .Width = 2})
            If showAxes Then
                For x As Integer = -XMax To XMax
                    If x = 0 Then Continue For
                    Dim label As XLabel = NewLabel(x.ToString(), gridFontColor)
                    ' Each number is centered under its grid line, just below the x-axis.
                    label.Left = CInt(GridX(x)) - label.Width \ 2
                    label.Top = CInt(GridY(0)) + 1
                Next
                For y As Integer = -YMax To YMax
                    If y = 0 Then Continue For
                    Dim label As XLabel = NewLabel(y.ToString(), gridFontColor)
                    ' Each number ends 1 pixel left of the y-axis and is centered vertically on
                    ' its line.
                    label.Left = CInt(GridX(0)) - label.Width - 1
                    label.Top = CInt(GridY(y)) - label.Height \ 2
                Next
            End If
            If showAxesLabels Then
                ' "x" sits at the right end, just above the x-axis; "y" sits at the top, just
                ' right of the y-axis.
                Dim xLabel As XLabel = NewLabel("x", gridFontColor)
                xLabel.Left = CInt(GridX(XMax)) - xLabel.Width
                xLabel.Top = CInt(GridY(0)) - xLabel.Height
                Dim yLabel As XLabel = NewLabel("y", gridFontColor)
                yLabel.Left = CInt(GridX(0)) + 2
                yLabel.Top = 0
            End If
            ' Recomputed from Cell, so integer division can shrink the grid: gridSize 205 with a
            ' max of 10 gives Cell 10 and a width of 200.
            Width = 2 * XMax * Cell
            Height = 2 * YMax * Cell
        End Sub

        Private Function NewLabel(ByVal text As String, ByVal color As Color) As XLabel
            ' NewLabel adds the label to Labels itself and measures it, so callers only need to
            ' position it.
            Dim label As New XLabel(text, Font, color) With {.DrawInRectangle = False, .Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            label.CalculateDimensions()
            Labels.Add(label)
            Return label
        End Function

        ''' <summary>
        ''' Draws what the grid shows beyond its lines (left and top are the page offsets of the
        ''' grid's corner, already zoomed).
        ''' </summary>
        Protected MustOverride Sub DrawContent(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Dim left As Integer = CInt(offsetLeft - Me.Left * zoom)
            Dim top As Integer = CInt(offsetTop - Me.Top * zoom)
            ' Drawn in this order, points and the key line paint over the grid lines and numbers.
            DrawLines(graphics, left, top, zoom)
            DrawLabels(graphics, left, top, zoom, myStringFormat, drawKey, toPrinter)
            DrawContent(graphics, -left, -top, zoom, myStringFormat, drawKey)
        End Sub

        ''' <summary>
        ''' Draws the line through (x1, y1) and (x2, y2) clipped to the grid.
        ''' </summary>
        Protected Sub DrawLineThrough(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single, ByVal p1 As PointF, ByVal p2 As PointF)
            ' The clip is saved and then restored, so it does not limit whatever is drawn after
            ' the line.
            Dim state As Drawing2D.GraphicsState = graphics.Save()
            graphics.SetClip(New RectangleF(left, top, Width * zoom, Height * zoom))
            ' dx and dy are taken in grid units, before GridX and GridY convert to pixels.
            Dim dx As Single = p2.X - p1.X
            Dim dy As Single = p2.Y - p1.Y
            ' The direction is scaled to 4 times the larger half-range on each side of p1. That
            ' exceeds the grid's diagonal, so when p1 lies in the grid the clip cuts the line at
            ' the grid's edges. Example: with max 5, a slope of 1 from (0, 2) runs from about
            ' (-14.1, -12.1) to (14.1, 16.1).
            Dim reach As Single = 4 * Math.Max(XMax, YMax)
            Dim length As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            ' Coinciding points give no direction, so nothing is drawn; the clip is still
            ' restored.
            If length > 0 Then
                dx = dx / length * reach
                dy = dy / length * reach
                Using myPen As New Pen(KeyColor, 2 * zoom)
                    graphics.DrawLine(myPen, left + GridX(p1.X - dx) * zoom, top + GridY(p1.Y - dy) * zoom, left + GridX(p1.X + dx) * zoom, top + GridY(p1.Y + dy) * zoom)
                End Using
            End If
            graphics.Restore(state)
        End Sub

        Protected Sub DrawPoint(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single, ByVal x As Single, ByVal y As Single, ByVal color As Color, ByVal label As String, ByVal myStringFormat As StringFormat)
            ' The dot's center in pixels; it is 6 * zoom across.
            Dim px As Single = left + GridX(x) * zoom
            Dim py As Single = top + GridY(y) * zoom
            Using myBrush As New SolidBrush(color)
                graphics.FillEllipse(myBrush, px - 3 * zoom, py - 3 * zoom, 6 * zoom, 6 * zoom)
                ' The label is drawn bold, just right of and above the dot. It is skipped when
                ' there is no text, or no font because Refresh has not run.
                If Not String.IsNullOrEmpty(label) AndAlso Font IsNot Nothing Then
                    Using myFont As New Font(Font.FontFamily, Font.Size * zoom, FontStyle.Bold, Font.Unit)
                        graphics.DrawString(label, myFont, myBrush, px + 3 * zoom, py - myFont.GetHeight(graphics) - zoom, myStringFormat)
                    End Using
                End If
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' The grid of a Plot Lines exercise. Identify Points shows the lettered points for the student
    ''' to name; Plot Points leaves them for the student to plot, and the key shows them. The key
    ''' also draws the line through them.
    ''' </summary>
    Public Class PlotLinesGrid
        Inherits QuadrantGrid

        ''' <summary>
        ''' Set by Build. While it is Nothing, DrawContent draws nothing.
        ''' </summary>
        Private _valueSet As PlotLinesValueSet
        Private _task As PlotLinesTaskEnumeration

        ''' <summary>
        ''' Must come before Refresh, because Refresh sizes the cells from the range SetRange stores
        ''' here.
        ''' </summary>
        Public Sub Build(ByVal valueSet As PlotLinesValueSet)
            _valueSet = valueSet
            SetRange(valueSet.XAxisMaxValue, valueSet.YAxisMaxValue)
        End Sub

        Public Overloads Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
            ' The task is stored before the base Refresh rebuilds the grid.
            _task = CType(task, PlotLinesTaskEnumeration)
            Refresh(font, color, keyColor, gridSize, showAxes, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
        End Sub

        Protected Overrides Sub DrawContent(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If _valueSet Is Nothing Then Exit Sub
            Dim points As List(Of PlotLinesCoordinate) = _valueSet.Coordinates.ToList()
            If drawKey AndAlso points.Count > 0 Then
                ' The line through (0, b) and (1, b + m) is y = m x + b. It is drawn only on the
                ' key, and only when there are points.
                DrawLineThrough(graphics, left, top, zoom, New PointF(0, _valueSet.Intercept), New PointF(1, _valueSet.Intercept + _valueSet.Slope))
            End If
            ' Identify Points shows its points on both sheets in MyColor. Plot Points shows them
            ' only on the key, in KeyColor.
            If _task = PlotLinesTaskEnumeration.IdentifyPoints OrElse drawKey Then
                For Each point As PlotLinesCoordinate In points
                    DrawPoint(graphics, left, top, zoom, point.CoordinateX, point.CoordinateY, If(_task = PlotLinesTaskEnumeration.IdentifyPoints, MyColor, KeyColor), point.Label, myStringFormat)
                Next
            End If
        End Sub

    End Class

    ''' <summary>
    ''' The grid of a Slope-Intercept exercise: the key draws the line of the equation (a slope of
    ''' 10 stands for the vertical line x = Intercept).
    ''' </summary>
    Public Class SlopeInterceptGrid
        Inherits QuadrantGrid

        Private _valueSet As SlopeInterceptValueSet

        Public Sub Build(ByVal valueSet As SlopeInterceptValueSet)
            _valueSet = valueSet
            SetRange(valueSet.XAxisMaxValue, valueSet.YAxisMaxValue)
        End Sub

        Protected Overrides Sub DrawContent(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            ' Only the key draws anything.
            If _valueSet Is Nothing OrElse Not drawKey Then Exit Sub
            If _valueSet.Slope = 10 Then
                ' A slope of 10 is drawn as the vertical line through (Intercept, 0) and
                ' (Intercept, 1).
                DrawLineThrough(graphics, left, top, zoom, New PointF(_valueSet.Intercept, 0), New PointF(_valueSet.Intercept, 1))
            Else
                DrawLineThrough(graphics, left, top, zoom, New PointF(0, _valueSet.Intercept), New PointF(1, _valueSet.Intercept + _valueSet.Slope))
                ' Marks the y-intercept with an unlabeled key-colored dot.
                DrawPoint(graphics, left, top, zoom, 0, _valueSet.Intercept, KeyColor, Nothing, myStringFormat)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' One point of a Plot Lines exercise: its coordinates, its letter and its answer "(x, y)".
    ''' TCollection.ReadXml creates it by the name "Coordinates.PlotLinesCoordinate".
    ''' </summary>
    Public Class PlotLinesCoordinate
        Implements IWriteRead, ICloneable

        Public Property CoordinateX As Single
        Public Property CoordinateY As Single
        Public Property Label As String = String.Empty
        Public Property Solution As String = String.Empty

        Public Sub CalculateSolution()
            ' Formatted with the current culture, giving for example "(2, -3)"; WriteXml uses the
            ' invariant culture instead.
            Solution = "(" & CoordinateX.ToString() & ", " & CoordinateY.ToString() & ")"
        End Sub

        ''' <summary>
        ''' Solution is not written; ReadXml rebuilds it from the coordinates.
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
            myWriter.WriteStartElement("coordinate")
            myWriter.WriteAttributeString("x", CoordinateX.ToString(Globalization.CultureInfo.InvariantCulture))
            myWriter.WriteAttributeString("y", CoordinateY.ToString(Globalization.CultureInfo.InvariantCulture))
            myWriter.WriteAttributeString("label", Label)
            myWriter.WriteEndElement()
            Return myWriter
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            ' Parsed with the invariant culture to match WriteXml, so "1.5" survives a round trip.
            ' A missing attribute yields an empty string, which Single.Parse rejects.
            CoordinateX = Single.Parse(myIterator.Current.GetAttribute("x", String.Empty), Globalization.CultureInfo.InvariantCulture)
            CoordinateY = Single.Parse(myIterator.Current.GetAttribute("y", String.Empty), Globalization.CultureInfo.InvariantCulture)
            Label = myIterator.Current.GetAttribute("label", String.Empty)
            CalculateSolution()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy is enough: the fields are values and strings.
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' One line y = Slope x + Intercept (Slope 10: the line x = Intercept) on a grid reaching
    ''' XAxisMaxValue and YAxisMaxValue each way.
    ''' </summary>
    Public Class SlopeInterceptValueSet
        Implements ICloneable

        Public Property Slope As Single
        Public Property Intercept As Integer
        Public Property XAxisMaxValue As Integer
        Public Property YAxisMaxValue As Integer
        ''' <summary>
        ''' The point where the line crosses the y-axis, "(0, 3)"; for a vertical line, where it
        ''' crosses the x-axis.
        ''' </summary>
        Public Property Solution As String = String.Empty

        Public Sub CalculateSolution()
            ' Slope 2 with Intercept 3 gives "(0, 3)"; Slope 10 with Intercept -4 gives "(-4, 0)".
            Solution = If(Slope = 10, "(" & Intercept & ", 0)", "(0, " & Intercept & ")")
        End Sub

        ''' <summary>
        ''' The values are nested as valueSet/line, and Solution is not written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("valueSet")
            writer.WriteStartElement("line")
            writer.WriteAttributeString("slope", Slope.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("intercept", Intercept.ToString())
            writer.WriteAttributeString("xAxisMaxValue", XAxisMaxValue.ToString())
            writer.WriteAttributeString("yAxisMaxValue", YAxisMaxValue.ToString())
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' iterator: the children of the valueSet element.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' The iterator is moved onto the line element. When there is no child, the current
            ' values stay unchanged.
            If Not iterator.MoveNext() Then Exit Sub
            Slope = Single.Parse(iterator.Current.GetAttribute("slope", String.Empty), Globalization.CultureInfo.InvariantCulture)
            Intercept = CInt(iterator.Current.GetAttribute("intercept", String.Empty))
            XAxisMaxValue = CInt(iterator.Current.GetAttribute("xAxisMaxValue", String.Empty))
            YAxisMaxValue = CInt(iterator.Current.GetAttribute("yAxisMaxValue", String.Empty))
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy is enough: every field is a value or a string.
            Return Me.MemberwiseClone()
        End Function
    End Class

End Namespace
