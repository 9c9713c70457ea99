Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Puzzles

#Region " SudokuTable "
	''' <summary>
	''' A fixed nine-by-nine grid. Build creates it, Refresh sizes it, SetLocationLeft and
	''' SetLocationTop place it, and Draw renders it.
	''' </summary>
	Public Class SudokuTable
		Implements ICloneable
		Implements IDisposable

#Region " Private Variables "
		Private _columns As New TCollection(Of Column)
		Private _rows As New TCollection(Of Row)
		Private _cells As New TCollection(Of Cell)
		Private _visible As Boolean = True
		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer
		Private _myColor As Color
#End Region

#Region " Properties "
		Public Property Visible() As Boolean
			Get
				Return _visible
			End Get
			Set(ByVal value As Boolean)
				_visible = value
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

		Public Property MyColor() As Color
			Get
				Return _myColor
			End Get
			Set(ByVal value As Color)
				_myColor = value
			End Set
		End Property
#End Region

		''' <summary>
		''' Clears and recreates all rows, columns and cells, so earlier text and answer flags are
		''' lost.
		''' </summary>
		Public Sub Build()
			Dim rowCount As Integer = 9
			Dim columnCount As Integer = 9

			'Initialize the Table
			_columns.Clear()
			_rows.Clear()
			_cells.Clear()

			'Create the Columns
			Dim i As Integer
			Dim column As Column
			For i = 0 To columnCount - 1
				column = New Column
				column.Index = i
				_columns.Add(column)
			Next

			'Create the Rows
			Dim row As Row
			For i = 0 To rowCount - 1
				row = New Row
				row.Index = i
				_rows.Add(row)
			Next

			'Build Out the Cells
			Dim c As Integer, r As Integer
			Dim cell As Cell
			' The outer loop runs over columns, so _cells index = column * 9 + row. ApplyItems
			' depends on this order. Each cell is one shared instance held by its row, its column
			' and _cells.
			For c = 0 To _columns.Count - 1
				For r = 0 To _rows.Count - 1
					cell = New Cell
					cell.RowIndex = r
					_rows(r).Cells.Add(cell)
					cell.ColumnIndex = c
					_columns(c).Cells.Add(cell)
					_cells.Add(cell)
				Next
			Next
		End Sub

		''' <summary>
		''' Must run after Build and before positioning or drawing. Example: cellSize 30 gives a
		''' table of 270 by 270 and cells of 30 by 30.
		''' </summary>
		Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

			MyColor = color
			Height = _rows.Count * cellSize
			Width = _columns.Count * cellSize
			Dim cellWidth As Integer, cellHeight As Integer
			' The division throws only when there are no columns, meaning Build has not run. The
			' width then stays 0.
			Try
				cellWidth = Me.Width \ _columns.Count
			Catch ex As DivideByZeroException

			End Try
			Try
				cellHeight = Me.Height \ _rows.Count
			Catch ex As DivideByZeroException

			End Try

			' Each column line spans the full table height, and each row line the full width.
			For Each mColumn As Column In _columns
				mColumn.Height = Height
			Next

			For Each mRow As Row In _rows
				mRow.Width = Width
			Next

			For Each mCell As Cell In _cells
				mCell.Width = cellWidth
				mCell.Height = cellHeight
				mCell.Refresh(font, color, keyColor)
			Next
		End Sub

		''' <summary>
		''' Items map to _cells by position, and Build adds cells column by column, so gameData must
		''' be in column-major order: item 10 lands in column 1, row 1 (10 = 1 * 9 + 1). With fewer
		''' than 81 items, the remaining cells keep their earlier text and answer flag.
		''' </summary>
		Friend Sub ApplyItems(ByVal gameData As TCollection(Of SudokuDataItem))
			For i As Integer = 0 To gameData.Count - 1
				_cells(i).Text = gameData(i).Value
				_cells(i).Answer = gameData(i).IsAnswer
			Next
		End Sub

		Public Sub RefreshKeyColor(ByVal keyColor As Color)
			For Each mCell As Cell In _cells
				mCell.RefreshKeyColor(keyColor)
			Next
		End Sub

		''' <summary>
		''' Width must already be set by Refresh. Otherwise the per-column step is 0 and all columns
		''' stack at the same left.
		''' </summary>
		Public Sub SetLocationLeft(ByVal left As Integer)

			'insert an offset so that the visual appearance 
			'is correct (borders appear the same width)
			Const offset As Integer = 4
			' Only the left position gets this offset, and SetLocationTop has none. Example: left
			' 100 with 30-unit cells places the columns at 104, 134, 164 and so on.
			left += offset
			'set location of the parent table
			Me.Left = left

			'set location of the child row lines
			For Each row As Row In _rows
				row.SetLocationLeft(Me.Left)
			Next


			'set location of the child column lines
			Dim myLeft As Integer = Me.Left
			Dim oneCellWidth As Integer
			Try
				oneCellWidth = Me.Width \ _columns.Count
			Catch ex As DivideByZeroException

			End Try
			For Each column As Column In _columns
				column.SetLocationLeft(myLeft)
				myLeft += oneCellWidth
			Next

			'set location of this table's child Cells
			For Each cell As Cell In _cells
				' Columns are placed in the loop above, so that loop must run first. This lookup
				' relies on each column's Index matching its position in _columns.
				cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
			Next
		End Sub

		Public Sub SetLocationTop(ByVal top As Integer)
			Me.Top = top

			'set location of the child column lines
			For Each column As Column In _columns
				column.SetLocationTop(Me.Top)
			Next


			'set location of the child row lines
			Dim myTop As Integer = Me.Top
			Dim oneCellHeight As Integer
			Try
				oneCellHeight = Me.Height \ _rows.Count
			Catch ex As DivideByZeroException

			End Try
			For Each row As Row In _rows
				row.SetLocationTop(myTop)
				myTop += oneCellHeight
			Next

			'set location of this table's child Cells
			For Each cell As Cell In _cells
				' Rows must be placed before this loop. RowIndex must match the row's position in
				' _rows.
				cell.SetLocationTop(_rows(cell.RowIndex).Top)
			Next
		End Sub

		''' <summary>
		''' Shifts every stored position by the delta. The cell width is not needed here, unlike
		''' SetLocationLeft.
		''' </summary>
		Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			Left += leftAdjustment
			'row border pass
			For Each row As Row In _rows
				row.AdjustLocationLeft(leftAdjustment)
			Next

			'Column border pass
			For Each column As Column In _columns
				column.AdjustLocationLeft(leftAdjustment)
			Next

			'Cell pass
			For Each cell As Cell In _cells
				cell.AdjustLocationLeft(leftAdjustment)
			Next
		End Sub

		Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			Top += topAdjustment
			'row border pass
			For Each row As Row In _rows
				row.AdjustLocationTop(topAdjustment)
			Next

			'Column border pass
			For Each column As Column In _columns
				column.AdjustLocationTop(topAdjustment)
			Next

			'Cell pass
			For Each cell As Cell In _cells
				cell.AdjustLocationTop(topAdjustment)
			Next
		End Sub

		''' <summary>
		''' Only the text color changes here. The key color is changed through RefreshKeyColor.
		''' </summary>
		Public Sub ApplyFontColorChange(ByVal newColor As Color)
			MyColor = newColor

			For Each cell As Cell In _cells
				cell.Color = newColor
			Next
		End Sub


		''' <summary>
		''' Cells are drawn first, then vertical lines, then horizontal lines, then the outer edge.
		''' Each later step paints over the earlier ones.
		''' </summary>
		Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
			'draw all of the cells
			For Each cell As Cell In _cells
				cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
			Next

			'now add the borders; draw the vertical lines first so that
			'they are on the bottom of the drawing order, than draw the
			'horizontal lines on top of the vertical lines
			For Each column As Column In _columns
				'draw the vertical border
				column.Draw(graphics, offsetLeft, offsetTop, zoom)
			Next

			'draw the horizontal lines last
			For Each row As Row In _rows
				row.Draw(graphics, offsetLeft, offsetTop, zoom)
			Next

			DrawBorder(graphics, offsetLeft, offsetTop, zoom)
		End Sub

		''' <summary>
		''' Only the right and bottom edges are drawn here. The left and top edges are the thick
		''' index-0 column and row lines.
		''' </summary>
		Public Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

			If (graphics Is Nothing) Then
				Throw New ArgumentNullException(NameOf(graphics))
			End If

			'the width based on zoom level
			Dim zoomWidth As Single = 3 * zoom

			Dim borderPen As New Drawing.Pen(Color.Black, zoomWidth)
			'Right Line
			Dim left As Single = ((Me.Left + Me.Width) * zoom) - offsetLeft
			Dim right As Single = ((Me.Left + Me.Width)) * zoom - offsetLeft
			' The 1.5 overhang is half the 3-unit pen width, so the line's ends reach past the row
			' lines' ends and close the corners.
			Dim top As Single = ((Me.Top - 1.5) * zoom) - offsetTop
			Dim bottom As Single = ((Me.Top + Me.Height) + 1.5) * zoom - offsetTop
			graphics.DrawLine(borderPen, left, top, right, bottom)
			'Bottom Line
			left = (Me.Left) * zoom - offsetLeft
			right = ((Me.Left + Me.Width)) * zoom - offsetLeft
			top = ((Me.Top + Me.Height)) * zoom - offsetTop
			bottom = ((Me.Top + Me.Height) * zoom - offsetTop)
			graphics.DrawLine(borderPen, left, top, right, bottom)

			borderPen.Dispose()
		End Sub

