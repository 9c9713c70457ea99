' Lays out and paints a multiplication-box puzzle: a grid of value cells, an answer column to its
' right, an answer row beneath it, and two diagonal cells, one above the answer column and one
' below it beside the answer row. Build takes the row and column counts and the formatted numbers
' from a MultiplicationBoxValuesTable. Refresh turns a font into one uniform cell size, and
' SetLocationLeft and SetLocationTop place every part from that size. Draw then paints the text
' and lines, scaled by a zoom and shifted by an offset. The calls must come in that order, because
' placement reads the cell size that Refresh stores, and Refresh reads the counts that Build
' creates. Positions are kept in unzoomed units, and every draw method maps a coordinate c to c *
' zoom - offset.
Namespace Puzzles
Public Class MultiplicationBoxTable
    Implements ICloneable

    ''' <summary>
    ''' A grid column whose only drawing is the vertical line at its Left edge, Height units long.
    ''' Together the columns draw the grid's left edge and every inner vertical line, while the
    ''' table's DrawBorder adds the right edge.
    ''' </summary>
    Private Class Column
        Implements ICloneable

        '***************************************************************************************************************************************************
        '* Public Properties
        '***************************************************************************************************************************************************
        '.Height
        '.Left
        '.Top
        '.Cells
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        ''' <summary>
        ''' Filled by Build with one cell per row, the same Cell objects the table also holds in
        ''' myCells and in each row's Cells.
        ''' </summary>
        Public Property Cells As New MyCollections.TCollection(Of Cell)

        '***************************************************************************************************************************************************
        '* Public Functions
        '***************************************************************************************************************************************************
        '.SetLocationLeft(ByVal left As Integer)
        '.SetLocationTop(ByVal top As Integer)
        '.AdjustLocationLeft(ByVal leftAdjustment As Integer)
        '.AdjustLocationTop(ByVal topAdjustment As Integer)
        '.Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '.Clone() As Object Implements ICloneable.Clone

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            ' Line width grows with zoom so lines keep their proportion to the text; at zoom 1 it
            ' is one unit of the graphics surface.
            Dim scaledBorderWidth As Single = 1 * zoom
            Dim myPen As New Pen(Color.Black, scaledBorderWidth)

            ' x1 and x2 are equal, so the line is vertical; Left 100, Top 50, Height 96 at zoom 2
            ' with zero offsets runs from (200, 100) to (200, 292).
            Dim x1 As Single = (Left) * zoom - offsetLeft
            Dim x2 As Single = (Left) * zoom - offsetLeft
            Dim y1 As Single = (Top) * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            ' The pen is made for each call and released here rather than kept between draws.
            myPen.Dispose()
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies Height, Left and Top but leaves Cells pointing at the
            ' original list, so a new list of cloned cells replaces it; without this the copy and
            ' the original would share and move the same cells.
            Dim newColumn As Column = CType(Me.MemberwiseClone(), Column)

            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each oldCell As Cell In Me.Cells
                newCells.Add(CType(oldCell.Clone(), Cell))
            Next
            newColumn.Cells = newCells

            Return newColumn
        End Function
    End Class

    ''' <summary>
    ''' A grid row that draws only the horizontal line at its Top, Width units long. The rows give
    ''' the grid's top edge and every inner horizontal line, and the table's DrawBorder supplies the
    ''' bottom edge.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        '***************************************************************************************************************************************************
        '* Public Properties
        '***************************************************************************************************************************************************
        '.Width
        '.Left
        '.Top
        '.Cells
        Public Property Width As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Cells As New MyCollections.TCollection(Of Cell)

        '***************************************************************************************************************************************************
        '* Public Functions
        '***************************************************************************************************************************************************
        '.SetLocationLeft(ByVal left As Integer)
        '.SetLocationTop(ByVal top As Integer)
        '.AdjustLocationLeft(ByVal leftAdjustment As Integer)
        '.AdjustLocationTop(ByVal topAdjustment As Integer)
        '.Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '.Clone() As Object Implements ICloneable.Clone

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim scaledBorderWidth As Single = 1 * zoom
            Dim myPen As New Pen(Color.Black, scaledBorderWidth)

            ' y1 equals y2, so the line runs horizontally across the full row width.
            Dim x1 As Single = (Left) * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = (Top) * zoom - offsetTop
            Dim y2 As Single = (Top) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As Object Implements ICloneable.Clone
            ' As with Column.Clone, the shared Cells list from MemberwiseClone is swapped for a
            ' list of cloned cells.
            Dim newRow As Row = CType(Me.MemberwiseClone(), Row)

            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each oldCell As Cell In Me.Cells
                newCells.Add(CType(oldCell.Clone(), Cell))
            Next
            newRow.Cells = newCells

            Return newRow
        End Function
    End Class

    ''' <summary>
    ''' One box of centered text with its own size and position, used for value cells, answer-row
    ''' and answer-column cells and the two diagonal cells. Cells marked Answer are painted only
    ''' when a key is requested, and then in KeyColor.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        '******************************************************************************************************************************
        '* Public Properties
        '******************************************************************************************************************************
        '.ColumnIndex
        '.RowIndex
        '.Width
        '.Height
        '.Left
        '.Top
        '.Text
        '.Font
        '.Color
        '.KeyColor
        '.Answer
        Public Property ColumnIndex As Integer
        ''' <summary>
        ''' RowIndex and ColumnIndex point into the table's myRows and myColumns; the table's
        ''' SetLocationLeft and SetLocationTop read them to copy the owning column's Left and row's
        ''' Top. Answer-strip cells set only one of the two, and the other stays 0.
        ''' </summary>
        Public Property RowIndex As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Text As String = String.Empty
        ''' <summary>
        ''' Set only through Refresh; Draw reads its name, size and style, so Refresh must run
        ''' before the first Draw.
        ''' </summary>
        Public Property Font As Font
        Public Property Color As Color
        Public Property KeyColor As Color
        ''' <summary>
        ''' Only value cells receive this flag, from ApplyValues; answer-row, answer-column and
        ''' diagonal cells keep False and are always painted.
        ''' </summary>
        Public Property Answer As Boolean

        '******************************************************************************************************************************
        '* Public Functions
        '******************************************************************************************************************************
        '.SetLocationLeft(ByVal left As Integer)
        '.SetLocationTop(ByVal top As Integer)
        '.AdjustLocationLeft(ByVal leftAdjustment As Integer)
        '.AdjustLocationTop(ByVal topAdjustment As Integer)
        '.Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        '.RefreshKeyColor(ByVal keyColor As Color)
        '.Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
        '      ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        '.DrawBorderTop(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '.DrawBorderRight(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '.DrawBorderBottom(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '.DrawBorderLeft(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '.Clone() As Object Implements ICloneable.Clone

        '------------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        '------------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            ' Stores the caller's Font object by reference; Draw builds a scaled copy from it and
            ' disposes only that copy.
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub

        '------------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            ' Changes only the key color, so the key can be recolored without touching font, text
            ' color or size.
            Me.KeyColor = keyColor
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim stringBrush As New SolidBrush(Me.Color)
            Dim stringBrushKey As New SolidBrush(Me.KeyColor)

            ' Font size is multiplied by zoom in step with the rectangle so text keeps its
            ' proportion to the cell; size 10 at zoom 1.5 becomes 15.
            Dim scaledFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

            ' determine the display area
            Dim x As Single = (Left) * zoom - offsetLeft
            ' Same mapping as the border lines: Left 100, Top 40, Width 30, Height 32 at zoom 2
            ' with offsets 10 and 0 gives a rectangle at (190, 80) sized 60 by 64.
            Dim y As Single = (Top) * zoom - offsetTop
            Dim w As Single = Width * zoom
            Dim h As Single = Height * zoom
            Dim r As New RectangleF(x, y, w, h)

            Dim myStringFormatToUse As StringFormat
            ' The caller's StringFormat is cloned, so forcing centered alignment here leaves the
            ' caller's object unchanged; the clone is disposed at the end.
            myStringFormatToUse = CType(myStringFormat.Clone(), StringFormat)
            myStringFormatToUse.Alignment = StringAlignment.Center
            myStringFormatToUse.LineAlignment = StringAlignment.Center

            ' With drawKey False an answer cell's area is left blank; with it True the answer
            ' appears in KeyColor, while non-answer cells always draw in Color.
            If Answer Then
                If drawKey Then
                    graphics.DrawString(Me.Text, scaledFont, stringBrushKey, r, myStringFormatToUse)
                End If
            Else
                graphics.DrawString(Me.Text, scaledFont, stringBrush, r, myStringFormatToUse)
            End If

            stringBrush.Dispose()
            stringBrushKey.Dispose()
            scaledFont.Dispose()
            myStringFormatToUse.Dispose()
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub DrawBorderTop(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            ' The pen uses the cell's Color rather than black, so answer strips and diagonal cells
            ' are outlined in the text color while grid lines stay black.
            Dim scaledBorderWidth As Single = 1 * zoom
            Dim myPen As New Pen(Me.Color, scaledBorderWidth)

            Dim x1 As Single = (Left) * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = (Top) * zoom - offsetTop
            Dim y2 As Single = (Top) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub DrawBorderRight(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim scaledBorderWidth As Single = 1 * zoom
            Dim myPen As New Pen(Me.Color, scaledBorderWidth)

            ' The right edge lies at Left + Width, the same x as the left edge of a cell placed
            ' directly to its right.
            Dim x1 As Single = (Left + Width) * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = (Top) * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub DrawBorderBottom(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim scaledBorderWidth As Single = 1 * zoom
            Dim myPen As New Pen(Me.Color, scaledBorderWidth)

            ' The bottom edge lies at Top + Height, the same y as the top edge of a cell stacked
            ' directly below.
            Dim x1 As Single = (Left) * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = (Top + Height) * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub DrawBorderLeft(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim scaledBorderWidth As Single = 1 * zoom
            Dim myPen As New Pen(Me.Color, scaledBorderWidth)

            Dim x1 As Single = (Left) * zoom - offsetLeft
            Dim x2 As Single = (Left) * zoom - offsetLeft
            Dim y1 As Single = (Top) * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()
        End Sub

        '-----------------------------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy covers the value fields; the Font object is shared with the original
            ' rather than copied, and Text is an immutable String.
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' Build creates one Column per column and one Row per row of the values table.
    ''' </summary>
    Private myColumns As New MyCollections.TCollection(Of Column)
    Private myRows As New MyCollections.TCollection(Of Row)
    ''' <summary>
    ''' After Build this lists value cells row by row, so a cell's position is RowIndex * column
    ''' count + ColumnIndex, which is how ApplyValues addresses it.
    ''' </summary>
    Private myCells As New MyCollections.TCollection(Of Cell)
    ''' <summary>
    ''' The answer column holds one cell per row and sits right of the grid; the answer row holds
    ''' one cell per column and sits below it. Only their Cells are drawn; the Column and Row
    ''' objects themselves are never drawn as lines.
    ''' </summary>
    Private myAnswerColumn As New Column()
    Private myAnswerRow As New Row()
    ''' <summary>
    ''' The down diagonal cell sits below the answer column, level with the answer row; the up
    ''' diagonal cell sits above the answer column at the table's Top.
    ''' </summary>
    Private myDiagonalDownCell As New Cell()
    Private myDiagonalUpCell As New Cell()

    ''' <summary>
    ''' Digit count used to size every cell; it starts at 2 and ApplyValues replaces it only with a
    ''' length above 2.
    ''' </summary>
    Private m_maxTextLength As Integer = 2
    ''' <summary>
    ''' Set by Refresh and zero before it, so placing the table before Refresh puts all columns and
    ''' rows at one point.
    ''' </summary>
    Private m_cellWidth As Integer
    Private m_cellHeight As Integer
    ''' <summary>
    ''' Size of the value grid alone, without the answer strips; DrawBorder uses these for the
    ''' grid's right and bottom edges.
    ''' </summary>
    Private m_valuesHeight As Integer
    Private m_valuesWidth As Integer
    ''' <summary>
    ''' Top of the value grid, one cell height plus a quarter below Top to leave room for the up
    ''' diagonal cell; AdjustLocationTop shifts it along with everything else.
    ''' </summary>
    Private m_valuesTop As Integer

    '***************************************************************************************************************************************************
    '* Public Properties
    '***************************************************************************************************************************************************
    Public Property Visible As Boolean = True
    ''' <summary>
    ''' Refresh overwrites Width and Height from the cell size and the row and column counts.
    ''' </summary>
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    ''' <summary>
    ''' Text and cell-border color last passed to Refresh or ApplyFontColorChange.
    ''' </summary>
    Public Property MyColor As Color

    '***************************************************************************************************************************************************
    '* Public Functions
    '***************************************************************************************************************************************************
    '.Build(valuesTable As MultiplicationBoxValuesTable)
    '.Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    '.RefreshKeyColor(ByVal keyColor As Color)
    '.SetLocationLeft(ByVal left As Integer)
    '.SetLocationTop(ByVal top As Integer)
    '.AdjustLocationLeft(ByVal leftAdjustment As Integer)
    '.AdjustLocationTop(ByVal topAdjustment As Integer)
    '.ApplyFontColorChange(ByVal newColor As Color)
    '.Draw(ByVal canvas As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
    '      ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
    '.DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
    '.Clone() As Object Implements ICloneable.Clone

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Build(valuesTable As MultiplicationBoxValuesTable)
        ' Clearing first lets Build run again on another values table; the answer row and column
        ' are cleared further down, while the two diagonal cells are reused.
        myColumns.Clear()
        myRows.Clear()
        myCells.Clear()

        Dim myColumn As Column
        ' Rows and columns start empty; only their counts come from the values table here.
        For ci As Integer = 0 To valuesTable.Columns.Count - 1
            myColumn = New Column()
            myColumns.Add(myColumn)
        Next
        Dim myRow As Row
        For ri As Integer = 0 To valuesTable.Rows.Count - 1
            myRow = New Row()
            myRows.Add(myRow)
        Next

        Dim myCell As Cell
        ' Cells are made row by row, so myCells ends in row-major order: with 3 columns, row 1
        ' column 2 lands at 1 * 3 + 2 = 5. Each cell object is shared by its row, its column and
        ' myCells.
        For ri As Integer = 0 To myRows.Count - 1
            For ci As Integer = 0 To myColumns.Count - 1

                myCell = New Cell()
                myCell.RowIndex = ri
                myRows(ri).Cells.Add(myCell)
                myCell.ColumnIndex = ci
                myColumns(ci).Cells.Add(myCell)
                myCells.Add(myCell)
            Next
        Next

        ' One answer-row cell per column, with only ColumnIndex set.
        myAnswerRow.Cells.Clear()
        For ci As Integer = 0 To myColumns.Count - 1
            myCell = New Cell()
            myCell.ColumnIndex = ci
            myAnswerRow.Cells.Add(myCell)
        Next

        ' One answer-column cell per row, with only RowIndex set.
        myAnswerColumn.Cells.Clear()
        For ri As Integer = 0 To myRows.Count - 1
            myCell = New Cell()
            myCell.RowIndex = ri
            myAnswerColumn.Cells.Add(myCell)
        Next

        ' Values are applied last because ApplyValues indexes into the cells just built.
        ApplyValues(valuesTable)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub ApplyValues(valuesTable As MultiplicationBoxValuesTable)
        ' Starts at 0 and collects the longest text among the answer column, answer row and
        ' diagonal cells; value-cell text is not measured.
        Dim maxTextLength As Integer

        ' valuesCell.Index is used as a position in the row-major myCells list, so the values
        ' table must number its cells the same way and stay below rows times columns.
        For Each valuesCell As MultiplicationBoxValuesTable.Cell In valuesTable.Cells
            myCells(valuesCell.Index).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesCell.Value)
            myCells(valuesCell.Index).Answer = valuesCell.Answer
        Next

        ' Loop bounds come from the values table, so its answer column may have no more cells than
        ' there are rows here, and its answer row no more than there are columns.
        For i As Integer = 0 To valuesTable.AnswerColumn.Cells.Count - 1
            myAnswerColumn.Cells(i).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerColumn.Cells(i).Value)
            If myAnswerColumn.Cells(i).Text.Length > maxTextLength Then maxTextLength = myAnswerColumn.Cells(i).Text.Length
        Next
        For i As Integer = 0 To valuesTable.AnswerRow.Cells.Count - 1
            myAnswerRow.Cells(i).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerRow.Cells(i).Value)
            If myAnswerRow.Cells(i).Text.Length > maxTextLength Then maxTextLength = myAnswerRow.Cells(i).Text.Length
        Next

        myDiagonalDownCell.Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalDown.Value)
        If myDiagonalDownCell.Text.Length > maxTextLength Then maxTextLength = myDiagonalDownCell.Text.Length
        myDiagonalUpCell.Text = MyMath.Utilities.NumberToCurrentCultureFormat(valuesTable.AnswerDiagonalUp.Value)
        If myDiagonalUpCell.Text.Length > maxTextLength Then maxTextLength = myDiagonalUpCell.Text.Length

        ' A longest length of 2 or less leaves m_maxTextLength as it was; answers up to 144 give
        ' 3, so Refresh later sizes cells for the text 999.
        If maxTextLength > 2 Then m_maxTextLength = maxTextLength
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        MyColor = color

        ' Cell width comes from measuring m_maxTextLength nines, such as 999 for 3, with 8 units
        ' added to the measured width.
        Dim widestText As String = String.Empty
        For i As Integer = 0 To m_maxTextLength - 1
            widestText &= "9"
        Next
        m_cellWidth = CInt(StringUtilities.GetBufferedStringWidth(widestText, font)) + 8
        ' Height is 1.6 times the font's line height; a font height of 20 gives 32.
        m_cellHeight = CInt(font.Height * 1.6)

        m_valuesWidth = myColumns.Count * m_cellWidth
        m_valuesHeight = myRows.Count * m_cellHeight

        ' Two extra bands of 1.25 cell heights hold the up diagonal cell above the grid and the
        ' answer row below it, each with a quarter-cell gap; cellHeight 32 with 4 rows gives 128 +
        ' 40 + 40 = 208.
        Me.Height = m_valuesHeight + CInt(m_cellHeight * 1.25) + CInt(m_cellHeight * 1.25)
        ' One extra band of 1.25 cell widths on the right holds the answer column and the diagonal
        ' cells.
        Me.Width = m_valuesWidth + CInt(m_cellWidth * 1.25)

        ' Grid lines span the whole grid: each column line is rows times cell height long, and
        ' each row line is columns times cell width.
        For Each myColumn As Column In myColumns
            myColumn.Height = myRows.Count * m_cellHeight
        Next
        For Each myRow As Row In myRows
            myRow.Width = myColumns.Count * m_cellWidth
        Next
        ' Every cell gets the same size and font, so all boxes line up whatever their own text
        ' length.
        For Each myCell As Cell In myCells
            myCell.Width = m_cellWidth
            myCell.Height = m_cellHeight
            myCell.Refresh(font, color, keyColor)
        Next

        myAnswerColumn.Height = myRows.Count * m_cellHeight
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.Width = m_cellWidth
            myCell.Height = m_cellHeight
            myCell.Refresh(font, color, keyColor)
        Next
        myAnswerRow.Width = myColumns.Count * m_cellWidth
        For Each myCell As Cell In myAnswerRow.Cells
            myCell.Width = m_cellWidth
            myCell.Height = m_cellHeight
            myCell.Refresh(font, color, keyColor)
        Next

        myDiagonalDownCell.Width = m_cellWidth
        myDiagonalDownCell.Height = m_cellHeight
        myDiagonalDownCell.Refresh(font, color, keyColor)
        myDiagonalUpCell.Width = m_cellWidth
        myDiagonalUpCell.Height = m_cellHeight
        myDiagonalUpCell.Refresh(font, color, keyColor)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        ' Reaches every cell kind, although only value cells can be answers and so ever paint in
        ' the key color.
        For Each myCell As Cell In myCells
            myCell.RefreshKeyColor(keyColor)
        Next
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.RefreshKeyColor(keyColor)
        Next
        For Each myCell As Cell In myAnswerRow.Cells
            myCell.RefreshKeyColor(keyColor)
        Next

        myDiagonalDownCell.RefreshKeyColor(keyColor)
        myDiagonalUpCell.RefreshKeyColor(keyColor)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetLocationLeft(ByVal left As Integer)
        ' The table is placed 4 units right of the requested left, and every part is laid out from
        ' Me.Left, so that offset applies to all of them.
        Me.Left = left + 4
        Dim cellLeft As Integer

        cellLeft = Me.Left
        ' Every row starts at the table's left, while columns step right one cell width each;
        ' after the loop cellLeft is the grid's right edge, so Left 104 with width 40 and 3
        ' columns gives 224.
        For Each myRow As Row In myRows
            myRow.SetLocationLeft(cellLeft)
        Next
        For Each myColumn As Column In myColumns
            myColumn.SetLocationLeft(cellLeft)
            cellLeft += m_cellWidth
        Next

        For Each myCell As Cell In myAnswerColumn.Cells
            ' The answer column and both diagonal cells sit a quarter cell right of the grid: 224
            ' + CInt(40 * 0.25) = 234 in that example.
            myCell.SetLocationLeft(cellLeft + CInt(m_cellWidth * 0.25))
        Next
        myDiagonalDownCell.SetLocationLeft(cellLeft + CInt(m_cellWidth * 0.25))
        myDiagonalUpCell.SetLocationLeft(cellLeft + CInt(m_cellWidth * 0.25))

        ' Answer-row cells restart at the table's left and step like the columns, so each sits
        ' under its column.
        cellLeft = Me.Left
        For Each myCell As Cell In myAnswerRow.Cells
            myCell.SetLocationLeft(cellLeft)
            cellLeft += m_cellWidth
        Next

        ' Value cells copy their column's Left, which is why the columns are placed first.
        For Each myCell As Cell In myCells
            myCell.SetLocationLeft(myColumns(myCell.ColumnIndex).Left)
        Next
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top

        ' The grid begins one cell height plus a quarter below Top; Top 0 and cellHeight 32 give 0
        ' + 32 + 8 = 40, leaving the first band for the up diagonal cell placed at Top.
        m_valuesTop = Me.Top + (m_cellHeight + CInt(m_cellHeight * 0.25))
        myDiagonalUpCell.SetLocationTop(Me.Top)

        ' Answer-column cells stack down from the grid top, one per row, level with the rows.
        Dim cellTop As Integer = m_valuesTop
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.SetLocationTop(cellTop)
            cellTop += m_cellHeight
        Next

        cellTop = m_valuesTop
        ' Every column line starts at the grid top; cellTop is advanced only in the row loop
        ' below.
        For Each myColumn As Column In myColumns
            myColumn.SetLocationTop(cellTop)
        Next
        For Each myRow As Row In myRows
            myRow.SetLocationTop(cellTop)
            cellTop += m_cellHeight
        Next

        ' cellTop is now the grid's bottom edge, and the answer row and down diagonal cell sit a
        ' quarter cell below it: 40 + 4 * 32 + 8 = 176 in the example above.
        For Each myCell As Cell In myAnswerRow.Cells
            myCell.SetLocationTop(cellTop + CInt(m_cellHeight * 0.25))
        Next
        myDiagonalDownCell.SetLocationTop(cellTop + CInt(m_cellHeight * 0.25))

        ' Value cells copy their row's Top, which is why the rows are placed first.
        For Each myCell As Cell In myCells
            myCell.SetLocationTop(myRows(myCell.RowIndex).Top)
        Next
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifts every part by the same delta with no added offset and no use of cell sizes, so
        ' the layout is moved rather than recomputed.
        Me.Left += leftAdjustment

        For Each myRow As Row In myRows
            myRow.AdjustLocationLeft(leftAdjustment)
        Next
        For Each myColumn As Column In myColumns
            myColumn.AdjustLocationLeft(leftAdjustment)
        Next

        For Each myCell As Cell In myCells
            myCell.AdjustLocationLeft(leftAdjustment)
        Next

        For Each myCell As Cell In myAnswerRow.Cells
            myCell.AdjustLocationLeft(leftAdjustment)
        Next
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.AdjustLocationLeft(leftAdjustment)
        Next
        myDiagonalDownCell.AdjustLocationLeft(leftAdjustment)
        myDiagonalUpCell.AdjustLocationLeft(leftAdjustment)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        ' m_valuesTop moves too, because DrawBorder reads it directly rather than a row position.
        m_valuesTop += topAdjustment

        For Each myRow As Row In myRows
            myRow.AdjustLocationTop(topAdjustment)
        Next
        For Each myColumn As Column In myColumns
            myColumn.AdjustLocationTop(topAdjustment)
        Next

        For Each myCell As Cell In myCells
            myCell.AdjustLocationTop(topAdjustment)
        Next

        For Each myCell As Cell In myAnswerRow.Cells
            myCell.AdjustLocationTop(topAdjustment)
        Next
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.AdjustLocationTop(topAdjustment)
        Next
        myDiagonalDownCell.AdjustLocationTop(topAdjustment)
        myDiagonalUpCell.AdjustLocationTop(topAdjustment)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        ' Recolors text and cell borders only; key color, font and sizes stay, and the black lines
        ' drawn by columns, rows and DrawBorder are unaffected.
        Me.MyColor = newColor

        For Each myCell As Cell In myCells
            myCell.Color = newColor
        Next
        For Each myCell As Cell In myAnswerRow.Cells
            myCell.Color = newColor
        Next
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.Color = newColor
        Next

        myDiagonalDownCell.Color = newColor
        myDiagonalUpCell.Color = newColor
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
              ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' Painting order is value text, then grid lines over it, then answer strips and diagonal
        ' cells, then the outer right and bottom grid edges. Cells need a font from Refresh first.
        For Each myCell As Cell In myCells
            myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
        ' Columns draw each left edge and rows each top edge; the right and bottom edges come from
        ' DrawBorder at the end.
        For Each myColumn As Column In myColumns
            myColumn.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each myRow As Row In myRows
            myRow.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        ' Cells(0) needs at least one column. One left edge for the first cell, plus top, right
        ' and bottom for every cell, outlines the strip without drawing a shared edge twice, since
        ' each cell's right edge is the next cell's left.
        myAnswerRow.Cells(0).DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        For Each myCell As Cell In myAnswerRow.Cells
            myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            myCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
            myCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
            myCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        Next

        ' The same scheme runs vertically: one top edge for the first cell, then left, bottom and
        ' right for each, which needs at least one row.
        myAnswerColumn.Cells(0).DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)
        For Each myCell As Cell In myAnswerColumn.Cells
            myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            myCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
            myCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
            myCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        Next

        ' Each diagonal cell stands alone and so gets all four edges.
        myDiagonalDownCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        myDiagonalDownCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalDownCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)

        myDiagonalUpCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        myDiagonalUpCell.DrawBorderLeft(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderBottom(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderRight(graphics, offsetLeft, offsetTop, zoom)
        myDiagonalUpCell.DrawBorderTop(graphics, offsetLeft, offsetTop, zoom)

        DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim scaledBorderWidth As Single = 1 * zoom
        Dim myPen As New Pen(Color.Black, scaledBorderWidth)

        ' Right edge of the value grid at Left + m_valuesWidth, from m_valuesTop down by
        ' m_valuesHeight; Left 104, width 120, top 40 and height 128 at zoom 1 run from (224, 40)
        ' to (224, 168).
        Dim x1 As Single = (Left + m_valuesWidth) * zoom - offsetLeft
        Dim y1 As Single = m_valuesTop * zoom - offsetTop
        Dim x2 As Single = (Left + m_valuesWidth) * zoom - offsetLeft
        Dim y2 As Single = (m_valuesTop + m_valuesHeight) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        ' Bottom edge of the value grid from Left to the right edge; the left and top edges come
        ' from the first column and first row.
        x1 = (Left) * zoom - offsetLeft
        y1 = (m_valuesTop + m_valuesHeight) * zoom - offsetTop
        x2 = (Left + m_valuesWidth) * zoom - offsetLeft
        y2 = (m_valuesTop + m_valuesHeight) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        myPen.Dispose()
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------------------
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies sizes, positions and colors but shares every collection and part
        ' with the original, so each is replaced with a copy below.
        Dim newBox1 As MultiplicationBoxTable = CType(Me.MemberwiseClone(), MultiplicationBoxTable)

        Dim newColumns As New MyCollections.TCollection(Of Column)
        ' Each cloned column and row also gets its own cell copies, separate objects from the cell
        ' copies put into the new myCells, so in the clone a value cell is no longer one object
        ' shared by its row, its column and myCells.
        For Each oldColumn As Column In myColumns
            newColumns.Add(CType(oldColumn.Clone(), Column))
        Next
        newBox1.myColumns = newColumns

        Dim newRows As New MyCollections.TCollection(Of Row)
        For Each oldRow As Row In myRows
            newRows.Add(CType(oldRow.Clone(), Row))
        Next
        newBox1.myRows = newRows

        Dim newCells As New MyCollections.TCollection(Of Cell)
        For Each oldCell As Cell In myCells
            newCells.Add(CType(oldCell.Clone(), Cell))
        Next
        newBox1.myCells = newCells

        ' The answer column and answer row copy their cells through Column.Clone and Row.Clone.
        newBox1.myAnswerColumn = CType(myAnswerColumn.Clone(), Column)
        newBox1.myAnswerRow = CType(myAnswerRow.Clone(), Row)
        newBox1.myDiagonalDownCell = CType(myDiagonalDownCell.Clone(), Cell)
        newBox1.myDiagonalUpCell = CType(myDiagonalUpCell.Clone(), Cell)

        Return newBox1
    End Function
End Class
End Namespace
