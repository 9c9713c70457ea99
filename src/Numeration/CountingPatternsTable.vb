' Lays out and draws a grid of numbered cells with GDI+, drawing grid lines, cell text and
' optional centred pictures. Build must run first. It creates the columns, rows and cells, and
' each cell object is held at once by its row, its column and the flat cell list, so a change made
' through one is seen by all three. Refresh then fixes sizes, and SetLocationLeft and
' SetLocationTop place everything from those sizes. ApplyValues and the hint methods set each
' cell's Answer flag, which Draw uses to pick how the text is shown. Clone rebuilds the same
' three-way sharing in the copy.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MySystem
Imports System.Drawing

Namespace Numeration
Public Class CountingPatternsTable
    Implements ICloneable

    ''' <summary>
    ''' Indexed by position; Column i is _columns(i), and each cell's ColumnIndex points back here.
    ''' </summary>
    Private _columns As New TCollection(Of Column)
    Private _rows As New TCollection(Of Row)
    ''' <summary>
    ''' Filled row by row in Build, so the cell at row r and column c sits at r * column count + c;
    ''' with 3 columns, row 1 column 2 is _cells(5).
    ''' </summary>
    Private _cells As New TCollection(Of Cell)
    Private _visible As Boolean = True
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    Private _myColor As Color

    Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    ''' <summary>
    ''' Clears any earlier grid first, so calling it again gives a fresh set of cell objects. A
    ''' count of zero or less leaves that collection empty and creates no cells.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        _columns.Clear()
        _rows.Clear()
        _cells.Clear()
        For index As Integer = 0 To numberOfColumns - 1
            Dim myColumn As New Column
            _columns.Add(myColumn)
        Next
        For index As Integer = 0 To numberOfRows - 1
            Dim myRow As New Row
            _rows.Add(myRow)
        Next
        Dim rowIndex, columnIndex As Integer

        For rowIndex = 0 To _rows.Count - 1
            For columnIndex = 0 To _columns.Count - 1
                Dim myCell As New Cell
                ' The stored row and column indexes are how the location passes and Clone find a
                ' cell's row and column again.
                myCell.RowIndex = rowIndex
                ' Each row receives its cells in column order, so a row's Cells(c) is the cell in
                ' column c, which the hint methods depend on.
                _rows(rowIndex).Cells.Add(myCell)
                myCell.ColumnIndex = columnIndex
                _columns(columnIndex).Cells.Add(myCell)
                _cells.Add(myCell)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Values go onto cells in _cells order, which is row-major. Each cell that gets a value is
    ''' marked as an answer, so its text is drawn only when the key is shown. Cells past the end of
    ''' values keep their text and flag.
    ''' </summary>
    Public Sub ApplyValues(ByVal values As TCollection(Of Integer))
        For cellIndex As Integer = 0 To values.Count - 1
            If cellIndex < values.Count Then
                _cells(cellIndex).Text = Utilities.NumberToCurrentCultureFormat(values(cellIndex))
                _cells(cellIndex).Answer = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sizes come only from the cell count times cellSize, so columnWidth and rowHeight equal
    ''' cellSize whenever there are rows and columns. For example, 4 columns at cellSize 30 give
    ''' Width 120 and columnWidth 120 \ 4 = 30. No positions are set here, so SetLocationLeft and
    ''' SetLocationTop must follow before drawing.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        MyColor = color
        Height = _rows.Count * cellSize
        Width = _columns.Count * cellSize
        Dim columnWidth As Integer
        ' With no columns the integer division throws, and the catch leaves columnWidth at 0. The
        ' same happens for rows below.
        Try
            columnWidth = Width \ _columns.Count
        Catch ex As DivideByZeroException
        End Try
        Dim rowHeight As Integer
        Try
            rowHeight = Height \ _rows.Count
        Catch ex As DivideByZeroException
        End Try
        For Each myColumn As Column In _columns
            myColumn.Height = Height
        Next
        For Each myRow As Row In _rows
            myRow.Width = Width
        Next
        For Each myCell As Cell In _cells
            myCell.Width = columnWidth
            myCell.Height = rowHeight
            myCell.Refresh(font, color, keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Hints are walked column by column, so hint k maps to column k \ row count and row k Mod row
    ''' count. This is not the row-major order of _cells. With 2 rows and 3 columns, hint 1 is row 1
    ''' column 0, while _cells(1) is row 0 column 1.
    ''' </summary>
    Public Sub ApplyHints(ByVal hints As Hints)
        Dim cellIndex As Integer
        Dim rowIndex, columnIndex As Integer
        For columnIndex = 0 To _columns.Count - 1
            For rowIndex = 0 To _rows.Count - 1
                ' Cells with no matching hint item keep their current flag.
                If hints.Items.Count > cellIndex Then
                    ' An active hint turns the answer flag off, so that cell's text is drawn in
                    ' the normal colour whether or not the key is shown. An inactive hint hides it
                    ' again.
                    If hints.Items(cellIndex).Active Then
                        _rows(rowIndex).Cells(columnIndex).Answer = False
                    Else
                        _rows(rowIndex).Cells(columnIndex).Answer = True
                    End If
                End If
                cellIndex += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Uses the same column-by-column mapping and flag rule as ApplyHints, step for step.
    ''' </summary>
    Public Sub ApplyCountingHints(ByVal hints As Hints)
        Dim cellIndex As Integer
        Dim rowIndex, columnIndex As Integer
        For columnIndex = 0 To _columns.Count - 1
            For rowIndex = 0 To _rows.Count - 1
                If hints.Items.Count > cellIndex Then
                    If hints.Items(cellIndex).Active Then
                        _rows(rowIndex).Cells(columnIndex).Answer = False
                    Else
                        _rows(rowIndex).Cells(columnIndex).Answer = True
                    End If
                End If
                cellIndex += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Changes only the key colour of every cell. Font and normal colour stay as Refresh left them.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each myCell As Cell In _cells
            myCell.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Relies on Width from Refresh. The table is shifted right by a fixed padding of 4, and every
    ''' row starts at that padded edge. For example, left 10 and columnWidth 30 give table Left 14
    ''' and columns at 14, 44 and 74.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Dim columnWidth As Integer
        Const padding As Integer = 4
        Me.Left = left + padding
        For Each myRow As Row In _rows
            myRow.SetLocationLeft(Me.Left)
        Next
        Dim cellLeft As Integer = Me.Left
        Try
            columnWidth = Me.Width \ _columns.Count
        Catch ex As DivideByZeroException
        End Try
        For Each myColumn As Column In _columns
            myColumn.SetLocationLeft(cellLeft)
            cellLeft += columnWidth
        Next
        ' Columns must already be placed, because each cell copies its column's Left.
        ' Cell.SetLocationLeft also recentres any picture using the cell Width set in Refresh.
        For Each myCell As Cell In _cells
            myCell.SetLocationLeft(_columns(myCell.ColumnIndex).Left)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors SetLocationLeft, but it adds no padding. Rows are stacked downward by rowHeight from
    ''' Top, and every column starts at Top.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        For Each myColumn As Column In _columns
            myColumn.SetLocationTop(Me.Top)
        Next
        Dim cellTop As Integer = Me.Top
        Dim rowHeight As Integer
        Try
            rowHeight = Me.Height \ _rows.Count
        Catch ex As DivideByZeroException
        End Try
        For Each myRow As Row In _rows
            myRow.SetLocationTop(cellTop)
            cellTop += rowHeight
        Next
        ' Rows are placed first so each cell can take its row's Top.
        For Each myCell As Cell In _cells
            myCell.SetLocationTop(_rows(myCell.RowIndex).Top)
        Next
    End Sub

    ''' <summary>
    ''' Moves the table, rows, columns and cells, plus any cell pictures, by the same amount without
    ''' recomputing sizes. Their relative layout is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
        For Each myRow As Row In _rows
            myRow.AdjustLocationLeft(leftAdjustment)
        Next
        For Each myColumn As Column In _columns
            myColumn.AdjustLocationLeft(leftAdjustment)
        Next
        For Each myCell As Cell In _cells
            myCell.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        For Each myRow As Row In _rows
            myRow.AdjustLocationTop(topAdjustment)
        Next
        For Each myColumn As Column In _columns
            myColumn.AdjustLocationTop(topAdjustment)
        Next
        For Each myCell As Cell In _cells
            myCell.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Only the normal text colour changes. Font and key colour are left as they were.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        MyColor = newColor
        For Each myCell As Cell In _cells
            myCell.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Column lines mark left edges and row lines mark top edges, so the right and bottom edges of
    ''' the grid come only from DrawBorder at the end. Every coordinate is mapped as value * zoom -
    ''' offset.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        For Each myColumn As Column In _columns
            myColumn.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each myRow As Row In _rows
            myRow.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each myCell As Cell In _cells
            myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        ' Unlike the rest of Draw, this method returns quietly when there is no graphics object.
        If graphics Is Nothing Then Return
        Const baseThickness As Single = 1
        Dim thickness As Single = baseThickness * zoom
        Dim myPen As New Pen(Color.Black, thickness)
        Dim x1, x2, y1, y2 As Single
        ' The first line is the vertical right edge. With Left 14, Width 120, zoom 2 and
        ' offsetLeft 0, it falls at x = 268.
        x1 = (Left + Width) * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = Top * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        ' The second line is the horizontal bottom edge, running across the full table width.
        x1 = Left * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = (Top + Height) * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        myPen.Dispose()
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone leaves the copy pointing at this table's collections, so all three are
        ' replaced below.
        Dim myCountingPatternsTable As CountingPatternsTable = CType(MemberwiseClone(), CountingPatternsTable)
        Dim columns As New TCollection(Of Column)
        For Each myColumn As Column In _columns
            columns.Add(CType(myColumn.Clone, Column))
        Next
        myCountingPatternsTable._columns = columns
        Dim myRows As New TCollection(Of Row)
        For Each myRow As Row In _rows
            myRows.Add(CType(myRow.Clone, Row))
        Next
        myCountingPatternsTable._rows = myRows
        Dim myCells As New TCollection(Of Cell)
        ' Row.Clone and Column.Clone copy their cells independently. Those copies are discarded so
        ' that the shared cells added next are the only ones left.
        For Each myRow As Row In myRows
            myRow.Cells.Clear()
        Next
        For Each myColumn As Column In columns
            myColumn.Cells.Clear()
        Next
        ' Each copied cell is shared by its copied row, its copied column and the copied _cells.
        For Each myCell As Cell In _cells
            Dim cellCopy As Cell = CType(myCell.Clone, Cell)
            myCells.Add(cellCopy)
            ' Finding the copied row and column by the cell's stored indexes works because Build
            ' made those indexes equal to positions. Walking _cells row by row re-adds each row's
            ' cells in column order.
            myRows(cellCopy.RowIndex).Cells.Add(cellCopy)
            columns(cellCopy.ColumnIndex).Cells.Add(cellCopy)
        Next
        myCountingPatternsTable._cells = myCells
        Return myCountingPatternsTable
    End Function

    ''' <summary>
    ''' Draws one vertical grid line at its Left edge, from Top down by Height. Its Cells list holds
    ''' the same cell objects as the table's list.
    ''' </summary>
    Friend Class Column
        Implements ICloneable

        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _cells As New TCollection(Of Cell)

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                _cells = value
            End Set
        End Property

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        ''' <summary>
        ''' The pen width grows with zoom, so lines keep their proportion when zoomed. The pen is
        ''' disposed after the single line is drawn.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            Const baseThickness As Single = 1
            Dim thickness As Single = baseThickness * zoom
            Dim myPen As New Pen(Color.Black, thickness)
            Dim x1, x2, y1, y2 As Single
            x1 = Left * zoom - offsetLeft
            x2 = Left * zoom - offsetLeft
            y1 = Top * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' Cells are copied independently, so the copy's cells are not the objects in any table
        ''' list. CountingPatternsTable.Clone replaces them with shared copies.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myColumn As Column = CType(MemberwiseClone(), Column)
            Dim cells As New TCollection(Of Cell)
            For Each myCell As Cell In Me.Cells
                cells.Add(CType(myCell.Clone, Cell))
            Next
            myColumn.Cells = cells
            Return myColumn
        End Function
    End Class

    ''' <summary>
    ''' Draws one horizontal grid line at its Top edge, from Left across by Width. Its Cells are
    ''' ordered by column index.
    ''' </summary>
    Friend Class Row
        Implements ICloneable

        Private _width As Integer
        Private _left As Integer
        Private _top As Integer
        Private _cells As New TCollection(Of Cell)

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                _cells = value
            End Set
        End Property

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            Const baseThickness As Single = 1
            Dim thickness As Single = baseThickness * zoom
            Dim myPen As New Pen(Color.Black, thickness)
            Dim x1, x2, y1, y2 As Single
            x1 = Left * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = Top * zoom - offsetTop
            y2 = Top * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' Like Column.Clone, this gives the copy its own separate cell objects.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myRow As Row = CType(MemberwiseClone(), Row)
            Dim cells As New TCollection(Of Cell)
            For Each myCell As Cell In Me.Cells
                cells.Add(CType(myCell.Clone, Cell))
            Next
            myRow.Cells = cells
            Return myRow
        End Function
    End Class

    ''' <summary>
    ''' Holds one grid cell's bounds, text, colours and answer flag, plus a picture that is only
    ''' moved or drawn once it has an Image.
    ''' </summary>
    Friend Class Cell
        Implements ICloneable

        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _text As String = String.Empty
        Private _picture As New XPicture
        Private _font As Font
        Private _color As Color
        Private _keyColor As Color
        Private _answer As Boolean

        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(ByVal value As Integer)
                _columnIndex = value
            End Set
        End Property

        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        Public Property Picture() As XPicture
            Get
                Return _picture
            End Get
            Set(ByVal value As XPicture)
                _picture = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
                _keyColor = value
            End Set
        End Property

        Public Property Answer() As Boolean
            Get
                Return _answer
            End Get
            Set(ByVal value As Boolean)
                _answer = value
            End Set
        End Property

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            ' Centres the picture horizontally with integer halves. For example, cell Left 14 with
            ' Width 30 and a picture of width 20 gives 14 + 15 - 10 = 19.
            If Picture.Image IsNot Nothing Then Picture.Left = Me.Left + Me.Width \ 2 - Picture.Width \ 2
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ' Uses the same centring rule vertically, based on the cell Height.
            If Picture.Image IsNot Nothing Then Picture.Top = Me.Top + Me.Height \ 2 - Picture.Height \ 2
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            If Picture.Image IsNot Nothing Then Picture.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            If Picture.Image IsNot Nothing Then Picture.Top += topAdjustment
        End Sub

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' Font must already be set, normally by Refresh, because a scaled copy is built from its
        ''' name, size and style. An answer cell draws its text in the key colour only when drawKey
        ''' is True. Any other cell always draws its text in the normal colour.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim brush As New SolidBrush(Color)
            Dim keyBrush As New SolidBrush(KeyColor)
            ' The font size is multiplied by zoom so the text scales with the grid lines. For
            ' example, size 12 at zoom 1.5 gives 18.
            Dim myFont As New Font(Font.Name, Font.Size * zoom, Font.Style)
            Dim rectangle As RectangleF
            Dim x, y, width, height As Single
            x = Left * zoom - offsetLeft
            y = Top * zoom - offsetTop
            width = Me.Width * zoom
            height = Me.Height * zoom
            rectangle = New RectangleF(x, y, width, height)
            ' The caller's format is cloned so that forcing centre alignment here does not change
            ' the caller's object.
            Dim stringFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
            stringFormat.Alignment = StringAlignment.Center
            stringFormat.LineAlignment = StringAlignment.Center
            If Answer Then
                If drawKey Then graphics.DrawString(Text, myFont, keyBrush, rectangle, stringFormat)
            Else
                graphics.DrawString(Text, myFont, brush, rectangle, stringFormat)
            End If
            If Picture.Image IsNot Nothing Then Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
            ' Brushes, the scaled font and the cloned format are created on every call, so they
            ' are disposed here after the text and picture are drawn.
            brush.Dispose()
            keyBrush.Dispose()
            myFont.Dispose()
            stringFormat.Dispose()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The copy shares the original's Font and Text through the shallow copy. Only the
            ' picture gets its own clone, so moving the copy's picture does not move the
            ' original's.
            Dim myCell As Cell = CType(MemberwiseClone(), Cell)
            myCell.Picture = CType(Me.Picture.Clone, XPicture)
            Return myCell
        End Function

    End Class

End Class
End Namespace
