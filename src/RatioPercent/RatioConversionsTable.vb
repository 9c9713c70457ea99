' Lays out and paints a grid table. Its first row holds the headings Ratio, Fraction, Percent and
' Decimal, and each later row holds one RatioValue; cells flagged as answers are drawn only when a
' key is requested. Build creates the columns, rows and cells and links every Cell object into its
' row, its column and the table's flat cell list. ApplyItems then fills their text and answer
' flags. Refresh sizes everything from a font and a total width, and SetLocationLeft and
' SetLocationTop then place the grid in logical units; both read the sizes Refresh sets, so that
' order matters. Draw turns logical positions into screen coordinates by multiplying by zoom and
' subtracting the offsets, and Clone copies the whole structure with its own columns, rows and
' cells.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace RatioPercent

    ''' <summary>
    ''' Keeps the grid's own bounds next to its parts: Left, Top, Width and Height describe the
    ''' whole table, and DrawBorder uses them for the right and bottom edges.
    ''' </summary>
    Public Class RatioConversionsTable
        Implements ICloneable
        '[Properties]
#Region "Properties"
        'Private Variables
        Private _columns As New TCollection(Of Column)
        ''' <summary>
        ''' After Build, _columns, _rows and _cells share the same Cell instances: each cell appears
        ''' once in _cells, once in its row's Cells and once in its column's Cells. Layout and
        ''' drawing walk _cells so that each cell is touched exactly once.
        ''' </summary>
        Private _rows As New TCollection(Of Row)
        Private _cells As New TCollection(Of Cell)
        Private _visible As Boolean = True
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        ''' <summary>
        ''' Records the last text color passed to Refresh or ApplyFontColorChange; cells keep their
        ''' own copy in Cell.Color.
        ''' </summary>
        Private _myColor As Color

        'Mutator Methods
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Public Property Left As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property MyColor As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

#End Region

        '[Constructor]
#Region "Constructor"
        Public Sub New()

        End Sub
#End Region

        '[Methods]
#Region "Methods"
#Region "Build Methods"
        ''' <summary>
        ''' Discards any previous grid and rebuilds it empty. Each cell gets its RowIndex and
        ''' ColumnIndex here, and Refresh and the location methods use those indexes to find the
        ''' cell's column width, column left and row top. For 5 columns and 3 rows it makes 15
        ''' cells; with zero columns or rows the cell loops do nothing and the table has no cells.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()

            For i As Integer = 0 To numberOfColumns - 1
                'Create new column object
                Dim newColumn As New Column
                'Add column to columns collection
                _columns.Add(newColumn)
            Next

            For i As Integer = 0 To numberOfRows - 1
                'Create new row object
                Dim newRow As New Row
                'Add row to rows collection
                _rows.Add(newRow)
            Next

            Dim rowIndex As Integer
            Dim colIndex As Integer
            For rowIndex = 0 To _rows.Count - 1
                For colIndex = 0 To _columns.Count - 1
                    'Create new cell object
                    Dim newCell As New Cell

                    'Assign the cells rowIndex to equal the current rowIndex
                    newCell.RowIndex = rowIndex
                    'add the cell to the current row's Cells collection
                    _rows.Item(rowIndex).Cells.Add(newCell)

                    'Assign the cells colIndex to equal the current colIndex
                    newCell.ColumnIndex = colIndex
                    'add the cell to the current column's Cells collection
                    _columns.Item(colIndex).Cells.Add(newCell)

                    'add the cell to the tables main Cells collection
                    _cells.Add(newCell)
                Next
            Next

        End Sub

        ''' <summary>
        ''' Row 0 is reserved for headings, so entry n of ratioValues goes into row n + 1, and cells
        ''' 0 to 4 of each row are addressed directly. The table must therefore have been built with
        ''' at least five columns and one more row than ratioValues holds. Cell 0 of row 0 keeps its
        ''' text. The Hidden flags become each cell's Answer, which decides in Cell.Draw whether the
        ''' value shows only with the key.
        ''' </summary>
        Public Sub ApplyItems(ByVal ratioValues As TCollection(Of RatioValue))
            _rows(0).Cells(1).Text = "Ratio"
            _rows(0).Cells(2).Text = "Fraction"
            _rows(0).Cells(3).Text = "Percent"
            _rows(0).Cells(4).Text = "Decimal"

            ' With two entries, ratioValues(0) fills row 1 and ratioValues(1) fills row 2; any
            ' rows beyond that keep whatever text they already had.
            For rowIndex As Integer = 0 To ratioValues.Count - 1
                For colIndex As Integer = 0 To 4
                    Select Case colIndex
                        Case 0
                            ' The index column gets no Answer flag, so it always draws in the
                            ' normal text color.
                            _rows(rowIndex + 1).Cells(colIndex).Text = ratioValues(rowIndex).IndexValue
                        Case 1
                            _rows(rowIndex + 1).Cells(colIndex).Text = ratioValues(rowIndex).RatioValue
                            _rows(rowIndex + 1).Cells(colIndex).Answer = ratioValues(rowIndex).RatioHidden
                        Case 2
                            _rows(rowIndex + 1).Cells(colIndex).Text = ratioValues(rowIndex).FractionValue
                            _rows(rowIndex + 1).Cells(colIndex).Answer = ratioValues(rowIndex).FractionHidden
                        Case 3
                            _rows(rowIndex + 1).Cells(colIndex).Text = ratioValues(rowIndex).PercentValue
                            _rows(rowIndex + 1).Cells(colIndex).Answer = ratioValues(rowIndex).PercentHidden
                        Case 4
                            _rows(rowIndex + 1).Cells(colIndex).Text = ratioValues(rowIndex).DecimalValue
                            _rows(rowIndex + 1).Cells(colIndex).Answer = ratioValues(rowIndex).DecimalHidden
                    End Select
                Next
            Next

        End Sub


#End Region

#Region "Refresh Methods"
        ''' <summary>
        ''' Sets every size in the grid from the font and the requested total width, then pushes the
        ''' font and both colors into each cell. It must run before SetLocationLeft and
        ''' SetLocationTop, which read the column widths, table height and cell sizes it sets.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal tableWidth As Integer)
            'set color first
            Me.MyColor = color

            Me.Width = tableWidth
            ' For tableWidth 500: 500 \ 5 = 100, and 100 × 0.6 gives 60 for the first column.
            Dim columnWidth0 As Integer = CInt((Me.Width \ 5) * 0.6) 'First col is 60% of a fifth of the table width
            'Other columns' widths divide remainder of table width accordingly
            Dim columnWidthR As Integer
            Try
                ' The remaining columns share what is left, rounded down: (500 - 60) \ 4 = 110, so
                ' the total is 60 + 4 × 110 = 500. With 503 the first column is still 60 and 443 \
                ' 4 is still 110, which leaves 3 units unused. The divisor is always four,
                ' matching the five columns ApplyItems fills.
                columnWidthR = (Me.Width - columnWidth0) \ 4
            Catch ex As DivideByZeroException
            End Try

            ' The first estimate allows 2.4 font sizes per row, rounded by CInt: 6 rows at size 11
            ' give 6 × 26.4 = 158.4, so 158.
            Me.Height = CInt(_rows.Count * (font.Size * 2.4))
            Dim rowHeight As Integer
            Try
                ' Integer division gives a whole row height, 158 \ 6 = 26, and the next line trims
                ' the height to 6 × 26 = 156. That makes it an exact multiple, so SetLocationTop's
                ' own division yields the same step. With no rows the division throws, is caught,
                ' and rowHeight stays 0.
                rowHeight = Me.Height \ _rows.Count
            Catch ex As DivideByZeroException
            End Try
            'Set Properties according to Font
            Me.Height = _rows.Count * rowHeight

            ' _columns(0) is read unconditionally, so the table needs at least one column at this
            ' point.
            _columns(0).Width = columnWidth0
            For i As Integer = 1 To _columns.Count - 1
                _columns(i).Width = columnWidthR
            Next

            'Must loop through columns first to set cell and row widths correctly

            For Each _column In _columns
                ' Every column spans the full table height, so its edge line runs from the top of
                ' the grid to the bottom.
                _column.Height = Me.Height
            Next

            For Each _row In _rows
                _row.Width = Me.Width
            Next

            ' Besides its size, each cell receives the font and both colors here; Cell.Draw needs
            ' the font, so a cell that was never refreshed cannot be drawn.
            For Each _cell In _cells
                _cell.Width = _columns(_cell.ColumnIndex).Width
                _cell.Height = rowHeight
                _cell.Refresh(font, color, keyColor)
            Next


        End Sub

        ''' <summary>
        ''' Changes only the key color, leaving sizes, font and text colors as Refresh set them.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each _cell In _cells
                _cell.RefreshKeyColor(keyColor)
            Next
        End Sub
#End Region

#Region "Set Location Methods"
        ''' <summary>
        ''' Places the grid horizontally, four units right of the requested left, using the column
        ''' widths from Refresh. For left = 10 and widths 60 and 110, Me.Left becomes 14, column 0
        ''' starts at 14, column 1 at 74 and column 2 at 184.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim colOffsetWidth As Integer = 4
            Me.Left = left + colOffsetWidth

            For Each _row In _rows
                _row.SetLocationLeft(Me.Left)
            Next

            Dim leftIncrease As Integer = Me.Left
            For Each _column In _columns
                _column.SetLocationLeft(leftIncrease)
                leftIncrease += _column.Width
            Next

            ' Cells are placed after the columns so they copy the column lefts just computed;
            ' Cell.SetLocationLeft also recentres any picture using the cell width.
            For Each _cell In _cells
                _cell.SetLocationLeft(_columns(_cell.ColumnIndex).Left)
            Next
        End Sub

        ''' <summary>
        ''' Stacks the rows downward from top in steps of Height \ row count, which Refresh made
        ''' exact, and then gives each cell its row's top. If Refresh has not run, Height and the
        ''' step are 0, and every row lands at the same top.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            For Each _column In _columns
                _column.SetLocationTop(Me.Top)
            Next

            Dim topIncrease As Integer = Me.Top
            Dim rowheight As Integer
            ' With no rows the division throws and is caught, leaving the step at 0; there are
            ' then no rows or cells to place.
            Try
                rowheight = Me.Height \ _rows.Count
            Catch ex As DivideByZeroException
            End Try
            ' With top = 20 and a row height of 26, rows start at 20, 46, 72 and so on.
            For Each _row In _rows
                _row.SetLocationTop(topIncrease)
                topIncrease += rowheight
            Next
            For Each _cell In _cells
                _cell.SetLocationTop(_rows.Item(_cell.RowIndex).Top)
            Next
        End Sub

        ''' <summary>
        ''' Shifts the already placed grid by a delta without recomputing the layout. Cells are
        ''' moved only through _cells; the same Cell objects are also held in each row's and
        ''' column's Cells, so moving them there as well would shift them twice.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each _row In _rows
                _row.AdjustLocationLeft(leftAdjustment)
            Next
            For Each _column In _columns
                _column.AdjustLocationLeft(leftAdjustment)
            Next
            For Each _cell In _cells
                _cell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving the table, its rows, its columns and
        ''' its cells by the same amount.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            For Each _row In _rows
                _row.AdjustLocationTop(topAdjustment)
            Next
            For Each _column In _columns
                _column.AdjustLocationTop(topAdjustment)
            Next
            For Each _cell In _cells
                _cell.AdjustLocationTop(topAdjustment)
            Next
        End Sub