#Region " ICloneable Interface "
		Public Function Clone() As Object Implements ICloneable.Clone
			' Each collection is copied on its own. In the copy, the cells in a row's or column's
			' Cells are separate objects from those in _cells. Layout and drawing read only
			' _cells.
			Dim cloned As SudokuTable = DirectCast(MemberwiseClone(), SudokuTable)

			'clone the column collection
			Dim columns As New TCollection(Of Column)
			For Each column As Column In _columns
				columns.Add(DirectCast(column.Clone(), Column))
			Next
			cloned._columns = columns

			'clone the row collection
			Dim rows As New TCollection(Of Row)
			For Each row As Row In _rows
				rows.Add(DirectCast(row.Clone(), Row))
			Next
			cloned._rows = rows

			'clone the cell collection
			Dim cells As New TCollection(Of Cell)
			For Each cell As Cell In _cells
				cells.Add(DirectCast(cell.Clone(), Cell))
			Next
			cloned._cells = cells

			Return cloned
		End Function
#End Region

#Region " IDisposable Interface "
		Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					'call .Dispose() for managed resources
					'unsubscribe any events here
					_columns.Dispose()
					_rows.Dispose()
					_cells.Dispose()
				End If
				' Add code here to release the unmanaged resource.
				' Note that this is not thread safe.
			End If
			' The flag is set on every call, so a second Dispose does nothing.
			Me.disposedValue = True
		End Sub
