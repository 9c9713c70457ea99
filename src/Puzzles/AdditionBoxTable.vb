' Lays out and paints an addition-box puzzle: a grid of values, an answer column to its right, an
' answer row below it, and two diagonal answer cells in the right-hand corners above and below the
' grid. Build creates the cell objects from an AdditionBoxValuesTable and copies their texts,
' Refresh sizes every piece from the font and the longest answer text, and SetLocationLeft and
' SetLocationTop place them. These must run in that order, because placement reads the sizes
' Refresh computes and Draw reads the font Refresh assigns. After Build, each grid cell is shared
' by its Row, its Column and the flat myCells list. The AdjustLocation methods shift everything by
' a delta, and Draw paints text, grid lines and borders with coordinates scaled by zoom and then
' reduced by the offsets.
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Puzzles
    Public Class AdditionBoxTable
        Implements ICloneable, IDisposable

#Region "Classes"
        ''' <summary>
        ''' A grid column. Only its left edge is ever drawn, and its Left is the value grid cells
        ''' copy in SetLocationLeft. After Build, Cells holds the same Cell objects as myCells.
        ''' </summary>
        Private Class Column
            Implements ICloneable, IDisposable

            ''' <summary>
            ''' Set by Refresh to the row count times the cell height, which is the length of the
            ''' vertical line Draw paints.
            ''' </summary>
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property Cells As New TCollection(Of Cell)

            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Paints only the column's left edge, from Top down by Height; the grid's right edge
            ''' comes from DrawBorder. Each coordinate is multiplied by zoom before the offset is
            ''' subtracted, so offsets are in zoomed pixels: Left 42, zoom 2 and offsetLeft 30 give
            ''' x = 54. The pen width also scales with zoom.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

                Dim pen As Drawing.Pen

                'left vertical
                pen = New Drawing.Pen(Drawing.Color.Black, 1F * zoom)
                graphics.DrawLine(pen, Left * zoom - offsetLeft, Top * zoom - offsetTop, Left * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)

                pen.Dispose()
            End Sub

            ''' <summary>
            ''' MemberwiseClone leaves the clone sharing the original's Cells list, so a new list of
            ''' cloned cells replaces it. The clone's cells are therefore separate objects from the
            ''' original's.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim clonedColumn As Column _
                    = DirectCast(MyBase.MemberwiseClone(), Column)
                Dim currentCloned As New TCollection(Of Cell)
                For Each current As Cell In Cells
                    currentCloned.Add(DirectCast(current.Clone, Cell))
                Next
                clonedColumn.Cells = currentCloned
                Return clonedColumn
            End Function

#Region "IDisposable Support"
            Private disposedValue As Boolean

            ''' <summary>
            ''' Once disposedValue is True, later calls skip the disposal, so Dispose can be called
            ''' more than once.
            ''' </summary>
            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        _cells.Dispose()
                    End If
                End If
                Me.disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class

        ''' <summary>
        ''' A grid row. Only its top edge is drawn; the grid's bottom edge comes from DrawBorder.
        ''' Its Top is the value grid cells copy in SetLocationTop.
        ''' </summary>
        Private Class Row
            Implements ICloneable, IDisposable

            ''' <summary>
            ''' Set by Refresh to the column count times the cell width, which is the length of the
            ''' horizontal line Draw paints.
            ''' </summary>
            Public Property Width As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property Cells As New TCollection(Of Cell)

            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Paints the row's top edge in black, using the same zoom-then-offset mapping as
            ''' Column.Draw.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

                Dim pen As Drawing.Pen

                '' top horizontal
                pen = New Drawing.Pen(Drawing.Color.Black, 1F * zoom)
                graphics.DrawLine(pen, Left * zoom - offsetLeft, Top * zoom - offsetTop, (Left + Width) * zoom - offsetLeft, Top * zoom - offsetTop)

                pen.Dispose()
            End Sub

            ''' <summary>
            ''' The clone receives its own list of cloned cells, for the same reason as in
            ''' Column.Clone.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim clonedRow As Row _
                    = DirectCast(MyBase.MemberwiseClone(), Row)
                Dim currentCloned As New TCollection(Of Cell)
                For Each current As Cell In Cells
                    currentCloned.Add(DirectCast(current.Clone, Cell))
                Next
                clonedRow.Cells = currentCloned
                Return clonedRow
            End Function

#Region "IDisposable Support"
            Private disposedValue As Boolean

            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        _cells.Dispose()
                    End If
                End If
                Me.disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class

        ''' <summary>
        ''' One text box, used for grid cells, answer-row cells, answer-column cells and both
        ''' diagonal cells. Position and size are kept in unzoomed units; zoom is applied only while
        ''' drawing.
        ''' </summary>
        Private Class Cell
            Implements ICloneable, IDisposable

            ''' <summary>
            ''' Set in Build. SetLocationLeft uses it to copy the left of the matching column.
            ''' Answer-column cells leave it at 0.
            ''' </summary>
            Public Property ColumnIndex As Integer

            ''' <summary>
            ''' Set in Build. SetLocationTop uses it to copy the top of the matching row. Answer-row
            ''' cells leave it at 0.
            ''' </summary>
            Public Property RowIndex As Integer

            Public Property Width As Integer

            Public Property Height As Integer

            Public Property Left As Integer

            Public Property Top As Integer

            Public Property Text As String = String.Empty

            ''' <summary>
            ''' Assigned by Refresh. Draw reads its Name, Size and Style, so a cell must be
            ''' refreshed before it is drawn.
            ''' </summary>
            Public Property Font As Drawing.Font

            Public Property Color As Drawing.Color

            Public Property KeyColor As Drawing.Color

            ''' <summary>
            ''' When True, the text is hidden unless Draw is asked to draw the key, and it is then
            ''' painted in KeyColor. In this file only grid cells receive this flag, copied from the
            ''' values table.
            ''' </summary>
            Public Property Answer As Boolean

            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Color serves both normal text and the cell's border lines, while KeyColor is used
            ''' only for answer text.
            ''' </summary>
            Public Sub Refresh(font As Drawing.Font, color As Drawing.Color, keyColor As Drawing.Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub

            Public Sub RefreshKeyColor(keyColor As Drawing.Color)
                Me.KeyColor = keyColor
            End Sub

            ''' <summary>
            ''' Builds a font scaled by zoom and a rectangle in zoomed, offset coordinates, then
            ''' centres the text in it both ways. Example: Left 105, Top 30, Width 28, Height 24 at
            ''' zoom 1.5 with zero offsets gives the rectangle (157.5, 45, 42, 36). The caller's
            ''' StringFormat is cloned so that setting the alignment does not change it.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))
                If (myStringFormat Is Nothing) Then Throw New ArgumentNullException("stringFormat")

                Dim solidBrush As New Drawing.SolidBrush(Color)
                Dim solidBrushKeyColor As New Drawing.SolidBrush(KeyColor)

                Dim scaledFont As New Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                Dim rect As New Drawing.RectangleF(Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
                Dim drawFormat As Drawing.StringFormat = DirectCast(myStringFormat.Clone(), Drawing.StringFormat)
                drawFormat.Alignment = System.Drawing.StringAlignment.Center
                drawFormat.LineAlignment = System.Drawing.StringAlignment.Center

                ' Answer cells are painted only for the key, and non-answer cells are always
                ' painted.
                If (Answer) Then
                    If (drawKey) Then graphics.DrawString(Me.Text, scaledFont, solidBrushKeyColor, rect, drawFormat)
                Else
                    graphics.DrawString(Me.Text, scaledFont, solidBrush, rect, drawFormat)
                End If

                ' The brushes, scaled font and format clone are created on every call, so they are
                ' also released on every call.
                solidBrush.Dispose()
                solidBrushKeyColor.Dispose()
                scaledFont.Dispose()
                drawFormat.Dispose()
            End Sub

            ''' <summary>
            ''' Border lines use the cell's own Color, unlike the black lines of rows, columns and
            ''' DrawBorder.
            ''' </summary>
            Public Sub DrawBorderTop(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

                Dim pen As Drawing.Pen

                '' top border
                pen = New Drawing.Pen(Me.Color, 1F * zoom)
                graphics.DrawLine(pen, Left * zoom - offsetLeft, Top * zoom - offsetTop, (Left + Width) * zoom - offsetLeft, Top * zoom - offsetTop)

                pen.Dispose()
            End Sub

            ''' <summary>
            ''' Draws the cell's right edge at Left + Width, from Top to Top + Height.
            ''' </summary>
            Public Sub DrawBorderRight(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

                Dim pen As Drawing.Pen

                '' right border
                pen = New Drawing.Pen(Me.Color, 1F * zoom)
                graphics.DrawLine(pen, (Left + Width) * zoom - offsetLeft, Top * zoom - offsetTop, (Left + Width) * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)

                pen.Dispose()
            End Sub

            ''' <summary>
            ''' Draws the cell's bottom edge at Top + Height, from Left to Left + Width.
            ''' </summary>
            Public Sub DrawBorderBottom(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

                Dim pen As Drawing.Pen

                '' bottom border
                pen = New Drawing.Pen(Me.Color, 1F * zoom)
                graphics.DrawLine(pen, Left * zoom - offsetLeft, (Top + Height) * zoom - offsetTop, (Left + Width) * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)

                pen.Dispose()
            End Sub

            ''' <summary>
            ''' Draws the cell's left edge at Left, from Top to Top + Height.
            ''' </summary>
            Public Sub DrawBorderLeft(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

                Dim pen As Drawing.Pen

                '' left border
                pen = New Drawing.Pen(Me.Color, 1F * zoom)
                graphics.DrawLine(pen, Left * zoom - offsetLeft, Top * zoom - offsetTop, Left * zoom - offsetLeft, (Top + Height) * zoom - offsetTop)

                pen.Dispose()
            End Sub

            ''' <summary>
            ''' A shallow copy, so the clone holds the same Font reference as the original, while
            ''' the Color values are copied.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return DirectCast(MyBase.MemberwiseClone(), Cell)
            End Function


#Region "IDisposable Support"
            Private disposedValue As Boolean

            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then

                    End If

                End If
                Me.disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
        End Class
#End Region

        ''' <summary>
        ''' After Build this list is row-major: the cell in row r and column c sits at index r ×
        ''' columnCount + c. ApplyValues relies on that index.
        ''' </summary>
        Private myColumns As TCollection(Of Column) = New TCollection(Of Column)
        Private myRows As TCollection(Of Row) = New TCollection(Of Row)
        Private myCells As TCollection(Of Cell) = New TCollection(Of Cell)
        ''' <summary>
        ''' The answer column, answer row and both diagonal cells are created once with the table
        ''' and reused. Build clears and refills the Cells lists of the answer column and answer row
        ''' but never recreates the diagonal cells.
        ''' </summary>
        Private myAnswerColumn As Column = New Column
        Private myAnswerRow As Row = New Row
        Private myDiagonalDownCell As New Cell
        Private myDiagonalUpCell As New Cell

        ''' <summary>
        ''' The digit count used to size every cell. It starts at 2, and ApplyValues raises it when
        ''' an answer text is longer.
        ''' </summary>
        Private m_maxTextLength As Integer = 2
        ''' <summary>
        ''' m_cellWidth and m_cellHeight are computed by Refresh and drive all placement. The
        ''' m_values fields hold the size and top of the value grid, which DrawBorder reads.
        ''' </summary>
        Private m_cellWidth As Integer
        Private m_cellHeight As Integer
        Private m_valuesHeight As Integer
        Private m_valuesWidth As Integer
        Private m_valuesTop As Integer

        ''' <summary>
        ''' Rebuilds the grid for a new values table: one Column per values column, one Row per
        ''' values row, and a cell for every pair. Refresh and both SetLocation calls must follow,
        ''' because the new cells have no font, size or position yet.
        ''' </summary>
        Public Sub Build(ByVal valuesTable As AdditionBoxValuesTable)
            myColumns.Clear()
            myRows.Clear()
            myCells.Clear()

            '' build table
            Dim _column As Column
            For i = 0 To valuesTable.Columns.Count - 1
                _column = New Column
                myColumns.Add(_column)
            Next

            Dim _row As Row
            For i = 0 To valuesTable.Rows.Count - 1
                _row = New Row
                myRows.Add(_row)
            Next

            Dim _cell As Cell
            ' Each new cell is added to its row, its column and myCells, in row-major order. With
            ' 3 columns, the cell at row 1, column 2 becomes myCells(5).
            For i = 0 To myRows.Count - 1
                For j = 0 To myColumns.Count - 1
                    _cell = New Cell
                    _cell.RowIndex = i
                    myRows(i).Cells.Add(_cell)
                    _cell.ColumnIndex = j
                    myColumns(j).Cells.Add(_cell)
                    myCells.Add(_cell)
                Next
            Next

            '' build answer row
            myAnswerRow.Cells.Clear()
            ' Adds one answer-row cell per column. Its horizontal position later comes from its
            ' order in the list, not from ColumnIndex.
            For i = 0 To myColumns.Count - 1
                _cell = New Cell
                _cell.ColumnIndex = i
                myAnswerRow.Cells.Add(_cell)
            Next

            '' build answer column
            myAnswerColumn.Cells.Clear()
            ' Adds one answer-column cell per row, placed later by its order in the list.
            For i = 0 To myRows.Count - 1
                _cell = New Cell
                _cell.RowIndex = i
                myAnswerColumn.Cells.Add(_cell)
            Next

            ' Texts are applied last, because every target cell must already exist.
            ApplyValues(valuesTable)
        End Sub

        ''' <summary>
        ''' Copies the display texts and answer flags. Each values cell's Index is used directly as
        ''' a myCells position, so it must follow the same row-major order: with 4 columns, Index 6
        ''' lands in row 1, column 2. Only answer-row, answer-column and diagonal texts are measured
        ''' for the cell width; grid values are not.
        ''' </summary>
        Private Sub ApplyValues(ByVal valuesTable As AdditionBoxValuesTable)
            Dim max As Integer
            For Each _cell As AdditionBoxValuesTable.Cell In valuesTable.Cells
                myCells(_cell.Index).Text = NumberToCurrentCultureFormat(_cell.Value)
                myCells(_cell.Index).Answer = _cell.Answer
            Next

            ' These loops run to the values table's own counts, so its answer column and answer
            ' row must not hold more cells than the rows and columns Build created.
            For i = 0 To valuesTable.AnswerColumn.Cells.Count - 1
                myAnswerColumn.Cells(i).Text = NumberToCurrentCultureFormat(valuesTable.AnswerColumn.Cells(i).Value)
                If myAnswerColumn.Cells(i).Text.Length > max Then max = myAnswerColumn.Cells(i).Text.Length
            Next

            For i = 0 To valuesTable.AnswerRow.Cells.Count - 1
                myAnswerRow.Cells(i).Text = NumberToCurrentCultureFormat(valuesTable.AnswerRow.Cells(i).Value)
                If myAnswerRow.Cells(i).Text.Length > max Then max = myAnswerRow.Cells(i).Text.Length
            Next

            myDiagonalDownCell.Text = NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalDown.Value)
            If myDiagonalDownCell.Text.Length > max Then max = myDiagonalDownCell.Text.Length

            myDiagonalUpCell.Text = NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalUp.Value)
            If myDiagonalUpCell.Text.Length > max Then max = myDiagonalUpCell.Text.Length

            ' The field is overwritten only when the longest text exceeds 2 characters, so a build
            ' whose answer texts are all at most two characters long keeps the value left by an
            ' earlier build.
            If max > 2 Then m_maxTextLength = max
        End Sub

        ''' <summary>
        ''' Sizes every piece from the font. The cell width is the measured width of m_maxTextLength
        ''' nines plus 8, and the cell height is 1.6 times the font height. Example: with a length
        ''' of 3, if "999" measures 20 the width is 28, and with a font height of 15 the height is
        ''' CInt(24.0) = 24.
        ''' </summary>
        Public Sub Refresh(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
            MyColor = color

            Dim s As String = String.Empty
            For i = 0 To m_maxTextLength - 1
                s += "9"
            Next
            m_cellWidth = CInt(StringUtilities.GetBufferedStringWidth(s, font)) + 8
            m_cellHeight = CInt(font.Height * 1.6)

            m_valuesWidth = myColumns.Count * m_cellWidth
            m_valuesHeight = myRows.Count * m_cellHeight

            ' The height adds two bands, each a cell plus a quarter-cell gap: one above the grid
            ' for the upper diagonal cell and one below it for the answer row. The width adds one
            ' such band on the right for the answer column. With 3 columns, 4 rows and cells of 28
            ' × 24: Width = 84 + 35 = 119, Height = 96 + 30 + 30 = 156.
            Me.Height = m_valuesHeight + CInt(m_cellHeight * 1.25) + CInt(m_cellHeight * 1.25)
            Me.Width = m_valuesWidth + CInt(m_cellWidth * 1.25)

            ' Every column is as tall as the whole value grid and every row is as wide as it, so
            ' their single edges span the grid.
            For Each current As Column In myColumns
                current.Height = myRows.Count * m_cellHeight
            Next
            For Each current As Row In myRows
                current.Width = myColumns.Count * m_cellWidth
            Next
            For Each current As Cell In myCells
                current.Width = m_cellWidth
                current.Height = m_cellHeight
                current.Refresh(font, color, keyColor)
            Next

            myAnswerColumn.Height = myRows.Count * m_cellHeight
            For Each current As Cell In myAnswerColumn.Cells
                current.Width = m_cellWidth
                current.Height = m_cellHeight
                current.Refresh(font, color, keyColor)
            Next

            myAnswerRow.Width = myColumns.Count * m_cellWidth
            For Each current As Cell In myAnswerRow.Cells
                current.Width = m_cellWidth
                current.Height = m_cellHeight
                current.Refresh(font, color, keyColor)
            Next

            myDiagonalDownCell.Width = m_cellWidth
            myDiagonalDownCell.Height = m_cellHeight
            myDiagonalDownCell.Refresh(font, color, keyColor)

            myDiagonalUpCell.Width = m_cellWidth
            myDiagonalUpCell.Height = m_cellHeight
            myDiagonalUpCell.Refresh(font, color, keyColor)
        End Sub

        ''' <summary>
        ''' Changes only the key color on every cell, leaving sizes, fonts and text colors as they
        ''' are.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Drawing.Color)
            For Each current As Cell In myCells
                current.RefreshKeyColor(keyColor)
            Next
            For Each current As Cell In myAnswerColumn.Cells
                current.RefreshKeyColor(keyColor)
            Next
            For Each current As Cell In myAnswerRow.Cells
                current.RefreshKeyColor(keyColor)
            Next
            myDiagonalDownCell.RefreshKeyColor(keyColor)
            myDiagonalUpCell.RefreshKeyColor(keyColor)
        End Sub

        ''' <summary>
        ''' Adds a 4-unit margin, then steps the columns across by the cell width. Every row starts
        ''' at the table's left edge. Example: left 10 and cell width 28 with 3 columns put the
        ''' columns at 14, 42 and 70, and leave currentLeft at 98.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left + 4

            Dim currentLeft As Integer = Me.Left
            For Each current As Row In myRows
                current.SetLocationLeft(currentLeft)
            Next
            For Each current As Column In myColumns
                current.SetLocationLeft(currentLeft)
                currentLeft += m_cellWidth
            Next
            ' currentLeft now equals Left plus the grid width, so the answer column and both
            ' diagonal cells sit a quarter cell further right: 98 + 7 = 105 in the example.
            For Each current As Cell In myAnswerColumn.Cells
                current.SetLocationLeft(currentLeft + CInt(m_cellWidth * 0.25))
            Next
            myDiagonalDownCell.SetLocationLeft(currentLeft + CInt(m_cellWidth * 0.25))
            myDiagonalUpCell.SetLocationLeft(currentLeft + CInt(m_cellWidth * 0.25))

            ' Reset so the answer-row cells line up under the grid columns.
            currentLeft = Me.Left
            For Each current As Cell In myAnswerRow.Cells
                current.SetLocationLeft(currentLeft)
                currentLeft += m_cellWidth
            Next

            ' Grid cells copy their column's left, so the columns must be placed before this loop.
            For Each current As Cell In myCells
                current.SetLocationLeft(myColumns(current.ColumnIndex).Left)
            Next
        End Sub

        ''' <summary>
        ''' The value grid begins one cell plus a quarter-cell gap below the table top. Example: top
        ''' 0 and cell height 24 give m_valuesTop = 30, rows at 30, 54, 78 and 102 for four rows,
        ''' and the answer row at 126 + 6 = 132.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            m_valuesTop = Me.Top + (m_cellHeight + CInt(m_cellHeight * 0.25))

            ' The upper diagonal cell takes the table top, and its left matches the answer column,
            ' which places it in the top-right corner.
            myDiagonalUpCell.SetLocationTop(Me.Top)

            Dim currentTop As Integer = m_valuesTop
            For Each current As Cell In myAnswerColumn.Cells
                current.SetLocationTop(currentTop)
                currentTop += m_cellHeight
            Next

            currentTop = m_valuesTop
            ' All columns start at the grid top, so currentTop is not advanced here.
            For Each current As Column In myColumns
                current.SetLocationTop(currentTop)
            Next
            For Each current As Row In myRows
                current.SetLocationTop(currentTop)
                currentTop += m_cellHeight
            Next
            ' After the row loop, currentTop is the bottom of the grid. The answer row and the
            ' lower diagonal cell sit a quarter cell below it, so the lower diagonal cell ends up
            ' in the bottom-right corner.
            For Each current As Cell In myAnswerRow.Cells
                current.SetLocationTop(currentTop + CInt(m_cellHeight * 0.25))
            Next
            myDiagonalDownCell.SetLocationTop(currentTop + CInt(m_cellHeight * 0.25))

            ' Grid cells copy their row's top, so the rows must be placed before this loop.
            For Each current As Cell In myCells
                current.SetLocationTop(myRows(current.RowIndex).Top)
            Next
        End Sub

        ''' <summary>
        ''' Moves every piece by the same delta. Grid cells are moved through myCells only: they
        ''' also sit in the rows' and columns' Cells lists, and walking those lists as well would
        ''' move the shared cells twice.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each cRow As Row In myRows
                cRow.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cColumn As Column In myColumns
                cColumn.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cCell As Cell In myCells
                cCell.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cCell As Cell In myAnswerRow.Cells
                cCell.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cCell As Cell In myAnswerColumn.Cells
                cCell.AdjustLocationLeft(leftAdjustment)
            Next
            myDiagonalDownCell.AdjustLocationLeft(leftAdjustment)
            myDiagonalUpCell.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' m_valuesTop also moves because DrawBorder reads it directly, whereas the grid's left
        ''' edge is derived from Left.
        ''' </summary>
        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
            m_valuesTop += topAdjustment
            For Each cRow As Row In myRows
                cRow.AdjustLocationTop(topAdjustment)
            Next
            For Each cColumn As Column In myColumns
                cColumn.AdjustLocationTop(topAdjustment)
            Next
            For Each cCell As Cell In myCells
                cCell.AdjustLocationTop(topAdjustment)
            Next
            For Each cCell As Cell In myAnswerRow.Cells
                cCell.AdjustLocationTop(topAdjustment)
            Next
            For Each cCell As Cell In myAnswerColumn.Cells
                cCell.AdjustLocationTop(topAdjustment)
            Next
            myDiagonalDownCell.AdjustLocationTop(topAdjustment)
            myDiagonalUpCell.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Changes only the text and border color. The key color, the font and the black grid lines
        ''' stay as they are.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Drawing.Color)
            MyColor = newColor

            For Each current As Cell In myCells
                current.Color = newColor
            Next
            For Each current As Cell In myAnswerRow.Cells
                current.Color = newColor
            Next
            For Each current As Cell In myAnswerColumn.Cells
                current.Color = newColor
            Next

            myDiagonalDownCell.Color = newColor
            myDiagonalUpCell.Color = newColor
        End Sub

        ''' <summary>
        ''' Paints the grid texts first and then the grid lines over them. Next come the answer row,
        ''' the answer column and the diagonal cells, each with text and borders, and finally the
        ''' outer right and bottom edges. Cells(0) is read for the answer row and the answer column,
        ''' so the table needs at least one column and one row.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
            For Each cCell As Cell In myCells
                cCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            '' draw the grid
            Dim cColumn As Column
            For Each cColumn In myColumns
                cColumn.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            Dim cRow As Row
            For Each cRow In myRows
                cRow.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            '' draw the answer row grid
            myAnswerRow.Cells(0).DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
            ' Only the first answer-row cell draws a left border. Each cell then draws its top,
            ' right and bottom edges, so the edge between two neighbours comes from the left
            ' cell's right border.
            For Each cCell As Cell In myAnswerRow.Cells
                cCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                cCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
                cCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
                cCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
            Next

            '' draw the answer column grid
            myAnswerColumn.Cells(0).DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
            ' Only the first answer-column cell draws a top border. Each cell then draws its left,
            ' bottom and right edges, so the edge between two vertical neighbours comes from the
            ' upper cell's bottom border.
            For Each cCell As Cell In myAnswerColumn.Cells
                cCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                cCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
                cCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
                cCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
            Next

            '' draw the lower diagonal cell
            myDiagonalDownCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The diagonal cells stand alone, so each draws all four of its sides.
            myDiagonalDownCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
            myDiagonalDownCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
            myDiagonalDownCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
            myDiagonalDownCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)

            '' draw the upper diagonal cell
            myDiagonalUpCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            myDiagonalUpCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
            myDiagonalUpCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
            myDiagonalUpCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
            myDiagonalUpCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)

            ' Needed because column and row lines cover only the left and top edges of each grid
            ' cell.
            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Draws the value grid's right and bottom edges in black, using the grid size stored by
        ''' Refresh. Example: Left 14, m_valuesWidth 84, m_valuesTop 30 and m_valuesHeight 96 at
        ''' zoom 1 with no offset give a right edge at x = 98 from y = 30 to 126.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If (graphics Is Nothing) Then Throw New ArgumentNullException(NameOf(graphics))

            Dim pen As Drawing.Pen

            pen = New Drawing.Pen(Drawing.Color.Black, 1F * zoom)

            '' right border
            graphics.DrawLine(pen, (Left + m_valuesWidth) * zoom - offsetLeft, m_valuesTop * zoom - offsetTop, (Left + m_valuesWidth) * zoom - offsetLeft, (m_valuesTop + m_valuesHeight) * zoom - offsetTop)

            '' bottom border
            graphics.DrawLine(pen, Left * zoom - offsetLeft, (m_valuesTop + m_valuesHeight) * zoom - offsetTop, (Left + m_valuesWidth) * zoom - offsetLeft, (m_valuesTop + m_valuesHeight) * zoom - offsetTop)

            pen.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the sizes and positions. Each collection and each answer object
        ''' is then replaced with cloned members, so the clone can be moved or restyled without
        ''' changing the original. In the clone, the cells in myCells are separate objects from
        ''' those in the rows' and columns' Cells lists.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedTable As AdditionBoxTable _
                = DirectCast(MyBase.MemberwiseClone(), AdditionBoxTable)

            Dim currentCloned As TCollection(Of Column) = New TCollection(Of Column)
            For Each current As Column In myColumns
                currentCloned.Add(DirectCast(current.Clone, Column))
            Next
            clonedTable.myColumns = currentCloned

            Dim currentRowCloned As TCollection(Of Row) = New TCollection(Of Row)
            For Each current As Row In myRows
                currentRowCloned.Add(DirectCast(current.Clone, Row))
            Next
            clonedTable.myRows = currentRowCloned

            Dim currentCellCloned As TCollection(Of Cell) = New TCollection(Of Cell)
            For Each current As Cell In myCells
                currentCellCloned.Add(DirectCast(current.Clone, Cell))
            Next
            clonedTable.myCells = currentCellCloned

            clonedTable.myAnswerColumn = DirectCast(myAnswerColumn.Clone, Column)
            clonedTable.myAnswerRow = DirectCast(myAnswerRow.Clone, Row)
            clonedTable.myDiagonalDownCell = DirectCast(myDiagonalDownCell.Clone, Cell)
            clonedTable.myDiagonalUpCell = DirectCast(myDiagonalUpCell.Clone, Cell)

            Return clonedTable
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean

        ''' <summary>
        ''' Releases the collections and the answer pieces once; the flag makes any repeat call do
        ''' nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    myColumns.Dispose()
                    myRows.Dispose()
                    myCells.Dispose()
                    myAnswerColumn.Dispose()
                    myAnswerRow.Dispose()
                    myDiagonalDownCell.Dispose()
                    myDiagonalUpCell.Dispose()
                End If

            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Width and Height are set by Refresh. Left includes the 4-unit margin added by
        ''' SetLocationLeft. MyColor holds the last color passed to Refresh or ApplyFontColorChange.
        ''' </summary>
        Public Property Visible As Boolean = True
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property MyColor As System.Drawing.Color

#End Region

    End Class
End Namespace