#End Region

#Region "Formatting Methods"
        ''' <summary>
        ''' Recolors the text of every cell but not its KeyColor, so answer cells drawn with the key
        ''' keep their key color.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            Me.MyColor = newColor
            For Each _cell In _cells
                _cell.Color = newColor
            Next
        End Sub

#End Region

#Region "Draw Method"
        ''' <summary>
        ''' Paints in three passes. Each column draws only its left edge and each row only its top
        ''' edge; cells then draw their text and pictures over those lines, and DrawBorder adds the
        ''' right and bottom edges that no column or row draws. Offsets are subtracted after
        ''' scaling, so offsetLeft and offsetTop are in zoomed units.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, _
                        ByVal offsetLeft As Integer, _
                        ByVal offsetTop As Integer, _
                        ByVal zoom As Single, _
                        ByVal myStringFormat As StringFormat, _
                        ByVal drawKey As Boolean, _
                        ByVal toPrinter As Boolean)

            'Draw all gridlines
            For Each _column In _columns
                _column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each _row In _rows
                _row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each _cell In _cells
                _cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Closes the grid using the table's own bounds. For Left 14, Width 500 and zoom 2 with no
        ''' offset, the right edge sits at x = (14 + 500) × 2 = 1028.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            ' The pen width scales with zoom, so at zoom 2 lines are 2 units wide and keep their
            ' thickness relative to the grid.
            Dim myPen As Pen = New Pen(Color.Black, 1 * zoom)
            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single

            'Draw table right-hand side border
            x1 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            y1 = (Me.Top * zoom) - offsetTop
            y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            'Draw table bottom border
            x1 = (Me.Left * zoom) - offsetLeft
            x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            y1 = ((Me.Top + Me.Height) * zoom) - offsetTop
            y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            'Dispose of the pen
            myPen.Dispose()
        End Sub
#End Region

#Region "Clone Method"
        ''' <summary>
        ''' Starts from a memberwise copy, whose collection fields still point at this table's
        ''' lists, then replaces each field with a new collection of cloned items. Each list clones
        ''' its items separately, so in the copy a row's cell and the matching entry in _cells are
        ''' distinct objects, unlike after Build.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim table As RatioConversionsTable = DirectCast(MyBase.MemberwiseClone(), RatioConversionsTable)

            Dim _columnCollection As New TCollection(Of Column)
            For Each _column In _columns
                _columnCollection.Add(DirectCast(_column.Clone(), Column))
            Next
            table._columns = _columnCollection

            Dim _rowCollection As New TCollection(Of Row)
            For Each _row In _rows
                _rowCollection.Add(DirectCast(_row.Clone(), Row))
            Next
            table._rows = _rowCollection

            Dim _cellCollection As New TCollection(Of Cell)
            For Each _cell In _cells
                _cellCollection.Add(DirectCast(_cell.Clone(), Cell))
            Next
            table._cells = _cellCollection

            Return table
        End Function
