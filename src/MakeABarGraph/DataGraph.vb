Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components

Namespace MakeABarGraph

    ''' <summary>
    ''' A graph the student completes from a table: a title, the axis titles, GridLines scale lines
    ''' from ScaleStart to ScaleEnd and one place along the bottom for each value. The answer key
    ''' draws the values (bars or a line, by the class that inherits). Parts are kept relative to
    ''' the graph's corner; Left and Top place it on the page.
    ''' </summary>
    Public MustInherit Class DataGraph
        Inherits XDrawing

#Region "Properties"
        ''' <summary>
        ''' Names and Values line up by index: Names(i) labels the place along the bottom where
        ''' Values(i) is drawn, and BuildFrom replaces both together.
        ''' </summary>
        Protected Names As New List(Of String)
        Protected Values As New List(Of Integer)
        ''' <summary>
        ''' GridLines counts the horizontal scale lines, bottom and top included.
        ''' </summary>
        Protected GridLines As Integer = 3
        Protected ScaleStart As Integer
        Protected ScaleEnd As Integer
        ''' <summary>
        ''' Kept apart from Labels because Draw renders it separately with a -90 degree turn; it
        ''' stays Nothing until the first Refresh, which Draw checks.
        ''' </summary>
        Protected RotatedLabel As XLabel
        ''' <summary>
        ''' Relative to the graph's corner; ValueTop, SlotCentre, SlotWidth and the key drawing all
        ''' measure from it, so Refresh must set it before they give useful positions.
        ''' </summary>
        Protected GridRectangle As Rectangle
        Protected BackgroundColor As Color = Color.White
        Public Property KeyColor As Color = Color.Red
        ''' <summary>
        ''' The page position of the top grid line.
        ''' </summary>
        Public ReadOnly Property GridTop As Integer
            Get
                Return Top + GridRectangle.Top
            End Get
        End Property
#End Region

