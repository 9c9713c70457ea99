Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MakeALineGraph

Namespace GraphPaper

    ''' <summary>
    ''' A blank sheet of graph paper: Columns by Rows square cells with a scale along the bottom and
    ''' the left (and, mirrored, along the top and the right). Lines and labels are kept relative to
    ''' the graph's own corner; Left and Top place it on the page.
    ''' </summary>
    Public MustInherit Class GraphPaperGraph
        Inherits XDrawing

#Region "Properties"
        ''' <summary>
        ''' Columns and Rows count cells. Both layouts read them and produce no parts, with Width
        ''' and Height set to 0, when either is below 1.
        ''' </summary>
        Public Property Columns As Integer
        Public Property Rows As Integer
        ''' <summary>
        ''' Both layouts and RefreshKeyColor set this value.
        ''' </summary>
        Public Property KeyColor As Color
#End Region

#Region "Build"
        ''' <summary>
        ''' Build only stores the counts. Lines and labels appear only when a subclass's Refresh
        ''' runs a layout.
        ''' </summary>
        Public Sub Build(ByVal columns As Integer, ByVal rows As Integer)
            Me.Columns = columns
            Me.Rows = rows
        End Sub

        ''' <summary>
        ''' The text of the scale mark index (0 is at the origin side) of count marks.
        ''' </summary>
        Protected Shared Function ScaleText(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal index As Integer, ByVal count As Integer) As String
            ' Descending reverses the index, so the origin side shows the last value. With count
            ' 5, index 0 becomes 4.
            If order = GraphingOrderEnumeration.Descending Then index = count - 1 - index
            ' Letters count in bijective base 26. Index 0 gives A and 25 gives Z. For 26, the
            ' first pass adds A (26 Mod 26 = 0) and sets n to 26 \ 26 - 1 = 0, which adds another
            ' A, giving AA. The "- 1" is what makes 26 AA rather than BA.
            If style = GraphingCoordinateStyleEnumeration.Letters Then
                Dim text As String = String.Empty
                Dim n As Integer = index
                Do
                    text = Chr(65 + n Mod 26) & text
                    n = n \ 26 - 1
                Loop While n >= 0
                Return text
            End If
            ' Numbers are startPoint + index * increment, so start 0, increment 5 and index 3 give
            ' 15. The Letters branch ignores startPoint and increment.
            Return (startPoint + index * increment).ToString()
        End Function

        ''' <summary>
        ''' CalculateDimensions runs before the label is returned, so callers can read Width and
        ''' Height to centre it. The label is already in Labels when the caller positions it.
        ''' </summary>
        Protected Function NewLabel(ByVal text As String, ByVal font As Font, ByVal color As Color) As XLabel
            Dim label As New XLabel(text, font, color)
            label.DrawInRectangle = False
            label.Alignment = StringAlignment.Center
            label.LineAlignment = StringAlignment.Center
            label.CalculateDimensions()
            Labels.Add(label)
            Return label
        End Function

        ''' <summary>
        ''' Dots maps to DashStyle.Dot. Every other style leaves the XLine's own dash style.
        ''' </summary>
        Protected Sub AddLine(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal color As Color, ByVal width As Integer, ByVal lineStyle As GraphingLineStyleEnumeration)
            Dim line As New XLine With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Color = color, .Width = width}
            If lineStyle = GraphingLineStyleEnumeration.Dots Then line.DashStyle = DashStyle.Dot
            Lines.Add(line)
        End Sub

        ''' <summary>
        ''' Both lists are replaced with new ones, so each layout starts from empty lists.
        ''' </summary>
        Protected Sub ClearParts()
            Lines = New List(Of XLine)
            Labels = New List(Of XLabel)
        End Sub

        ''' <summary>
        ''' Lays out the grid, the bottom/left scale and, when mirrored, the top/right scale.
        ''' labelsOnLines: marks stand at grid lines (line graphs); otherwise the horizontal marks
        ''' stand under the middle of each column (bar graphs).
        ''' </summary>
        Protected Sub Layout(ByVal labelsOnLines As Boolean, ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            ' Clearing first keeps a repeated Refresh from stacking a second grid on the first.
            ClearParts()
            Me.KeyColor = keyColor
            If Columns < 1 OrElse Rows < 1 Then
                Width = 0 : Height = 0
                Exit Sub
            End If
            ' The cell size comes from the larger count, so the grid fits inside a graphSize
            ' square, with a floor of 4. For example, 300 with 10 by 6 cells gives 30, and 300
            ' with 100 columns gives 3, which is raised to 4.
            Dim cell As Integer = Math.Max(4, graphSize \ Math.Max(Columns, Rows))
            ' Line graphs mark all Columns + 1 vertical grid lines, while bar graphs mark the
            ' Columns cell centres. The vertical scale always has Rows + 1 marks.
            Dim xCount As Integer = If(labelsOnLines, Columns + 1, Columns)
            Dim xLabels As New List(Of String)
            Dim yLabels As New List(Of String)
            If horizontalVisible Then
                For i As Integer = 0 To xCount - 1
                    xLabels.Add(ScaleText(horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, i, xCount))
                Next
            End If
            If verticalVisible Then
                For j As Integer = 0 To Rows
                    yLabels.Add(ScaleText(verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, j, Rows + 1))
                Next
            End If
            ' The left margin is the widest vertical label plus 4, or 0 when the vertical scale is
            ' hidden. The mirrored right margin reuses it.
            Dim labelWidth As Integer = 0
            For Each text As String In yLabels
                labelWidth = Math.Max(labelWidth, CInt(StringUtilities.GetBufferedStringWidth(text, font)) + 4)
            Next
            ' A strip the height of "0" plus 2 is reserved below the grid only when horizontal
            ' labels show. When the scale is hidden, the strip is 0.
            Dim labelHeight As Integer = If(horizontalVisible, StringUtilities.GetSingleLineStringHeight("0", font) + 2, 0)
            Dim gridLeft As Integer = labelWidth
            ' Mirroring needs the same strip above the grid for the top labels.
            Dim gridTop As Integer = If(mirrorCoordinates, labelHeight, 0)
            Dim gridWidth As Integer = Columns * cell
            Dim gridHeight As Integer = Rows * cell

            ' Columns + 1 vertical lines and Rows + 1 horizontal lines close the grid on all four
            ' sides.
            For i As Integer = 0 To Columns
                AddLine(gridLeft + i * cell, gridTop, gridLeft + i * cell, gridTop + gridHeight, graphLineColor, 1, graphLineStyle)
            Next
            For j As Integer = 0 To Rows
                AddLine(gridLeft, gridTop + j * cell, gridLeft + gridWidth, gridTop + j * cell, graphLineColor, 1, graphLineStyle)
            Next

            For i As Integer = 0 To xLabels.Count - 1
                ' Bar graphs shift each mark by half a cell. With a cell of 30, column i is
                ' centred at gridLeft + 30i + 15.
                Dim x As Integer = gridLeft + i * cell + If(labelsOnLines, 0, cell \ 2)
                Dim label As XLabel = NewLabel(xLabels(i), font, color)
                label.Left = x - label.Width \ 2
                ' Bottom labels start 1 unit below the last grid line.
                label.Top = gridTop + gridHeight + 1
                If mirrorCoordinates Then
                    Dim mirror As XLabel = NewLabel(xLabels(i), font, color)
                    mirror.Left = label.Left
                    ' The mirrored copy sits in the reserved strip above the grid, at the same
                    ' horizontal position.
                    mirror.Top = gridTop - labelHeight
                End If
            Next
            For j As Integer = 0 To yLabels.Count - 1
                ' j counts up from the bottom line, so mark 0 sits at the bottom-left next to the
                ' first horizontal mark.
                Dim y As Integer = gridTop + gridHeight - j * cell
                Dim label As XLabel = NewLabel(yLabels(j), font, color)
                ' Left labels end 2 units before the grid, so labels of different widths line up
                ' on their right edges.
                label.Left = gridLeft - label.Width - 2
                label.Top = y - label.Height \ 2
                If mirrorCoordinates Then
                    Dim mirror As XLabel = NewLabel(yLabels(j), font, color)
                    mirror.Left = gridLeft + gridWidth + 2
                    mirror.Top = label.Top
                End If
            Next
            ' The right margin is added only when mirrored. The bottom strip is always added but
            ' is 0 when horizontal labels are hidden.
            Width = gridLeft + gridWidth + If(mirrorCoordinates, labelWidth, 0)
            Height = gridTop + gridHeight + labelHeight
        End Sub

        ''' <summary>
        ''' Four quadrants: the axes cross in the middle, each grid line marked by its value.
        ''' </summary>
        Protected Sub LayoutQuadrants(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            ClearParts()
            Me.KeyColor = keyColor
            If Columns < 1 OrElse Rows < 1 Then
                Width = 0 : Height = 0
                Exit Sub
            End If
            ' This uses the same cell rule as Layout, with a floor of 4.
            Dim cell As Integer = Math.Max(4, graphSize \ Math.Max(Columns, Rows))
            Dim originColumn As Integer = Columns \ 2
            Dim originRow As Integer = Rows \ 2
            For i As Integer = 0 To Columns
                ' The axis lines are drawn 2 wide and solid whatever graphLineStyle is chosen.
                AddLine(i * cell, 0, i * cell, Rows * cell, graphLineColor, If(i = originColumn, 2, 1), If(i = originColumn, GraphingLineStyleEnumeration.Solid, graphLineStyle))
            Next
            For j As Integer = 0 To Rows
                AddLine(0, j * cell, Columns * cell, j * cell, graphLineColor, If(j = originRow, 2, 1), If(j = originRow, GraphingLineStyleEnumeration.Solid, graphLineStyle))
            Next
            ' Labels use 60 percent of the font size, with a floor of 6 points: 12 points gives
            ' 7.2, and 8 points gives 6.
            Dim smallFont As New Font(font.FontFamily, Math.Max(6.0F, font.Size * 0.6F), font.Style)
            If horizontalVisible Then
                For i As Integer = 0 To Columns
                    ' The origin gets no label on either axis.
                    If i = originColumn Then Continue For
                    Dim label As XLabel = NewLabel(((i - originColumn) * horizontalIncrement).ToString(), smallFont, color)
                    label.Left = i * cell - label.Width \ 2
                    ' Horizontal values sit 2 units below the horizontal axis.
                    label.Top = originRow * cell + 2
                Next
            End If
            If verticalVisible Then
                For j As Integer = 0 To Rows
                    If j = originRow Then Continue For
                    Dim label As XLabel = NewLabel(((originRow - j) * verticalIncrement).ToString(), smallFont, color)
                    ' Vertical values sit 2 units right of the vertical axis.
                    label.Left = originColumn * cell + 2
                    label.Top = j * cell - label.Height \ 2
                Next
            End If
            Width = Columns * cell
            Height = Rows * cell
        End Sub
#End Region

#Region "Location"
        ''' <summary>
        ''' Graph paper has no answers; the key colour is only kept.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            ' Only the colour changes; no lines or labels are rebuilt.
            Me.KeyColor = keyColor
        End Sub
#End Region

#Region "Draw"
        ''' <summary>
        ''' Lines are drawn before labels, so labels paint over the grid. Both get the same origin
        ''' and zoom.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Dim left As Integer = CInt(offsetLeft - Me.Left * zoom)
            Dim top As Integer = CInt(offsetTop - Me.Top * zoom)
            DrawLines(graphics, left, top, zoom)
            DrawLabels(graphics, left, top, zoom, myStringFormat, drawKey, toPrinter)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Bar graph paper: the horizontal scale marks the middle of each column.
    ''' </summary>
    Public Class BarGraph
        Inherits GraphPaperGraph

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            ' False puts horizontal marks at the middle of each column.
            Layout(False, font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle, graphLineColor)
        End Sub
    End Class

    ''' <summary>
    ''' Line graph paper: both scales mark the grid lines.
    ''' </summary>
    Public Class LineGraph
        Inherits GraphPaperGraph

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            ' True puts horizontal marks on the grid lines, Columns + 1 of them.
            Layout(True, font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle, graphLineColor)
        End Sub
    End Class

    ''' <summary>
    ''' XY graph paper: four quadrants around the origin.
    ''' </summary>
    Public Class XYGraph
        Inherits GraphPaperGraph

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            ' Quadrant paper takes no style, order, start point or mirroring; it labels each line
            ' by its signed distance from the origin.
            LayoutQuadrants(font, color, keyColor, graphSize, horizontalVisible, horizontalIncrement, verticalVisible, verticalIncrement, graphLineStyle, graphLineColor)
        End Sub
    End Class

End Namespace