#End Region

#End Region

        'Internal Classes 
#Region "Column Class"
        ''' <summary>
        ''' Holds one column's logical bounds and its list of cells. The table sets its Left as the
        ''' running sum of earlier widths, and the column draws only its own left edge, from Top
        ''' down to Top + Height.
        ''' </summary>
        Private Class Column
            Implements ICloneable
            '[Properties]
#Region "Properties"
            'Private Variables
            Private _width As Integer
            Private _height As Integer
            Private _left As Integer
            Private _top As Integer
            Private _cells As New TCollection(Of Cell)

            'Mutator Methods
            Public Property Width As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property

            Public Property Height As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

            Public Property Left As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Public Property Top As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            Public Property Cells As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

#End Region

            '[Methods]
#Region "Methods"
#Region "Set Location Methods"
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
#End Region

#Region "Draw Method"
            Public Sub Draw(ByVal graphics As Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                Dim myPen As Pen = New Pen(Color.Black, 1 * zoom)
                Dim x1 As Single
                Dim x2 As Single
                Dim y1 As Single
                Dim y2 As Single

                ' A column at Left 74, Top 20 and Height 156, with zoom 1 and no offset, draws a
                ' vertical line from (74, 20) to (74, 176).
                x1 = (Me.Left * zoom) - offsetLeft
                x2 = (Me.Left * zoom) - offsetLeft
                y1 = (Me.Top * zoom) - offsetTop
                y2 = ((Me.Top + Me.Height) * zoom) - offsetTop

                'Draw This Column's Left Border
                graphics.DrawLine(myPen, x1, y1, x2, y2)

                'Dispose of the pen
                myPen.Dispose()
            End Sub
#End Region

#Region "Clone Method"
            ''' <summary>
            ''' Gives the copy its own list of cloned cells instead of the list reference
            ''' MemberwiseClone leaves shared.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim clonedColumn As Column = DirectCast(MyBase.MemberwiseClone(), Column)

                Dim _cellCollection As New TCollection(Of Cell)
                For Each _cell In Cells
                    _cellCollection.Add(DirectCast(_cell.Clone(), Cell))
                Next
                clonedColumn.Cells = _cellCollection

                Return clonedColumn
            End Function