#Region "Build and Refresh"
        ''' <summary>
        ''' Copies the sequences into new lists, so later changes to the source do not reach the
        ''' graph; no layout is done here, so Refresh must follow before drawing.
        ''' </summary>
        Protected Sub BuildFrom(ByVal names As IEnumerable(Of String), ByVal values As IEnumerable(Of Integer), ByVal gridLines As Integer, ByVal scaleStart As Integer, ByVal scaleEnd As Integer)
            Me.Names = names.ToList()
            Me.Values = values.ToList()
            ' At least two lines, because ScaleValue divides by GridLines - 1, which would be zero
            ' for one line.
            Me.GridLines = Math.Max(2, gridLines)
            Me.ScaleStart = scaleStart
            Me.ScaleEnd = scaleEnd
        End Sub

        ''' <summary>
        ''' The vertical page offset (from the grid's top) of a value on the scale.
        ''' </summary>
        Protected Function ValueTop(ByVal value As Integer) As Integer
            ' A flat scale would divide by zero, so every value then sits on the bottom line.
            If ScaleEnd = ScaleStart Then Return GridRectangle.Bottom
            ' A straight-line map with larger values higher. Example: Bottom 200, Height 150,
            ' scale 0 to 30 and value 10 give 200 - 10 * 150 / 30 = 150. A value outside the scale
            ' lands below the bottom or above the top of the grid.
            Return GridRectangle.Bottom - CInt((value - ScaleStart) * GridRectangle.Height / (ScaleEnd - ScaleStart))
        End Function

        Private Function NewLabel(ByVal text As String, ByVal font As Font, ByVal color As Color) As XLabel
            ' Measured at once so Refresh can use each label's Width and Height to centre and
            ' place it.
            Dim label As New XLabel(text, font, color) With {.DrawInRectangle = False, .Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            label.CalculateDimensions()
            Return label
        End Function

        ''' <summary>
        ''' Rebuilds every line and label from scratch, so calling it again with a new font, size or
        ''' titles leaves nothing from the last layout; it uses the names and scale that BuildFrom
        ''' stored.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphWidth As Integer, ByVal graphHeight As Integer, ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String, ByVal graphBackgroundColor As Color, ByVal graphLineColor As Color)
            Me.KeyColor = keyColor
            Me.BackgroundColor = graphBackgroundColor
            Lines = New List(Of XLine)
            Labels = New List(Of XLabel)
            Width = graphWidth
            Height = graphHeight

            Dim title As XLabel = NewLabel(graphTitle, font, color)
            Dim xTitle As XLabel = NewLabel(xAxisTitle, font, color)
            RotatedLabel = NewLabel(yAxisTitle, font, color)
            ' The widest scale number in this font, so the grid starts far enough right for every
            ' mark to fit left of it.
            Dim scaleWidth As Integer = 0
            For i As Integer = 0 To GridLines - 1
                scaleWidth = Math.Max(scaleWidth, CInt(StringUtilities.GetBufferedStringWidth(ScaleValue(i).ToString(), font)))
            Next
            ' The title's text height serves as a line unit: one line on the left for the turned
            ' y-axis title, and three lines below the grid for the names and the x-axis title.
            Dim lineHeight As Integer = title.Height
            ' Example: a line height of 14 and a widest number of 20 give gridLeft = 14 + 20 + 6 =
            ' 40.
            Dim gridLeft As Integer = lineHeight + scaleWidth + 6
            ' One table row (text height + 6) above the grid, so the table beside it, placed a row
            ' above GridTop, starts level with the graph.
            Dim gridTop As Integer = lineHeight + 6
            ' The grid takes what is left: the width less gridLeft and a 4-unit margin, the height
            ' less gridTop and three lines below. Each is at least 10, so a very small graph still
            ' gets a grid.
            GridRectangle = New Rectangle(gridLeft, gridTop, Math.Max(10, graphWidth - gridLeft - 4), Math.Max(10, graphHeight - gridTop - lineHeight * 3))

            title.Left = (graphWidth - title.Width) \ 2
            title.Top = 0
            Labels.Add(title)
            ' The y-axis title is drawn turned, centred on the left of the grid.
            RotatedLabel.Left = lineHeight \ 2 - RotatedLabel.Width \ 2
            RotatedLabel.Top = GridRectangle.Top + GridRectangle.Height \ 2 - RotatedLabel.Height \ 2

            ' One line per scale value from the bottom (index 0) up; each number is placed 2 units
            ' left of the grid and centred on its line.
            For i As Integer = 0 To GridLines - 1
                Dim y As Integer = ValueTop(ScaleValue(i))
                Lines.Add(New XLine With {.X1 = GridRectangle.Left, .Y1 = y, .X2 = GridRectangle.Right, .Y2 = y, .Color = graphLineColor})
                Dim mark As XLabel = NewLabel(ScaleValue(i).ToString(), font, color)
                mark.Left = GridRectangle.Left - mark.Width - 2
                mark.Top = y - mark.Height \ 2
                Labels.Add(mark)
            Next
            Lines.Add(New XLine With {.X1 = GridRectangle.Left, .Y1 = GridRectangle.Top, .X2 = GridRectangle.Left, .Y2 = GridRectangle.Bottom, .Color = graphLineColor})

            ' Names too wide for their place are written smaller, so they do not run together.
            Dim slot As Integer = SlotWidth()
            ' Starts at 1 so the division by widest below cannot be by zero when there are no
            ' names or every name measures 0.
            Dim widest As Integer = 1
            For Each text As String In Names
                widest = Math.Max(widest, CInt(StringUtilities.GetBufferedStringWidth(text, font)))
            Next
            ' One shared font, shrunk by (slot - 2) / widest and never below 5 points. Example:
            ' slot 50, widest name 96 and size 12 give 12 * 48 / 96 = 6.
            Dim nameFont As Font = If(widest <= slot - 2, font, New Font(font.FontFamily, Math.Max(5.0F, font.Size * (slot - 2) / widest), font.Style))
            For i As Integer = 0 To Names.Count - 1
                Dim name As XLabel = NewLabel(Names(i), nameFont, color)
                ' Centres name i in its place, which runs from GridRectangle.Left + i * slot for
                ' one slot width, the same centre SlotCentre gives.
                name.Left = GridRectangle.Left + i * slot + slot \ 2 - name.Width \ 2
                name.Top = GridRectangle.Bottom + 2
                Labels.Add(name)
            Next
            xTitle.Left = GridRectangle.Left + GridRectangle.Width \ 2 - xTitle.Width \ 2
            ' One line plus 6 below the grid bottom, below the names, which start 2 below it.
            xTitle.Top = GridRectangle.Bottom + lineHeight + 6
            Labels.Add(xTitle)
        End Sub

        ''' <summary>
        ''' The value of scale line index (0 at the bottom).
        ''' </summary>
        Protected Function ScaleValue(ByVal index As Integer) As Integer
            ' Evenly spread values, rounded to whole numbers. Example: 0 to 10 with 4 lines gives
            ' 0, 3, 7 and 10. ValueTop places each line at its rounded value, so after rounding
            ' the lines can sit at uneven gaps.
            Return ScaleStart + CInt(Math.Round((ScaleEnd - ScaleStart) * index / (GridLines - 1)))
        End Function

        ''' <summary>
        ''' The middle of the place of value index along the bottom.
        ''' </summary>
        Protected Function SlotCentre(ByVal index As Integer) As Integer
            ' The same width SlotWidth gives; with no names the whole grid is one place. Integer
            ' division can leave up to Names.Count - 1 units unused at the right.
            Dim slot As Integer = If(Names.Count = 0, GridRectangle.Width, GridRectangle.Width \ Names.Count)
            Return GridRectangle.Left + index * slot + slot \ 2
        End Function

        Protected Function SlotWidth() As Integer
            Return If(Names.Count = 0, GridRectangle.Width, GridRectangle.Width \ Names.Count)
        End Function

        ''' <summary>
        ''' Draws the answers (the values) in the key colour, relative to the graph's corner.
        ''' </summary>
        Protected MustOverride Sub DrawValues(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single)
#End Region

#Region "Location"
        ''' <summary>
        ''' Only the colour is stored; no new layout is needed because DrawValues reads KeyColor
        ''' each time it draws.
        ''' </summary>
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub
#End Region

#Region "Draw"
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' left and top are subtracted from positions relative to the corner, so the graph's
            ' corner lands at Left * zoom - offsetLeft across and Top * zoom - offsetTop down.
            Dim left As Integer = CInt(offsetLeft - Me.Left * zoom)
            Dim top As Integer = CInt(offsetTop - Me.Top * zoom)
            Using myBrush As New SolidBrush(BackgroundColor)
                graphics.FillRectangle(myBrush, GridRectangle.Left * zoom - left, GridRectangle.Top * zoom - top, GridRectangle.Width * zoom, GridRectangle.Height * zoom)
            End Using
            DrawLines(graphics, left, top, zoom)
            DrawLabels(graphics, left, top, zoom, myStringFormat, drawKey, toPrinter)
            If RotatedLabel IsNot Nothing Then RotatedLabel.DrawRotated(graphics, left, top, zoom, myStringFormat, drawKey, -90, toPrinter)
            ' The answers appear only with drawKey. DrawValues is given -left and -top because it
            ' adds its offsets, where the fill above subtracts them.
            If drawKey Then DrawValues(graphics, -left, -top, zoom)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' The table beside a data graph: a header row with the axis titles and one row per value.
    ''' </summary>
    Public Class DataGraphTable
        Inherits XDrawing

        ''' <summary>
        ''' Index-aligned like the graph's lists; entry i becomes table row i + 1, under the header
        ''' row.
        ''' </summary>
        Private _names As New List(Of String)
        Private _values As New List(Of Integer)
        Private _background As Color = Color.White
        Public Property RowHeight As Integer

        Protected Sub BuildFrom(ByVal names As IEnumerable(Of String), ByVal values As IEnumerable(Of Integer))
            _names = names.ToList()
            _values = values.ToList()
        End Sub

        ''' <summary>
        ''' The table is as wide as its texts need, but no wider than width.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal width As Integer, ByVal backgroundColor As Color, ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String, ByVal lineColor As Color)
            _background = backgroundColor
            Labels = New List(Of XLabel)
            Lines = New List(Of XLine)
            ' Row r shows column1(r) and column2(r), so the two lists must be the same length,
            ' which holds when _names and _values are; the header keeps both lists non-empty for
            ' Max below.
            Dim column1 As New List(Of String) From {xAxisTitle}
            column1.AddRange(_names)
            Dim column2 As New List(Of String) From {yAxisTitle}
            column2.AddRange(_values.Select(Function(v) v.ToString()))
            ' Each column is as wide as its widest text plus 8 for padding.
            Dim width1 As Integer = column1.Max(Function(t) CInt(StringUtilities.GetBufferedStringWidth(t, font))) + 8
            Dim width2 As Integer = column2.Max(Function(t) CInt(StringUtilities.GetBufferedStringWidth(t, font))) + 8
            ' When the columns are too wide, both shrink in proportion and column 2 takes the
            ' remainder, so they add up to exactly width. Example: 120 and 80 with a width of 150
            ' give 150 * 120 \ 200 = 90 and 60.
            If width1 + width2 > width Then
                width1 = width * width1 \ (width1 + width2)
                width2 = width - width1
            End If
            ' "Xy" measures a line with both a capital and a descender; 6 more gives padding.
            RowHeight = StringUtilities.GetSingleLineStringHeight("Xy", font) + 6
            Me.Width = width1 + width2
            Me.Height = RowHeight * column1.Count
            For row As Integer = 0 To column1.Count - 1
                Labels.Add(New XLabel(column1(row), font, color) With {.Left = 0, .Top = row * RowHeight, .Width = width1, .Height = RowHeight, .DrawInRectangle = False, .Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                Labels.Add(New XLabel(column2(row), font, color) With {.Left = width1, .Top = row * RowHeight, .Width = width2, .Height = RowHeight, .DrawInRectangle = False, .Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                ' A rule above each row; the rule below the last row and the three vertical lines
                ' (left edge, column split, right edge) follow the loop.
                Lines.Add(New XLine With {.X1 = 0, .Y1 = row * RowHeight, .X2 = Me.Width, .Y2 = row * RowHeight, .Color = lineColor})
            Next
            Lines.Add(New XLine With {.X1 = 0, .Y1 = Me.Height, .X2 = Me.Width, .Y2 = Me.Height, .Color = lineColor})
            For Each x As Integer In {0, width1, Me.Width}
                Lines.Add(New XLine With {.X1 = x, .Y1 = 0, .X2 = x, .Y2 = Me.Height, .Color = lineColor})
            Next
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Dim left As Integer = CInt(offsetLeft - Me.Left * zoom)
            Dim top As Integer = CInt(offsetTop - Me.Top * zoom)
            Using myBrush As New SolidBrush(_background)
                ' -left and -top are where the table's corner lands: Left * zoom - offsetLeft
                ' across and Top * zoom - offsetTop down.
                graphics.FillRectangle(myBrush, -left, -top, Me.Width * zoom, Me.Height * zoom)
            End Using
            DrawLabels(graphics, left, top, zoom, myStringFormat, drawKey, toPrinter)
            DrawLines(graphics, left, top, zoom)
        End Sub
    End Class

    ''' <summary>
    ''' A bar graph to complete: the key draws one bar per value.
    ''' </summary>
    Public Class BarGraph
        Inherits DataGraph

        Public Sub Build(ByVal valueSet As BarGraphsValueSet)
            BuildFrom(valueSet.Values.Select(Function(v) v.XValue), valueSet.Values.Select(Function(v) v.YValue), valueSet.GridLines, valueSet.ScaleStart, valueSet.ScaleEnd)
        End Sub

        Protected Overrides Sub DrawValues(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single)
            ' An alpha of 160 out of 255 lets the grid lines show through the bars.
            Using myBrush As New SolidBrush(Color.FromArgb(160, KeyColor))
                For i As Integer = 0 To Values.Count - 1
                    Dim barTop As Integer = ValueTop(Values(i))
                    ' Bars fill 3/5 of their place and are centred on it, reaching from the
                    ' value's height down to the grid bottom. Example: a slot of 50 gives a bar 30
                    ' wide, starting 15 left of the centre.
                    Dim barWidth As Integer = SlotWidth() * 3 \ 5
                    graphics.FillRectangle(myBrush, left + (SlotCentre(i) - barWidth \ 2) * zoom, top + barTop * zoom, barWidth * zoom, (GridRectangle.Bottom - barTop) * zoom)
                Next
            End Using
        End Sub
    End Class

    Public Class BarGraphTable
        Inherits DataGraphTable

        Public Sub Build(ByVal valueSet As BarGraphsValueSet)
            BuildFrom(valueSet.Values.Select(Function(v) v.XValue), valueSet.Values.Select(Function(v) v.YValue))
        End Sub
    End Class

    ''' <summary>
    ''' One bar: its label (XValue) and its height (YValue), saved as a value element.
    ''' </summary>
    Public Class BarGraphValue
        Implements ICloneable

        Public Property XValue As String = String.Empty
        Public Property YValue As Integer

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' writer must not be Nothing. Both values go into attributes of one element, and
            ' ReadXml reads the same two attributes back.
            writer.WriteStartElement("value")
            writer.WriteAttributeString("x", XValue)
            writer.WriteAttributeString("y", YValue.ToString())
            writer.WriteEndElement()
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' Reads the iterator's current node without moving it, so the caller must place it on
            ' a value element first.
            XValue = iterator.Current.GetAttribute("x", String.Empty)
            YValue = CInt(iterator.Current.GetAttribute("y", String.Empty))
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A MemberwiseClone is a full copy, since the class holds only a String and an
            ' Integer.
            Return Me.MemberwiseClone()
        End Function
    End Class

End Namespace

Namespace MakeALineGraph

    ''' <summary>
    ''' A line graph to complete: the key draws the points joined by a line.
    ''' </summary>
    Public Class LineGraph
        Inherits MakeABarGraph.DataGraph

        Public Sub Build(ByVal valueSet As LineGraphsValueSet)
            BuildFrom(valueSet.Values.Select(Function(v) v.XValue), valueSet.Values.Select(Function(v) v.YValue), valueSet.GridLines, valueSet.ScaleStart, valueSet.ScaleEnd)
        End Sub

        Protected Overrides Sub DrawValues(ByVal graphics As Graphics, ByVal left As Single, ByVal top As Single, ByVal zoom As Single)
            ' One point per value, at the centre of its place and at its height on the scale, with
            ' the offsets added as the bar graph adds them.
            Dim points As PointF() = Enumerable.Range(0, Values.Count).Select(Function(i) New PointF(left + SlotCentre(i) * zoom, top + ValueTop(Values(i)) * zoom)).ToArray()
            Using myPen As New Pen(KeyColor, 2 * zoom), myBrush As New SolidBrush(KeyColor)
                ' A line needs at least two points, so a single value shows only its dot.
                If points.Length > 1 Then graphics.DrawLines(myPen, points)
                For Each p As PointF In points
                    ' Dots 6 units across at zoom 1, centred on each point.
                    graphics.FillEllipse(myBrush, p.X - 3 * zoom, p.Y - 3 * zoom, 6 * zoom, 6 * zoom)
                Next
            End Using
        End Sub
    End Class

    Public Class LineGraphTable
        Inherits MakeABarGraph.DataGraphTable

        Public Sub Build(ByVal valueSet As LineGraphsValueSet)
            BuildFrom(valueSet.Values.Select(Function(v) v.XValue), valueSet.Values.Select(Function(v) v.YValue))
        End Sub
    End Class

End Namespace

''' <summary>
''' One point of a line graph: its label (XValue) and its value (YValue), saved as a value element
''' just as a bar is.
''' </summary>
Public Class LineGraphValue
    Inherits MakeABarGraph.BarGraphValue
End Class