#Region " IDisposable Support "
		' this code added by Visual Basic to correctly implement the disposable pattern.
		Public Overloads Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
		Private disposedValue As Boolean	' To detect redundant calls
#End Region
#End Region

#Region " Column "
		''' <summary>
		''' One vertical grid line plus the cells it bounds. Its Left and Top are set by the table.
		''' </summary>
		Private Class Column
			Implements ICloneable
			Implements IDisposable

#Region " Private Variables "
			Private _index As Integer
			Private _height As Integer
			Private _left As Integer
			Private _top As Integer
			Private _cells As New TCollection(Of Cell)

#End Region

#Region " Properties "
			Public Property Index() As Integer
				Get
					Return _index
				End Get
				Set(ByVal value As Integer)
					_index = value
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

			Public Property Cells() As TCollection(Of Cell)
				Get
					Return _cells
				End Get
				Set(ByVal value As TCollection(Of Cell))
					_cells = value
				End Set
			End Property
#End Region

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

			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

				If (graphics Is Nothing) Then
					Throw New ArgumentNullException(NameOf(graphics))
				End If

				'this method draws the column border as defined by it's corresponding
				'cells; a caller would typically call Cell.Draw() before drawing their
				'corresponding borders (Row.Draw() or Column.Draw), and then compute
				'the borders by using .Offset() plus Height when drawing the Bottom Border

				'the border width changes based on the zoom levels from 100% to maybe 4:1
				Dim zoomWidth As Single
				' Thick lines at 0, 3 and 6 mark the left edges of the 3x3 blocks. The outer right
				' edge comes from DrawBorder.
				If Me.Index = 0 OrElse Me.Index = 3 OrElse Me.Index = 6 Then
					zoomWidth = 3 * zoom
				Else
					zoomWidth = 1 * zoom
				End If

				' This stays 0 for every column except 0. Only the outer left line overhangs by
				' half its 3-unit pen width to cover the corners.
				Dim offset As Single
				If Me.Index = 0 Then
					offset = 1.5
				End If

				Dim borderPen As New Drawing.Pen(Color.Black, zoomWidth)
				Dim left As Single = ((Me.Left)) * zoom - offsetLeft
				Dim right As Single = ((Me.Left)) * zoom - offsetLeft
				Dim top As Single = ((Me.Top - offset)) * zoom - offsetTop
				Dim bottom As Single = ((Me.Top + Me.Height) + offset) * zoom - offsetTop


				graphics.DrawLine(borderPen, left, top, right, bottom)
				borderPen.Dispose()
			End Sub

#Region " ICloneable Interface "
			Public Function Clone() As Object Implements ICloneable.Clone
				Dim cloned As Column = DirectCast(MemberwiseClone(), Column)

				'clone the cell collection
				Dim cells As New TCollection(Of Cell)
				For Each cell As Cell In _cells
					cells.Add(DirectCast(cell.Clone(), Cell))
				Next
				cloned.Cells = cells

				Return cloned
			End Function
#End Region

#Region " IDisposable Interface "
			Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
				If Not Me.disposedValue Then
					If disposing Then
						'call .Dispose() for managed resources
						_cells.Dispose()
						'unsubscribe any events here
					End If
					' Add code here to release the unmanaged resource.
					' Note that this is not thread safe.
				End If
				Me.disposedValue = True
			End Sub
#Region " IDisposable Support "
			' this code added by Visual Basic to correctly implement the disposable pattern.
			Public Overloads Sub Dispose() Implements IDisposable.Dispose
				' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
				Dispose(True)
				GC.SuppressFinalize(Me)
			End Sub
			Private disposedValue As Boolean	' To detect redundant calls
#End Region
#End Region
		End Class
#End Region

#Region " Row "
		''' <summary>
		''' One horizontal grid line plus the cells it bounds. Its Left and Top are set by the
		''' table.
		''' </summary>
		Private Class Row
			Implements ICloneable
			Implements IDisposable

#Region " Private Variables "
			Private _index As Integer
			Private _width As Integer
			Private _left As Integer
			Private _top As Integer
			Private _cells As New TCollection(Of Cell)

#End Region

#Region " Properties "
			Public Property Index() As Integer
				Get
					Return _index
				End Get
				Set(ByVal value As Integer)
					_index = value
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
#End Region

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


			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

				If (graphics Is Nothing) Then
					Throw New ArgumentNullException(NameOf(graphics))
				End If

				'this method draws the top border of a new row as defined by it's corresponding
				'cells; a caller would typically call Cell.Draw() before drawing their
				'corresponding borders (Row.Draw() or Column.Draw), and then compute
				'the borders by using .Offset() plus Width when drawing the right side border

				'the border width changes based on the zoom levels from 100% to maybe 4:1
				Dim zoomWidth As Single
				' Row lines sit at each row's Top, so indexes 0, 3 and 6 are the top edges of the
				' 3x3 blocks. The bottom outer edge comes from DrawBorder.
				If Me.Index = 0 OrElse Me.Index = 3 OrElse Me.Index = 6 Then
					zoomWidth = 3 * zoom
				Else
					zoomWidth = 1 * zoom
				End If

				Dim borderPen As New Drawing.Pen(Color.Black, zoomWidth)
				Dim left As Single = ((Me.Left)) * zoom - offsetLeft
				Dim right As Single = ((Me.Left + Me.Width)) * zoom - offsetLeft
				Dim top As Single = ((Me.Top)) * zoom - offsetTop
				Dim bottom As Single = ((Me.Top)) * zoom - offsetTop
				graphics.DrawLine(borderPen, left, top, right, bottom)

				borderPen.Dispose()

			End Sub

#Region " ICloneable Interface "
			Public Function Clone() As Object Implements ICloneable.Clone
				Dim cloned As Row = DirectCast(MemberwiseClone(), Row)

				'clone the cell collection
				Dim cells As New TCollection(Of Cell)
				For Each cell As Cell In _cells
					cells.Add(DirectCast(cell.Clone(), Cell))
				Next
				cloned.Cells = cells

				Return cloned
			End Function
#End Region

#Region " IDisposable Interface "
			Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
				If Not Me.disposedValue Then
					If disposing Then
						'call .Dispose() for managed resources
						_cells.Dispose()
						'unsubscribe any events here
					End If
					' Add code here to release the unmanaged resource.
					' Note that this is not thread safe.
				End If
				Me.disposedValue = True
			End Sub
#Region " IDisposable Support "
			' this code added by Visual Basic to correctly implement the disposable pattern.
			Public Overloads Sub Dispose() Implements IDisposable.Dispose
				' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
				Dispose(True)
				GC.SuppressFinalize(Me)
			End Sub
			Private disposedValue As Boolean	' To detect redundant calls
#End Region
#End Region
		End Class
#End Region

#Region " Cell "
		''' <summary>
		''' One grid square holding its text, answer flag, colors and an optional picture.
		''' </summary>
		Private Class Cell
			Implements ICloneable
			Implements IDisposable