#End Region

#End Region

        End Class
#End Region

#Region "Row Class"
        ''' <summary>
        ''' Holds one row's logical position and width. It has no height because the table spaces
        ''' rows by a common row height, and it draws only its top edge.
        ''' </summary>
        Private Class Row
            Implements ICloneable
            '[Properties]
#Region "Properties"
            'Private Variables
            Private _width As Integer
            Private _left As Integer
            Private _top As Integer
            Private _cells As New TCollection(Of Cell)

            'Mutator Methods
            Public Property Width As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property

            Public Property Left As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Public Property Top As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            Public Property Cells As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property
#End Region

            '[Methods]
#Region "Methods"
#Region "Set Location Methods"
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
#End Region

#Region "Draw Method"
            Public Sub Draw(ByVal graphics As Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                Dim myPen As Pen = New Pen(Color.Black, 1 * zoom)

                Dim x1 As Single
                Dim x2 As Single
                Dim y1 As Single
                Dim y2 As Single

                x1 = (Me.Left * zoom) - offsetLeft
                x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
                ' Both y values are equal, which gives a horizontal line across the full row width
                ' at this row's top.
                y1 = ((Me.Top * zoom) - offsetTop)
                y2 = ((Me.Top * zoom) - offsetTop)

                'Draw This Row's Top Border
                graphics.DrawLine(myPen, x1, y1, x2, y2)

                'Dispose of the pen
                myPen.Dispose()
            End Sub
#End Region

#Region "Clone Method"
            ''' <summary>
            ''' As with Column.Clone, the copy gets its own list of cloned cells.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim clonedRow As Row = DirectCast(MyBase.MemberwiseClone(), Row)

                Dim _cellCollection As New TCollection(Of Cell)
                For Each _cell In Cells
                    _cellCollection.Add(DirectCast(_cell.Clone(), Cell))
                Next
                clonedRow.Cells = _cellCollection

                Return clonedRow
            End Function
#End Region

#End Region

        End Class
#End Region

#Region "Cell Class"
        ''' <summary>
        ''' Holds the text, optional picture and drawing settings for one grid position. RowIndex
        ''' and ColumnIndex tie it to the row and column whose sizes and positions the table copies
        ''' into it.
        ''' </summary>
        Private Class Cell
            Implements ICloneable
            '[Properties]
#Region "Properties"
            'Private Variables
            Private _columnIndex As Integer
            Private _rowIndex As Integer
            Private _width As Integer
            Private _height As Integer
            Private _left As Integer
            Private _top As Integer
            Private _text As String = String.Empty
            ''' <summary>
            ''' _picture starts as a new XPicture rather than Nothing; the cell methods decide
            ''' whether there is a picture by checking its Image.
            ''' </summary>
            Private _picture As New XPicture
            Private _font As Font
            Private _color As Color
            Private _keyColor As Color
            ''' <summary>
            ''' Marks a cell whose text is drawn only when the key is shown, and then in KeyColor.
            ''' </summary>
            Private _answer As Boolean

            'Mutator Methods
            Public Property ColumnIndex As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property

            Public Property RowIndex As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property

            Public Property Width As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property

            Public Property Height As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

            Public Property Left As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Public Property Top As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            Public Property Text As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            Public Property Picture As XPicture
                Get
                    Return _picture
                End Get
                Set(ByVal value As XPicture)
                    _picture = value
                End Set
            End Property

            Public Property Font As Font
                Get
                    Return _font
                End Get
                Set(ByVal value As Font)
                    _font = value
                End Set
            End Property

            Public Property Color As Color
                Get
                    Return _color
                End Get
                Set(ByVal value As Color)
                    _color = value
                End Set
            End Property

            Public Property KeyColor As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As Color)
                    _keyColor = value
                End Set
            End Property

            Public Property Answer As Boolean
                Get
                    Return _answer
                End Get
                Set(ByVal value As Boolean)
                    _answer = value
                End Set
            End Property

