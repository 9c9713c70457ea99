' Lays out and draws a grid of counting values, and produces those values. CountUpDownValueSet
' computes a run of Integers that steps up or down from a start value. It also carries the hints
' that decide which values are shown, and writes and reads those settings as XML. CountUpDownTable
' holds Column, Row and Cell objects that share the same Cell instances: a caller fills the cells
' with ApplyValues and ApplyHints, sizes them with Refresh, places them with SetLocationLeft and
' SetLocationTop, and then calls Draw. Refresh has to come before the location methods, because
' both of them divide the Width and Height that Refresh sets.
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MySystem
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Numeration
    ''' <summary>
    ''' Grid of equal square cells whose outer size is a whole number of cell sizes. Lines are drawn
    ''' per column (left edge) and per row (top edge), and DrawBorder closes the right and bottom
    ''' sides.
    ''' </summary>
    Public Class CountUpDownTable
        Implements ICloneable

        ''' <summary>
        ''' The three lists share the same Cell objects. Each cell sits in one row list, one column
        ''' list and the flat _cells list. _cells is in row-major order, so with 3 columns, index 4
        ''' is row 1, column 1.
        ''' </summary>
        Private _columns As New TCollection(Of Column)
        Private _rows As New TCollection(Of Row)
        Private _cells As New TCollection(Of Cell)

        ''' <summary>
        ''' True if this table should be drawn. False if not drawn.
        ''' </summary>
        Private _visible As Boolean = True
        ''' <summary>
        ''' Returns true if this table is visible. False if this table is not drawn.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        ''' <summary>
        ''' The pixel width of this table.
        ''' </summary>
        Private _width As Integer
        ''' <summary>
        ''' Returns the pixel width of this table.
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        ''' <summary>
        ''' Set by Refresh to the number of rows times the cell size. SetLocationTop divides it back
        ''' by the row count to step the rows down.
        ''' </summary>
        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        ''' <summary>
        ''' Screen position of the table. After SetLocationLeft it sits 4 pixels right of the value
        ''' passed in, and the rows and columns start from it.
        ''' </summary>
        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        ''' <summary>
        ''' Set by SetLocationTop with no margin, unlike Left. AdjustLocationTop moves it together
        ''' with every row, column and cell.
        ''' </summary>
        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        ''' <summary>
        ''' Stored by Refresh and ApplyFontColorChange. Drawing reads each cell's own Color rather
        ''' than this value.
        ''' </summary>
        Private _myColor As Color
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property


        ''' <summary>
        ''' Builds the table with the given number of columns and rows.
        ''' </summary>
        ''' <param name="numberOfColumns">The number of columns.</param>
        ''' <param name="numberOfRows">The number of rows.</param>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            ' Clearing all three lists first makes Build a full rebuild, so earlier text, Answer
            ' flags and layout are dropped. With zero columns or zero rows, no cells are made at
            ' all.
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()
            Dim i As Integer
            Dim c As Column
            Dim r As Row
            For i = 0 To numberOfColumns - 1
                c = New Column()
                _columns.Add(c)
            Next
            For i = 0 To numberOfRows - 1
                r = New Row()
                _rows.Add(r)
            Next
            Dim iR As Integer
            Dim iC As Integer
            Dim cell As Cell
            ' Cells are created row by row, which fixes the row-major order of _cells that
            ' ApplyValues depends on and that ApplyHints matches.
            For iR = 0 To _rows.Count - 1
                For iC = 0 To _columns.Count - 1
                    cell = New Cell()

                    'setting the cell's row index so that later you can set the cell's top
                    cell.RowIndex = iR
                    'adding the cell to the row's TList(Of Cell)
                    _rows(iR).Cells.Add(cell)

                    'setting the cell's column index so that later you can set the cell's left
                    cell.ColumnIndex = iC
                    'addiing the cell to the column's TList(Of Cell)
                    _columns(iC).Cells.Add(cell)
                    'adding the cell to table's TList(Of Cell)
                    _cells.Add(cell)
                Next iC
            Next iR
        End Sub

        ''' <summary>
        ''' Applies the given values to the cells of this table.
        ''' </summary>
        ''' <param name="values">The values to be filled in.</param>
        Public Sub ApplyValues(ByVal values As TCollection(Of Integer))
            ' Value i goes to _cells(i), so values fill the grid left to right, then top to
            ' bottom. Each filled cell is marked Answer, which hides its text unless the key is
            ' drawn, until ApplyHints changes it. An ArgumentOutOfRangeException raised while
            ' indexing is caught and that value is passed over. Cells beyond the number of values
            ' keep their old text.
            For i = 0 To values.Count - 1
                Try
                    _cells(i).Text = Utilities.NumberToCurrentCultureFormat(values(i))
                    _cells(i).Answer = True
                Catch ex As System.ArgumentOutOfRangeException

                End Try
            Next
        End Sub

        ''' <summary>
        ''' Applies the question properties to this table.
        ''' </summary>
        ''' <param name="font">The default font.</param>
        ''' <param name="color">The default color.</param>
        ''' <param name="keyColor">The default key color.</param>
        ''' <param name="cellSize">The cell size.</param>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            ' Both outer sizes are whole multiples of cellSize, so the integer division below
            ' gives back cellSize exactly: 3 columns at 40 give Width 120 and cellWidth 40. With
            ' no columns or rows, the division throws DivideByZeroException, which is caught and
            ' leaves that cell size at 0.
            MyColor = color
            Height = _rows.Count * cellSize
            Width = _columns.Count * cellSize
            Dim cellWidth As Integer
            Dim cellHeight As Integer
            Try
                cellWidth = Width \ _columns.Count
            Catch ex As System.DivideByZeroException

            End Try
            Try
                cellHeight = Height \ _rows.Count
            Catch ex As System.DivideByZeroException

            End Try

            'set the column's height
            For Each c As Column In _columns
                c.Height = Height
            Next
            'set the row's width
            For Each r As Row In _rows
                r.Width = Width
            Next
            'set the cell's width and height then refresh the cell's properties
            For Each ce As Cell In _cells
                ce.Width = cellWidth
                ce.Height = cellHeight
                ' Each cell gets its own copy of the font, so disposing or changing one cell's
                ' font does not reach the caller's font or the other cells. Draw needs this font,
                ' so Refresh must run before drawing.
                ce.Refresh(font.Clone, color, keyColor)
            Next
        End Sub


        ''' <summary>
        ''' Applies the given hints to the cells of this table. If a hint is not active, set the 
        ''' corresponding cell to be filled in by student.
        ''' </summary>
        ''' <param name="hints">The hints to be applied.</param>
        Public Sub ApplyHints(ByVal hints As Hints)
            Dim r As Integer
            Dim c As Integer
            Dim position As Integer
            ' Hints are matched row by row, in the same order as ApplyValues and the table cell
            ' list. With 2 rows and 3 columns, hint 3 goes to row 1 column 0, and that cell holds
            ' value index 3.
            For r = 0 To _rows.Count - 1
                For c = 0 To _columns.Count - 1
                    If hints.Items.Count > position Then ' hints can be less than the number of cells
                        ' An active hint makes the cell a given value, drawn in the normal color.
                        ' An inactive one makes it an answer, shown only when the key is drawn.
                        ' Cells past the end of the hint list keep the Answer flag that
                        ' ApplyValues gave them, which is True.
                        If hints.Items(position).Active Then
                            _rows(r).Cells(c).Answer = False
                        Else
                            _rows(r).Cells(c).Answer = True
                        End If
                    End If
                    ' position advances for every cell, including cells with no hint, so it always
                    ' equals r times the column count plus c.
                    position += 1
                Next c
            Next r
        End Sub

        ''' <summary>
        ''' Refreshes the key color of each cell in this table.
        ''' </summary>
        ''' <param name="keyColor">The new key color.</param>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            ' Only the key color changes; the font, text color and Answer flags set earlier stay
            ' as they are.
            For Each c As Cell In _cells
                c.RefreshKeyColor(keyColor)
            Next
        End Sub

        Public Sub SetLocationLeft(ByVal left As Integer)
            ' A fixed 4-pixel margin is added before anything is placed, so every row, column and
            ' cell ends up 4 pixels right of the requested left.
            Dim borderMarginWidth As Integer = 4
            Me.Left = left + borderMarginWidth
            For Each r As Row In _rows
                r.SetLocationLeft(Me.Left)
            Next

            ' Columns are stepped by Width divided by the column count, which equals the cell size
            ' from Refresh. With left 10, Width 120 and 3 columns, the columns start at 14, 54 and
            ' 94. If Width is still 0, all columns share one left. With no columns, the caught
            ' DivideByZeroException leaves the step at 0.
            Dim aLeft As Integer = Me.Left
            Dim aWidth As Integer
            Try
                aWidth = Width \ _columns.Count
            Catch ex As System.DivideByZeroException

            End Try
            For Each c As Column In _columns
                c.SetLocationLeft(aLeft)
                aLeft += aWidth
            Next
            ' Cells take the left of their own column through ColumnIndex, so this loop must
            ' follow the column loop. Cell.SetLocationLeft also centres the cell's picture using
            ' the cell Width set by Refresh.
            For Each ce As Cell In _cells
                ce.SetLocationLeft(_columns(ce.ColumnIndex).Left)
            Next
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            ' No margin is added here, unlike SetLocationLeft. All columns start at the table top,
            ' while the rows step down by the row height.
            Me.Top = top
            For Each c As Column In _columns
                c.SetLocationTop(Me.Top)
            Next

            ' With Height 80 and 2 rows, the rows start at top and at top plus 40. Zero rows
            ' leaves the step at 0 through the caught DivideByZeroException.
            Dim aTop As Integer = Me.Top
            Dim aHeight As Integer
            Try
                aHeight = Height \ _rows.Count
            Catch ex As System.DivideByZeroException

            End Try
            For Each r As Row In _rows
                r.SetLocationTop(aTop)
                aTop += aHeight
            Next
            ' Runs after the row loop so each cell reads the top its row has just been given.
            For Each ce As Cell In _cells
                ce.SetLocationTop(_rows(ce.RowIndex).Top)
            Next
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Shifting every part by the same amount keeps the relative layout from
            ' SetLocationLeft, so the table moves without recomputing the column steps.
            Left += leftAdjustment
            For Each r As Row In _rows
                r.AdjustLocationLeft(leftAdjustment)
            Next
            For Each c As Column In _columns
                c.AdjustLocationLeft(leftAdjustment)
            Next
            For Each ce As Cell In _cells
                ce.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            ' Works like AdjustLocationLeft on the vertical axis. Cells that have an image move
            ' their picture as well.
            Top += topAdjustment
            For Each r As Row In _rows
                r.AdjustLocationTop(topAdjustment)
            Next
            For Each c As Column In _columns
                c.AdjustLocationTop(topAdjustment)
            Next
            For Each ce As Cell In _cells
                ce.AdjustLocationTop(topAdjustment)
            Next
        End Sub


        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            ' Changes only the normal text color of every cell. Answer cells drawn with the key
            ' keep using KeyColor, so this change shows on given values only.
            MyColor = newColor
            For Each c As Cell In _cells
                c.Color = newColor
            Next
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' Lines are drawn first and cell text after, then the right and bottom border. Each
            ' column draws its left edge and each row its top edge, so DrawBorder is what closes
            ' the grid. Every position is multiplied by zoom before the offsets are subtracted.
            For Each c As Column In _columns
                c.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each r As Row In _rows
                r.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each ce As Cell In _cells
                ce.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Draws the borders of this CountUpDownTable instance.
        ''' </summary>
        ''' <param name="graphics">The graphics to be drawn onto.</param>
        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            ' A missing Graphics only skips the border here, whereas Cell.Draw throws
            ' ArgumentNullException for the same case.
            If graphics Is Nothing Then
                Exit Sub
            End If
            Dim borderWidth As Single = 1.0 * zoom
            Dim myPen As New Pen(Color.Black, borderWidth)

            'Draw right border
            Dim x1 As Single = (Left + Width) * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            ' The right edge is at Left plus Width in table units, scaled and then offset: Left
            ' 14, Width 120, zoom 2 and offsetLeft 10 give x = 134 * 2 - 10 = 258.
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            'Draw bottom border 
            x1 = Left * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = (Top + Height) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' Returns a clone of this CountUpDownTable instance.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' The table cell list is cloned, and the copied rows and columns are then given those
            ' same copied cells, so all three lists in the copy refer to the same cells, as after
            ' Build. The location methods work through _cells and the row and column
            ' positions, using the indexes kept in each cell.
            Dim c As CountUpDownTable = CType(MyBase.MemberwiseClone(), CountUpDownTable)
            Dim copiedColumns As New TCollection(Of Column)
            For Each co As Column In _columns
                copiedColumns.Add(CType(co.Clone(), Column))
            Next co
            c._columns = copiedColumns
            Dim copiedRows As New TCollection(Of Row)
            For Each r As Row In _rows
                copiedRows.Add(CType(r.Clone(), Row))
            Next r
            c._rows = copiedRows
            Dim copiedCells As New TCollection(Of Cell)
            For Each ce As Cell In _cells
                copiedCells.Add(CType(ce.Clone(), Cell))
            Next ce
            c._cells = copiedCells
            ' Row.Clone and Column.Clone each made their own cell copies. Those lists are replaced
            ' here, so the rows and columns hold only cells from copiedCells.
            For Each r As Row In copiedRows
                r.Cells = New TCollection(Of Cell)
            Next r
            For Each co As Column In copiedColumns
                co.Cells = New TCollection(Of Cell)
            Next co
            ' Cell.Clone carries RowIndex and ColumnIndex over, so each copied cell lands in the
            ' row and column at the same indexes. Walking copiedCells in row-major order rebuilds
            ' each row list in column order and each column list in row order.
            For Each ce As Cell In copiedCells
                copiedRows(ce.RowIndex).Cells.Add(ce)
                copiedColumns(ce.ColumnIndex).Cells.Add(ce)
            Next ce

            Return c
        End Function

        ''' <summary>
        ''' Vertical line of the grid. It draws only its left edge, from Top down by Height, which
        ''' Refresh sets to the full table height.
        ''' </summary>
        Friend Class Column
            Implements ICloneable
            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            ''' <summary>
            ''' Build fills this with the column's cells in row order. The table's Clone replaces it
            ''' with the shared copied cells.
            ''' </summary>
            Private _cells As New TCollection(Of Cell)
            ''' <summary>
            ''' Returns the collection of Cells for this Column.
            ''' </summary>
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
            ''' The pen width scales with zoom, so lines get thicker when zoomed in: zoom 1.5 gives
            ''' a 1.5-pixel line.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                Dim borderWidth As Single = 1.0 * zoom
                Dim myPen As New Pen(Color.Black, borderWidth)

                'Draw left border
                Dim x1 As Single = Left * zoom - offsetLeft
                Dim x2 As Single = Left * zoom - offsetLeft
                Dim y1 As Single = Top * zoom - offsetTop
                Dim y2 As Single = (Top + Height) * zoom - offsetTop
                graphics.DrawLine(myPen, x1, y1, x2, y2)

                myPen.Dispose()
            End Sub

            ''' <summary>
            ''' Returns a clone of this Column instance.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                ' MemberwiseClone copies the numeric fields but would share the cell list, so a
                ' new list of cloned cells is made. These cells are separate from any cells in a
                ' table's _cells.
                Dim col As Column = CType(MyBase.MemberwiseClone(), Column)
                Dim copiedCells As New TCollection(Of Cell)
                For Each cell As Cell In Cells
                    copiedCells.Add(CType(cell.Clone(), Cell))
                Next cell
                col.Cells = copiedCells
                Return col
            End Function

        End Class

        ''' <summary>
        ''' Horizontal line of the grid. It draws only its top edge, across Width, which Refresh
        ''' sets to the full table width.
        ''' </summary>
        Friend Class Row
            Implements ICloneable
            Private _width As Integer
            Public Property Width() As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            ''' <summary>
            ''' Build fills this with the row's cells in column order, so Cells(c) is the cell in
            ''' column c, as ApplyHints uses it.
            ''' </summary>
            Private _cells As New TCollection(Of Cell)
            ''' <summary>
            ''' Returns or sets the collection of Cells for this Row.
            ''' </summary>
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
                Dim borderWidth As Single = 1.0 * zoom
                Dim myPen As New Pen(Color.Black, borderWidth)

                'Draw top border
                Dim x1 As Single = Left * zoom - offsetLeft
                Dim x2 As Single = (Left + Width) * zoom - offsetLeft
                Dim y1 As Single = Top * zoom - offsetTop
                Dim y2 As Single = Top * zoom - offsetTop
                graphics.DrawLine(myPen, x1, y1, x2, y2)

                myPen.Dispose()
            End Sub

            ''' <summary>
            ''' Returns a clone of this Row instance.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                ' Copies the same way as Column.Clone: the row gets its own cloned cells, which
                ' the table's Clone then replaces with the shared copies.
                Dim r As Row = CType(MyBase.MemberwiseClone(), Row)
                Dim copiedCells As New TCollection(Of Cell)
                For Each cell As Cell In Cells
                    copiedCells.Add(CType(cell.Clone(), Cell))
                Next cell
                r.Cells = copiedCells
                Return r
            End Function

        End Class

        ''' <summary>
        ''' One grid square holding formatted text and an optional picture. Its Answer flag decides
        ''' whether Draw always shows the text or shows it only with the key.
        ''' </summary>
        Friend Class Cell
            Implements ICloneable


            ''' <summary>
            ''' Index into the table's _columns. Build sets it, and SetLocationLeft and Clone use it
            ''' to find this cell's column.
            ''' </summary>
            Private _columnIndex As Integer
            Public Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property

            ''' <summary>
            ''' Index into the table's _rows. Build sets it, and SetLocationTop and Clone use it to
            ''' find this cell's row.
            ''' </summary>
            Private _rowIndex As Integer
            Public Property RowIndex() As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property

            Private _width As Integer
            Public Property Width() As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property

            Private _height As Integer
            Public Property Height() As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

            Private _left As Integer
            Public Property Left() As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Private _top As Integer
            Public Property Top() As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            ''' <summary>
            ''' Starts empty, so a cell that ApplyValues never reached draws an empty string.
            ''' </summary>
            Private _text As String = String.Empty
            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            ''' <summary>
            ''' The XPicture instance associated with this cell.
            ''' </summary>
            Private _picture As New XPicture
            ''' <summary>
            ''' Returns or sets the XPicture instance associated with this cell.
            ''' </summary>
            Public Property Picture() As XPicture
                Get
                    Return _picture
                End Get
                Set(ByVal value As XPicture)
                    _picture = value
                End Set
            End Property

            ''' <summary>
            ''' Nothing until Refresh runs. Draw reads Font.Name, so drawing before Refresh ends in
            ''' the caught NullReferenceException, and the cell draws nothing.
            ''' </summary>
            Private _font As Font
            Public Property Font() As Font
                Get
                    Return _font
                End Get
                Set(ByVal value As Font)
                    _font = value
                End Set
            End Property

            Private _color As Color
            Public Property Color() As Color
                Get
                    Return _color
                End Get
                Set(ByVal value As Color)
                    _color = value
                End Set
            End Property

            Private _keyColor As Color
            Public Property KeyColor() As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As Color)
                    _keyColor = value
                End Set
            End Property

            ''' <summary>
            ''' True marks a value the student must find: Draw shows it only when drawKey is set,
            ''' and then in KeyColor. False marks a given value, drawn in Color.
            ''' </summary>
            Private _answer As Boolean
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
                ' The picture is centred in the cell by halving both widths with integer division.
                ' A cell Left of 14, Width of 40 and picture Width of 20 give a picture Left of 14
                ' + 20 - 10 = 24. This needs Width from Refresh to be set first.
                If Picture.Image IsNot Nothing Then
                    Picture.Left = Me.Left + Me.Width \ 2 - Picture.Width \ 2
                End If
            End Sub

            Public Sub SetLocationTop(ByVal top As Integer)
                ' Vertical centring works the same way, using the two heights.
                Me.Top = top
                If Picture.Image IsNot Nothing Then
                    Picture.Top = Me.Top + Me.Height \ 2 - Picture.Height \ 2
                End If
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment
                If Picture.Image IsNot Nothing Then
                    Picture.Left += leftAdjustment
                End If
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment
                If Picture.Image IsNot Nothing Then
                    Picture.Top += topAdjustment
                End If
            End Sub

            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                ' The font reference is stored, not copied. The table's Refresh passes a fresh
                ' clone for each cell.
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If
                Try
                    ' A new font at Size times zoom is built on every draw so the text scales with
                    ' the lines: a 12-point font at zoom 2 draws at 24 points. The brushes, font
                    ' and cloned format are disposed at the end of a successful draw.
                    Dim cellFont As New Font(Font.Name, Font.Size * zoom, Font.Style)
                    Dim black As New SolidBrush(Color)
                    Dim keyBrush As New SolidBrush(KeyColor)
                    Dim myRect As RectangleF
                    Dim aLeft As Single = Left * zoom - offsetLeft
                    Dim aTop As Single = Top * zoom - offsetTop
                    Dim aWidth As Single = Width * zoom
                    Dim aHeight As Single = Height * zoom
                    myRect = New RectangleF(aLeft, _
                                            aTop, _
                                            aWidth, _
                                            aHeight)
                    ' The caller's StringFormat is cloned before centring, so its own alignment is
                    ' left unchanged.
                    Dim sFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
                    sFormat.Alignment = StringAlignment.Center
                    sFormat.LineAlignment = StringAlignment.Center

                    ' Answer cells with drawKey False draw no text, leaving the square blank for
                    ' the student. The picture below is drawn in either case.
                    If Answer Then
                        If drawKey Then
                            graphics.DrawString(Text, _
                                                    cellFont, _
                                                    keyBrush, _
                                                    myRect, _
                                                    sFormat)
                        End If
                    Else
                        graphics.DrawString(Text, _
                                            cellFont, _
                                            black, _
                                            myRect, _
                                            sFormat)
                    End If

                    If Picture.Image IsNot Nothing Then
                        Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                    End If
                    If black IsNot Nothing Then
                        black.Dispose()
                    End If
                    If keyBrush IsNot Nothing Then
                        keyBrush.Dispose()
                    End If
                    If cellFont IsNot Nothing Then
                        cellFont.Dispose()
                    End If
                    sFormat.Dispose()
                Catch ex As NullReferenceException
                    ' do nothing
                End Try
            End Sub

            ''' <summary>
            ''' Returns a clone of this Cell instance.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                'Deep copy this instance.
                Dim cell As Cell = CType(MyBase.MemberwiseClone(), Cell)
                'Clone reference Types here
                cell.Picture = CType(Picture.Clone(), XPicture)
                ' Only Picture is cloned. Font is shared with the original through
                ' MemberwiseClone, and Text, colors, indexes and sizes carry over as they are.
                Return cell
            End Function

        End Class

    End Class

    ''' <summary>
    ''' Settings for one counting sequence: start, step, count and direction, plus hints that choose
    ''' which values are shown. CalculateSolution turns the settings into Values and CountTo.
    ''' </summary>
    Public Class CountUpDownValueSet
        Implements ICloneable

        Private _numberOfCounts As Integer
        Public Property NumberOfCounts() As Integer
            Get
                Return _numberOfCounts
            End Get
            Set(ByVal value As Integer)
                _numberOfCounts = value
            End Set
        End Property

        ''' <summary>
        ''' The step added or subtracted on each count. Zero repeats CountFrom, and a negative step
        ''' runs the sequence against its Direction.
        ''' </summary>
        Private _countBy As Integer
        Public Property CountBy() As Integer
            Get
                Return _countBy
            End Get
            Set(ByVal value As Integer)
                _countBy = value
            End Set
        End Property

        Private _countFrom As Integer
        Public Property CountFrom() As Integer
            Get
                Return _countFrom
            End Get
            Set(ByVal value As Integer)
                _countFrom = value
            End Set
        End Property

        ''' <summary>
        ''' Set only by CalculateSolution, to the last value made. WriteXml does not write it.
        ''' </summary>
        Private _countTo As Integer
        Public Property CountTo() As Integer
            Get
                Return _countTo
            End Get
            Set(ByVal value As Integer)
                _countTo = value
            End Set
        End Property

        ''' <summary>
        ''' The property is ReadOnly, so the list itself is fixed and only its contents change.
        ''' Clone sets the field directly for the copy.
        ''' </summary>
        Private _values As New TCollection(Of Integer)
        Public ReadOnly Property Values() As TCollection(Of Integer)
            Get
                Return _values
            End Get
        End Property

        ''' <summary>
        ''' Compared with CountingPatternsDirectionEnumeration values in CalculateSolution, and
        ''' written to XML as a number.
        ''' </summary>
        Private _direction As Integer
        Public Property Direction() As Integer
            Get
                Return _direction
            End Get
            Set(ByVal value As Integer)
                _direction = value
            End Set
        End Property
        ''' <summary>
        ''' WriteXml and ReadXml write and read this as one Boolean per hint. Clone gives the copy
        ''' its own Hints.
        ''' </summary>
        Private _hints As New Hints
        Public Property Hints() As Hints
            Get
                Return _hints
            End Get
            Set(ByVal value As Hints)
                _hints = value
            End Set
        End Property
        Public Sub CalculateSolution()
            ' Values is cleared first so each call replaces the previous sequence. CountFrom 5,
            ' CountBy 3 and NumberOfCounts 4 give 5, 8, 11, 14 when ascending and 5, 2, -1, -4
            ' when descending.
            Values.Clear()

            Dim newValue As Integer
            ' A Direction that is neither Ascend nor Descend leaves Values empty.
            Select Case Direction
                Case CountingPatternsDirectionEnumeration.Ascend
                    For i As Integer = 0 To NumberOfCounts - 1
                        If i = 0 Then
                            newValue = CountFrom
                        Else
                            newValue += CountBy
                        End If

                        Values.Add(newValue)
                    Next

                Case CountingPatternsDirectionEnumeration.Descend
                    For i As Integer = 0 To NumberOfCounts - 1
                        If i = 0 Then
                            newValue = CountFrom
                        Else
                            newValue -= CountBy
                        End If

                        Values.Add(newValue)
                    Next
            End Select

            ' CountTo takes the last value generated. With NumberOfCounts of 0 or less, or an
            ' unmatched Direction, no value is made and CountTo becomes 0.
            CountTo = newValue
        End Sub

        Public Sub SetHints(ByVal hints As HintsEnumeration)
            ' The hint count comes from NumberOfCounts, not from Values, so this can run before
            ' CalculateSolution.
            Me.Hints.GetRandomCountingHints(NumberOfCounts, hints)
        End Sub

        ''' <summary>
        ''' Serializes the value set using the given XmlTextWriter.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to use in serialization.</param>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Return Nothing
            End If
            ' Attributes are written in a fixed order because ReadXml reads them by position, not
            ' by name; changing the order here means changing ReadXml the same way. Integers and
            ' Booleans become text through implicit conversion, so a hint is written as True or
            ' False.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("countBy", CountBy)
            writer.WriteAttributeString("startAt", CountFrom)
            writer.WriteAttributeString("numberOfCounts", NumberOfCounts)
            writer.WriteAttributeString("direction", Direction)

            writer.WriteStartElement("hints")
            For Each hint As Hint In Me.Hints.Items()
                writer.WriteElementString("hint", hint.Active)
            Next
            writer.WriteEndElement() 'hints

            ' Closes valueSet. CountTo and Values are not stored; CalculateSolution can rebuild
            ' them from the four attributes.
            writer.WriteEndElement()

            ' Returns the writer passed in. A null writer gives Nothing without anything being
            ' written.
            Return writer
        End Function

        ''' <summary>
        ''' Loads the value set from the given iterator.
        ''' </summary>
        ''' <param name="iterator">The xpath iterator that is at the specified value set.</param>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If


            ' Attributes are taken by position (countBy, then startAt, numberOfCounts and
            ' direction), matching WriteXml's order; their names are not checked. CInt throws on
            ' text that is not a number.
            iterator.Current.MoveToFirstAttribute()
            CountBy = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            CountFrom = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            NumberOfCounts = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Direction = CInt(iterator.Current.Value)

            ' MoveToParent brings the navigator back from the last attribute to the element. The
            ' iterator is then advanced one node, and that node's element children are read as
            ' hints, so the iterator must yield the hints element right after the value set.
            iterator.Current.MoveToParent()
            iterator.MoveNext()

            ' Old hints are dropped even when no child elements are found, which leaves an empty
            ' list.
            Me.Hints.Items.Clear()

            Dim subIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If subIterator.Count > 0 Then
                While subIterator.MoveNext()
                    Dim hint As New Hint()
                    ' Each hint element's text goes through CBool, so the True and False written
                    ' by WriteXml read back as they were. Text that CBool cannot convert throws.
                    hint.Active = CBool(subIterator.Current.Value)
                    Me.Hints.Items.Add(hint)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Returns a clone of this CountUpDownValueSet instance.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim cuvs As CountUpDownValueSet = CType(MyBase.MemberwiseClone(), CountUpDownValueSet)
            ' Hints and the values list are cloned so the copy can be changed or recalculated
            ' without touching the original. _values is set through the field because Values is
            ' ReadOnly.
            cuvs.Hints = CType(Me.Hints.Clone(), Hints)
            cuvs._values = CType(_values.Clone(), TCollection(Of Integer))
            Return cuvs
        End Function
    End Class

End Namespace