#Region " Private Variables "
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

#End Region

#Region " Properties "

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
#End Region

			Public Sub SetLocationLeft(ByVal left As Integer)

				'this method move the cell and any children, such
				'as text to the new location
				Me.Left = left

				'center the picture horizontally within the cell
				If Me.Picture.Image IsNot Nothing Then
					' Example: a 30-wide cell with a 16-wide picture gives Picture.Left = Left +
					' 15 - 8 = Left + 7.
					Picture.Left = Me.Left + Width \ 2 - Picture.Width \ 2
				End If

			End Sub

			Public Sub SetLocationTop(ByVal top As Integer)

				'this method move the cell and any children, such
				'as text to the new location
				Me.Top = top

				'center the picture vertically within the cell
				If Me.Picture.Image IsNot Nothing Then
					Picture.Top = Me.Top + Height \ 2 - Picture.Height \ 2
				End If

			End Sub

			Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
				'this method move the cell and any children, such
				'as text to the new location
				Me.Left += leftAdjustment

				'move the picture along with the cell
				If Me.Picture.Image IsNot Nothing Then
					' Moving the picture by the same amount keeps it centered without recomputing.
					Me.Picture.Left += leftAdjustment
				End If

			End Sub

			Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
				'this method move the cell and any children, such
				'as text to the new location
				Me.Top += topAdjustment

				'move the picture along with the cell
				If Me.Picture.Image IsNot Nothing Then
					Me.Picture.Top += topAdjustment
				End If

			End Sub

			Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
				'this method changes the font attributes of the cell

				Me.Font = font
				Me.Color = color
				Me.KeyColor = keyColor
			End Sub

			Public Sub RefreshKeyColor(ByVal keyColor As Color)
				Me.KeyColor = keyColor
			End Sub

			Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

				If (graphics Is Nothing) Then
					Throw New ArgumentNullException(NameOf(graphics))
				End If
				If (myStringFormat Is Nothing) Then
					Throw New ArgumentNullException("stringFormat")
				End If

				'draws the cell contents to the screen at the specified zoom level;
				'x and y translate the canvas on which the cell is drawn
				Dim textBrush As New SolidBrush(Color)
				Dim keyBrush As New SolidBrush(KeyColor)
				Dim background As New SolidBrush(Drawing.Color.DarkGray)

				' Font is set only by Refresh, so Refresh must run before Draw. Example: 12 pt at
				' zoom 2 gives a 24 pt font.
				Dim zoomFont As New Drawing.Font(Font.Name, CSng(Font.Size * zoom), Font.Style)
				Dim cellRect As RectangleF
				Dim textLeft As Single
				Dim textTop As Single
				Dim textWidth As Single
				Dim textHeight As Single


				' Layout units are scaled, then shifted by the canvas offset. Example: Left 104,
				' zoom 2, offsetLeft 50 gives x = 158.
				textLeft = ((Left * zoom) - offsetLeft)
				textTop = ((Top * zoom) - offsetTop)
				textWidth = (Width * zoom)
				textHeight = (Height * zoom)

				cellRect = New RectangleF(textLeft, textTop, textWidth, textHeight)

				'shade empty cells
				If Me.Text.Trim = String.Empty Then
					graphics.FillRectangle(background, cellRect)
				End If

				' A copy is made so that centering the text does not change the caller's
				' StringFormat.
				Dim stringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
				stringFormat.Alignment = StringAlignment.Center
				stringFormat.LineAlignment = StringAlignment.Center

				'answer cells are only drawn for the key
				If Me.Answer Then
					If drawKey Then
						graphics.DrawString(Me.Text, zoomFont, keyBrush, cellRect, stringFormat)
					End If
				Else
					graphics.DrawString(Me.Text, zoomFont, textBrush, cellRect, stringFormat)
				End If

				'now draw the picture
				If Me.Picture.Image IsNot Nothing Then
					Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
				End If

				textBrush.Dispose()
				keyBrush.Dispose()
				background.Dispose()
				zoomFont.Dispose()
				stringFormat.Dispose()

			End Sub