#End Region

            '[Methods]

#Region "Methods"
#Region "Set Location Methods"
            ''' <summary>
            ''' Centres any picture horizontally in the cell. With Left 74, Width 110 and a picture
            ''' 30 wide, the picture's left is 74 + 55 - 15 = 114. Width must already be set, which
            ''' is why the table calls this after Refresh.
            ''' </summary>
            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left

                If Picture.Image IsNot Nothing Then
                    'move picture if there is one, centered
                    Picture.Left = Me.Left + (Me.Width \ 2) - (Picture.Width \ 2)
                End If
            End Sub

            ''' <summary>
            ''' Same centring vertically, using the cell Height set by Refresh.
            ''' </summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top

                If Picture.Image IsNot Nothing Then
                    'move picture if there is one, centered
                    Picture.Top = Me.Top + (Me.Height \ 2) - (Picture.Height \ 2)
                End If
            End Sub

            ''' <summary>
            ''' Moves the picture by the same delta rather than recentring it, so it keeps its
            ''' offset inside the cell.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment

                If Picture.Image IsNot Nothing Then
                    'move picture if there is one
                    Picture.Left += leftAdjustment
                End If
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment

                If Picture.Image IsNot Nothing Then
                    'move picture if there is one
                    Picture.Top += topAdjustment
                End If
            End Sub
#End Region

            ''' <summary>
            ''' Called from the table's Refresh; Draw reads Font, so it cannot run before Font is
            ''' set here.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

