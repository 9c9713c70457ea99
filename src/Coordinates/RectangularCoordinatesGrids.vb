Namespace Coordinates
    ''' <summary>
    ''' The grid of a four-quadrant exercise. Identify Points (task 0) shows the lettered points for
    ''' the student to name; Plot Points leaves them for the student to plot, and the key shows them.
    ''' </summary>
    Public Class RectangularCoordinatesGrid
        Inherits QuadrantGrid

        Private _valueSet As RectangularCoordinatesValueSet
        Private _task As Integer

        Public Sub Build(ByVal valueSet As RectangularCoordinatesValueSet)
            _valueSet = valueSet
            SetRange(valueSet.XAxisMaxValue, valueSet.YAxisMaxValue)
        End Sub

        Public Overloads Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
            _task = task
            Refresh(font, color, keyColor, gridSize, showAxes, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
        End Sub

        Protected Overrides Sub DrawContent(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean)
            If _valueSet Is Nothing OrElse Not (_task = 0 OrElse drawKey) Then Exit Sub
            For Each point As RectangularCoordinate In _valueSet.Coordinates
                DrawPoint(graphics, left, top, zoom, point.CoordinateX, point.CoordinateY, If(_task = 0, MyColor, KeyColor), point.Label, myStringFormat)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' The grid of a single-quadrant exercise: square cells from 0 to each axis's maximum, the two
    ''' axes along its bottom and left edges with their numbering and labels, and the lettered
    ''' points. Refresh sizes the grid, so it must run before the location calls.
    ''' </summary>
    Public Class SingleRectangularCoordinatesGrid
        Inherits Components.XDrawing

        Private m_valueSet As SingleRectangularCoordinatesValueSet
        Private m_maxX As Integer
        Private m_maxY As Integer
        Private m_cellSize As Integer
        Private m_margin As Integer
        Private m_font As Font
        Private m_color As Color
        Private m_keyColor As Color
        Private m_gridLineColor As Color
        Private m_axesLineColor As Color
        Private m_gridFontColor As Color
        Private m_showAxes As Boolean
        Private m_showAxesLabels As Boolean
        Private m_task As Integer

        Public Sub Build(ByVal valueSet As SingleRectangularCoordinatesValueSet)
            m_valueSet = valueSet
            m_maxX = Math.Max(1, valueSet.XAxisMaxValue)
            m_maxY = Math.Max(1, valueSet.YAxisMaxValue)
        End Sub

        ''' <summary>
        ''' The larger axis fills gridSize, with a margin around the grid for the numbering and the
        ''' axis labels. Task 0 (identify points) shows the points; any other task (plot points)
        ''' shows them only in the key.
        ''' </summary>
        Public Sub Refresh(ByVal pointLabelFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
            If pointLabelFont Is Nothing Then pointLabelFont = FontUtilities.GetFullStyleSansSerifFont(8.0F)
            m_font = pointLabelFont
            m_color = color
            m_keyColor = keyColor
            m_showAxes = showAxes
            m_task = task
            m_gridLineColor = gridLineColor
            m_axesLineColor = axesLineColor
            m_gridFontColor = gridFontColor
            m_showAxesLabels = showAxesLabels

            m_cellSize = Math.Max(4, gridSize \ Math.Max(m_maxX, m_maxY))
            m_margin = CInt(StringUtilities.GetBufferedStringWidth("10 ", m_font))
            Width = m_maxX * m_cellSize + 2 * m_margin
            Height = m_maxY * m_cellSize + 2 * m_margin
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            ' The page position of a grid value, zoomed and less the offset.
            Dim zx = Function(x As Integer) (Left + m_margin + x * m_cellSize) * zoom - offsetLeft
            Dim zy = Function(y As Integer) (Top + m_margin + (m_maxY - y) * m_cellSize) * zoom - offsetTop

            Using gridPen As New Pen(m_gridLineColor, zoom),
                  axesPen As New Pen(m_axesLineColor, 2 * zoom),
                  font As New Font(m_font.Name, m_font.Size * zoom, m_font.Style),
                  gridFontBrush As New SolidBrush(m_gridFontColor),
                  format As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)

                For x As Integer = 1 To m_maxX
                    graphics.DrawLine(gridPen, zx(x), zy(0), zx(x), zy(m_maxY))
                Next
                For y As Integer = 1 To m_maxY
                    graphics.DrawLine(gridPen, zx(0), zy(y), zx(m_maxX), zy(y))
                Next
                graphics.DrawLine(axesPen, zx(0), zy(0), zx(m_maxX), zy(0))
                graphics.DrawLine(axesPen, zx(0), zy(0), zx(0), zy(m_maxY))

                If m_showAxes Then
                    ' Numbers sit below the x axis and left of the y axis; 0 is written once, at the corner.
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Near
                    For x As Integer = 1 To m_maxX
                        graphics.DrawString(x.ToString, font, gridFontBrush, zx(x), zy(0) + 2 * zoom, format)
                    Next
                    format.Alignment = StringAlignment.Far
                    format.LineAlignment = StringAlignment.Center
                    For y As Integer = 0 To m_maxY
                        graphics.DrawString(y.ToString, font, gridFontBrush, zx(0) - 2 * zoom, zy(y), format)
                    Next
                End If

                If m_showAxesLabels Then
                    format.Alignment = StringAlignment.Near
                    format.LineAlignment = StringAlignment.Center
                    graphics.DrawString("x", font, gridFontBrush, zx(m_maxX) + 4 * zoom, zy(0), format)
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Far
                    graphics.DrawString("y", font, gridFontBrush, zx(0), zy(m_maxY) - 2 * zoom, format)
                End If

                ' In the plot-points task the student draws the points, so they show only in the key.
                If m_valueSet IsNot Nothing AndAlso (m_task = 0 OrElse drawKey) Then
                    Dim radius As Single = 3 * zoom
                    format.Alignment = StringAlignment.Near
                    format.LineAlignment = StringAlignment.Far
                    Using pointBrush As New SolidBrush(If(m_task = 0, m_color, m_keyColor)),
                          labelFont As New Font(m_font.Name, m_font.Size * zoom, FontStyle.Bold)
                        For Each point As SingleRectangularCoordinate In m_valueSet.Coordinates
                            graphics.FillEllipse(pointBrush, zx(point.CoordinateX) - radius, zy(point.CoordinateY) - radius, 2 * radius, 2 * radius)
                            graphics.DrawString(point.Label, labelFont, pointBrush, zx(point.CoordinateX) + radius, zy(point.CoordinateY) - radius, format)
                        Next
                    End Using
                End If
            End Using
        End Sub

    End Class
End Namespace
