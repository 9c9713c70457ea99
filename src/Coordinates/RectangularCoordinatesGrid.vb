Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Coordinates
    ''' <summary>
    ''' The coordinate grid of one exercise: square cells from the smallest to the largest axis
    ''' value, the two axes, their numbering and labels, and the lettered points. Build takes the
    ''' points and limits; Refresh sizes the grid, so it must run before the location calls.
    ''' </summary>
    Public Class RectangularCoordinatesGrid
        Implements ICloneable

#Region " Private Class GridPoint "
        Private Class GridPoint
            Public Property X As Integer
            Public Property Y As Integer
            Public Property Label As String = String.Empty
        End Class
#End Region

#Region " Member Variables "
        Private m_points As New TCollection(Of GridPoint)
        Private m_minX As Integer
        Private m_maxX As Integer
        Private m_minY As Integer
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
#End Region

#Region " Properties "
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
#End Region

        ''' <summary>
        ''' Takes the points of a four-quadrant value set: each axis runs from -max to max.
        ''' </summary>
        Public Sub Build(ByVal valueSet As RectangularCoordinatesValueSet)
            SetLimits(-valueSet.XAxisMaxValue, valueSet.XAxisMaxValue, -valueSet.YAxisMaxValue, valueSet.YAxisMaxValue)
            For Each coordinate As RectangularCoordinate In valueSet.Coordinates
                AddPoint(coordinate.CoordinateX, coordinate.CoordinateY, coordinate.Label)
            Next
        End Sub

        Protected Sub AddPoint(ByVal x As Integer, ByVal y As Integer, ByVal label As String)
            m_points.Add(New GridPoint With {.X = x, .Y = y, .Label = label})
        End Sub

        ''' <summary>
        ''' Starts a new build: sets the axis limits and drops the points of the last one.
        ''' </summary>
        Protected Sub SetLimits(ByVal minX As Integer, ByVal maxX As Integer, ByVal minY As Integer, ByVal maxY As Integer)
            m_points.Clear()
            m_minX = minX
            m_maxX = maxX
            m_minY = minY
            m_maxY = maxY
        End Sub

        ''' <summary>
        ''' Sizes the grid so that its larger side is at most gridSize, with a margin around it for
        ''' the numbering and the axis labels, and keeps the look for Draw. Task 0 (identify
        ''' points) shows the points; any other task (plot points) shows them only in the key.
        ''' </summary>
        Public Sub Refresh(ByVal pointLabelFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
            m_font = pointLabelFont
            m_color = color
            m_keyColor = keyColor
            m_showAxes = showAxes
            m_task = task
            m_gridLineColor = gridLineColor
            m_axesLineColor = axesLineColor
            m_gridFontColor = gridFontColor
            m_showAxesLabels = showAxesLabels

            Dim cellsAcross As Integer = Math.Max(1, Math.Max(m_maxX - m_minX, m_maxY - m_minY))
            m_cellSize = Math.Max(1, gridSize \ cellsAcross)
            m_margin = CInt(StringUtilities.GetBufferedStringWidth("-10 ", m_font))
            Width = (m_maxX - m_minX) * m_cellSize + 2 * m_margin
            Height = (m_maxY - m_minY) * m_cellSize + 2 * m_margin
        End Sub

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' The page position of grid value x, unzoomed.
        ''' </summary>
        Private Function PageX(ByVal x As Integer) As Integer
            Return Left + m_margin + (x - m_minX) * m_cellSize
        End Function

        Private Function PageY(ByVal y As Integer) As Integer
            Return Top + m_margin + (m_maxY - y) * m_cellSize
        End Function

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim zx = Function(x As Integer) PageX(x) * zoom - offsetLeft
            Dim zy = Function(y As Integer) PageY(y) * zoom - offsetTop
            ' The axes stand at 0, or along the grid's edge when 0 is outside the grid.
            Dim axisX As Integer = Math.Min(Math.Max(0, m_minX), m_maxX)
            Dim axisY As Integer = Math.Min(Math.Max(0, m_minY), m_maxY)

            Using gridPen As New Pen(m_gridLineColor, zoom),
                  axesPen As New Pen(m_axesLineColor, 2 * zoom),
                  font As New Font(m_font.Name, m_font.Size * zoom, m_font.Style),
                  numberFont As New Font(m_font.Name, m_font.Size * zoom * 0.8F, m_font.Style),
                  gridFontBrush As New SolidBrush(m_gridFontColor),
                  format As StringFormat = DirectCast(myStringFormat.Clone, StringFormat)

                For x As Integer = m_minX To m_maxX
                    graphics.DrawLine(gridPen, zx(x), zy(m_minY), zx(x), zy(m_maxY))
                Next
                For y As Integer = m_minY To m_maxY
                    graphics.DrawLine(gridPen, zx(m_minX), zy(y), zx(m_maxX), zy(y))
                Next
                graphics.DrawLine(axesPen, zx(m_minX), zy(axisY), zx(m_maxX), zy(axisY))
                graphics.DrawLine(axesPen, zx(axisX), zy(m_minY), zx(axisX), zy(m_maxY))

                If m_showAxes Then
                    ' Numbers sit below the x axis and left of the y axis; 0 is written once.
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Near
                    For x As Integer = m_minX To m_maxX
                        If x <> axisX Then graphics.DrawString(x.ToString, numberFont, gridFontBrush, zx(x), zy(axisY) + 2 * zoom, format)
                    Next
                    format.Alignment = StringAlignment.Far
                    format.LineAlignment = StringAlignment.Center
                    For y As Integer = m_minY To m_maxY
                        graphics.DrawString(y.ToString, numberFont, gridFontBrush, zx(axisX) - 2 * zoom, zy(y), format)
                    Next
                End If

                If m_showAxesLabels Then
                    format.Alignment = StringAlignment.Near
                    format.LineAlignment = StringAlignment.Center
                    graphics.DrawString("x", font, gridFontBrush, zx(m_maxX) + 4 * zoom, zy(axisY), format)
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Far
                    graphics.DrawString("y", font, gridFontBrush, zx(axisX), zy(m_maxY) - 2 * zoom, format)
                End If

                ' In the plot-points task the student draws the points, so they show only in the key.
                If m_task = 0 OrElse drawKey Then
                    Dim pointColor As Color = If(m_task = 0, m_color, m_keyColor)
                    Dim radius As Single = 3 * zoom
                    format.Alignment = StringAlignment.Near
                    format.LineAlignment = StringAlignment.Far
                    Using pointBrush As New SolidBrush(pointColor)
                        For Each point As GridPoint In m_points
                            graphics.FillEllipse(pointBrush, zx(point.X) - radius, zy(point.Y) - radius, 2 * radius, 2 * radius)
                            graphics.DrawString(point.Label, font, pointBrush, zx(point.X) + radius, zy(point.Y) - radius, format)
                        Next
                    End Using
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The points are only read after Build, so the clone shares them.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class

    ''' <summary>
    ''' The grid of a single-quadrant exercise: each axis runs from 0 to its maximum.
    ''' </summary>
    Public Class SingleRectangularCoordinatesGrid
        Inherits RectangularCoordinatesGrid

        Public Overloads Sub Build(ByVal valueSet As SingleRectangularCoordinatesValueSet)
            SetLimits(0, valueSet.XAxisMaxValue, 0, valueSet.YAxisMaxValue)
            For Each coordinate As SingleRectangularCoordinate In valueSet.Coordinates
                AddPoint(coordinate.CoordinateX, coordinate.CoordinateY, coordinate.Label)
            Next
        End Sub

    End Class
End Namespace