#Region "Draw Method"
            ''' <summary>
            ''' Draws the text centred in the cell's zoomed rectangle, then any picture. Answer
            ''' cells appear only when drawKey is true and then use KeyColor; all other cells use
            ''' Color.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single, _
                            ByVal myStringFormat As StringFormat, _
                            ByVal drawKey As Boolean, _
                            ByVal toPrinter As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                Dim myBrush As New SolidBrush(Me.Color)
                Dim keyBrush As New SolidBrush(Me.KeyColor)
                ' Scales the font by zoom so text grows with the grid; size 10 at zoom 1.5 draws
                ' at 15.
                Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                Dim rect As RectangleF
                Dim rectLeft As Single = (Me.Left * zoom) - offsetLeft
                Dim rectTop As Single = (Me.Top * zoom) - offsetTop
                Dim rectWidth As Single = (Me.Width * zoom)
                Dim rectHeight As Single = (Me.Height * zoom)

                rect = New RectangleF(rectLeft, rectTop, rectWidth, rectHeight)
                ' Works on a copy of the caller's StringFormat, so setting the centred alignment
                ' does not change the object passed in.
                Dim sf As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

                If Me.Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, myFont, keyBrush, rect, sf)
                    End If
                Else
                    graphics.DrawString(Me.Text, myFont, myBrush, rect, sf)
                End If

                ' The picture is drawn after the text, so it appears on top where they overlap.
                If Picture.Image IsNot Nothing Then
                    Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                End If

                'Dispose of the brushes and fonts
                myBrush.Dispose()
                keyBrush.Dispose()
                myFont.Dispose()
                sf.Dispose()
            End Sub
#End Region

#Region "Clone Method"
            ''' <summary>
            ''' Replaces the picture reference left by MemberwiseClone with the object
            ''' Picture.Clone() returns; Font and the other fields are copied as they stand.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim clonedCell As Cell = DirectCast(MyBase.MemberwiseClone(), Cell)
                clonedCell.Picture = DirectCast(Picture.Clone(), XPicture)
                Return clonedCell
            End Function
#End Region

#End Region
        End Class
#End Region
    End Class

End Namespace