#Region " ICloneable Interface "
			Public Function Clone() As Object Implements ICloneable.Clone
				' Font is copied by reference, so the copy shares the original's Font object. The
				' picture gets its own clone.
				Dim cloned As Cell = DirectCast(MemberwiseClone(), Cell)
				cloned.Picture = DirectCast(_picture.Clone(), XPicture)

				Return cloned
			End Function
#End Region
#Region " IDisposable Interface "
			Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
				If Not Me.disposedValue Then
					If disposing Then
						'call .Dispose() for managed resources
						If _picture IsNot Nothing Then
							_picture.Dispose()
						End If
						'unsubscribe any events here
					End If
					' Add code here to release the unmanaged resource.
					' Note that this is not thread safe.
				End If
				Me.disposedValue = True
			End Sub
#Region " IDisposable Support "
			' this code added by Visual Basic to correctly implement the disposable pattern.
			Public Overloads Sub Dispose() Implements IDisposable.Dispose
				' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
				Dispose(True)
				GC.SuppressFinalize(Me)
			End Sub
			Private disposedValue As Boolean	' To detect redundant calls
#End Region
#End Region

		End Class
#End Region

	End Class
#End Region

#Region " SudokuValueSet "
	''' <summary>
	''' Holds the per-cell values and answer flags that ApplyItems copies into a SudokuTable.
	''' </summary>
	Friend Class SudokuValueSet
		Implements ICloneable
		Implements IDisposable

#Region " Private Variables "
		Private _gameData As New TCollection(Of SudokuDataItem)
#End Region

#Region " Properties "
		Friend Property GameData() As TCollection(Of SudokuDataItem)
			Get
				Return _gameData
			End Get
			Set(ByVal value As TCollection(Of SudokuDataItem))
				_gameData = value
			End Set
		End Property
#End Region

		Friend Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
			' A Nothing writer writes nothing and is returned as is.
			If writer IsNot Nothing Then
				writer.WriteStartElement("valueSet")
				GameData.WriteXml(writer, "SudokuData")
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		Friend Sub ReadXml(ByVal myIterator As XPathNodeIterator)
			' A Nothing iterator leaves GameData unchanged.
			If myIterator IsNot Nothing Then
				GameData.ReadXml(myIterator, "SudokuData", "SudokuDataItem")
			End If
		End Sub

#Region " ICloneable Interface "
		Public Function Clone() As Object Implements ICloneable.Clone

			Dim cloned As SudokuValueSet = DirectCast(MemberwiseClone(), SudokuValueSet)
			cloned.GameData = DirectCast(Me.GameData.Clone(), TCollection(Of SudokuDataItem))

			Return cloned
		End Function
#End Region

#Region " IDisposable Interface "
		Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					'call .Dispose() for managed resources
					'unsubscribe any events here
				End If
				' Add code here to release the unmanaged resource.
				' Note that this is not thread safe.
			End If
			Me.disposedValue = True
		End Sub
#Region " IDisposable Support "
		' this code added by Visual Basic to correctly implement the disposable pattern.
		Public Overloads Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
		Private disposedValue As Boolean	' To detect redundant calls
#End Region
#End Region

	End Class
#End Region

#Region " Part II Classes "
	Public Class AdditionBoxItem
		Private _numericValue As Integer
		Private _stringValue As String
		Private _answer As Boolean

		Public Property NumericValue() As Integer
			Get
				Return _numericValue
			End Get
			Set(value As Integer)
				' Setting NumericValue overwrites StringValue. Setting StringValue leaves
				' NumericValue unchanged, so the two can differ.
				_numericValue = value
				_stringValue = CStr(value)
			End Set
		End Property

		Public Property StringValue() As String
			Get
				Return _stringValue
			End Get
			Set(value As String)
				_stringValue = value
			End Set
		End Property

		Public Property Answer() As Boolean
			Get
				Return _answer
			End Get
			Set(value As Boolean)
				_answer = value
			End Set
		End Property
	End Class
#End Region

End Namespace
