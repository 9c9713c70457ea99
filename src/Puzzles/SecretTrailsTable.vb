' Lays out and paints a grid puzzle in which a hidden path runs through numbered cells and ends in
' a result cell next to an operation picture. ApplyValues must run first: it builds the grid and
' sets _trail. Refresh then fills the cell text and sizes every cell, and SetLocationLeft and
' SetLocationTop place rows, columns and cells from those sizes. Draw paints the optional trail
' underneath, then every cell, then the outer edges. Every grid cell is one shared object, held in
' its row's list, its column's list and the flat row-major _cells list.
Namespace Puzzles
Public Class SecretTrailsTable
Implements ICloneable

#Region "Subclasses"
	''' <summary>
	''' Holds a horizontal position and the cells of one grid column. The table only reads Left,
	''' which SetLocationLeft uses to place each cell of that column.
	''' </summary>
	Private Class Column
		Implements ICloneable

#Region "Class-Level Variables"
		Private _left As Integer
		Private _top As Integer
		Private _cells As New MyCollections.TCollection(Of Cell)
#End Region

#Region "Accessors"
		Public Property Left As Integer
			Get
				Return _left
			End Get
			Set(value As Integer)
				_left = value
			End Set
		End Property
		Public Property Top As Integer
			Get
				Return _top
			End Get
			Set(value As Integer)
				_top = value
			End Set
		End Property
		Public Property Cells() As MyCollections.TCollection(Of Cell)
			Get
				Return _cells
			End Get
			Set(value As MyCollections.TCollection(Of Cell))
				_cells = value
			End Set
		End Property
#End Region

#Region "Public Methods"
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
#End Region

#Region "ICloneable Support"
		''' <summary>
		''' Makes a shallow copy, then gives the copy its own list of cloned cells, so moving the
		''' copy's cells leaves the original's cells where they were.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Dim newColumn As Column = Me.MemberwiseClone
			Dim newCells As New MyCollections.TCollection(Of Cell)
			Dim newCell As Cell
			For Each cell As Cell In Me.Cells
				newCell = cell.Clone
				newCells.Add(newCell)
			Next
			newColumn.Cells = newCells
			Return newColumn
		End Function
#End Region

	End Class
	''' <summary>
	''' Mirrors Column for one grid row. The table only reads Top, which SetLocationTop uses to
	''' place each cell of that row.
	''' </summary>
	Private Class Row
		Implements ICloneable

#Region "Class-Level Variables"
		Private _left As Integer
		Private _top As Integer
		Private _cells As New MyCollections.TCollection(Of Cell)
#End Region

#Region "Accessors"
		Public Property Left As Integer
			Get
				Return _left
			End Get
			Set(value As Integer)
				_left = value
			End Set
		End Property
		Public Property Top As Integer
			Get
				Return _top
			End Get
			Set(value As Integer)
				_top = value
			End Set
		End Property
		Public Property Cells() As MyCollections.TCollection(Of Cell)
			Get
				Return _cells
			End Get
			Set(value As MyCollections.TCollection(Of Cell))
				_cells = value
			End Set
		End Property
#End Region

#Region "Public Methods"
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
#End Region

#Region "ICloneable Support"
		Public Function Clone() As Object Implements ICloneable.Clone
			Dim newRow As Row = Me.MemberwiseClone
			Dim newCells As New MyCollections.TCollection(Of Cell)
			Dim newCell As Cell
			For Each cell As Cell In Me.Cells
				newCell = cell.Clone
				newCells.Add(newCell)
			Next
			newRow.Cells = newCells
			Return newRow
		End Function
#End Region

	End Class
	''' <summary>
	''' Holds one grid square: its indices, its size and position in unzoomed units, and either text
	''' or a picture. It also keeps flags that hide the whole square, hide its own left and bottom
	''' lines, or add a circle inside it.
	''' </summary>
	Private Class Cell
		Implements ICloneable

#Region "Class-Level Variables"
		Private _columnIndex As Integer
		Private _rowIndex As Integer
		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer
		Private _text As String = String.Empty
		Private _font As System.Drawing.Font
		Private _color As System.Drawing.Color
		Private _cellHidden As Boolean
		Private _borderHidden As Boolean
		Private _hasCircle As Boolean
		''' <summary>
		''' Starts with no image, so every picture branch below is skipped until AddPicture runs.
		''' </summary>
		Private _picture As New Components.XPicture
#End Region

#Region "Accessors"
		Public Property ColumnIndex As Integer
			Get
				Return _columnIndex
			End Get
			Set(value As Integer)
				_columnIndex = value
			End Set
		End Property
		Public Property RowIndex As Integer
			Get
				Return _rowIndex
			End Get
			Set(value As Integer)
				_rowIndex = value
			End Set
		End Property
		Public Property Width As Integer
			Get
				Return _width
			End Get
			Set(value As Integer)
				_width = value
			End Set
		End Property
		Public Property Height As Integer
			Get
				Return _height
			End Get
			Set(value As Integer)
				_height = value
			End Set
		End Property
		Public Property Left As Integer
			Get
				Return _left
			End Get
			Set(value As Integer)
				_left = value
			End Set
		End Property
		Public Property Top As Integer
			Get
				Return _top
			End Get
			Set(value As Integer)
				_top = value
			End Set
		End Property
		Public Property Text() As String
			Get
				Return _text
			End Get
			Set(value As String)
				_text = value
			End Set
		End Property
		Public Property Font() As System.Drawing.Font
			Get
				Return _font
			End Get
			Set(value As System.Drawing.Font)
				_font = value
			End Set
		End Property
		Public Property Color As Color
			Get
				Return _color
			End Get
			Set(value As Color)
				_color = value
			End Set
		End Property
		Public Property CellHidden() As Boolean
			Get
				Return _cellHidden
			End Get
			Set(value As Boolean)
				_cellHidden = value
			End Set
		End Property
		Public Property BorderHidden() As Boolean
			Get
				Return _borderHidden
			End Get
			Set(value As Boolean)
				_borderHidden = value
			End Set
		End Property
		Public Property HasCircle() As Boolean
			Get
				Return _hasCircle
			End Get
			Set(value As Boolean)
				_hasCircle = value
			End Set
		End Property
		Public Property Picture As Components.XPicture
			Get
				Return _picture
			End Get
			Set(value As Components.XPicture)
				_picture = value
			End Set
		End Property
#End Region

#Region "Public Methods"
		''' <summary>
		''' Centres the picture horizontally in the cell, so Width must already be set. Example:
		''' Left 54, Width 40, picture 20 wide gives 54 + 20 - 10 = 64.
		''' </summary>
		Public Sub SetLocationLeft(left As Integer)
			Me.Left = left
			If Picture.Image IsNot Nothing Then
				Picture.Left = Me.Left + (Me.Width \ 2) - (Picture.Width \ 2)
			End If
		End Sub
		Public Sub SetLocationTop(top As Integer)
			Me.Top = top
			If Picture.Image IsNot Nothing Then
				Picture.Top = Me.Top + (Me.Height \ 2) - (Picture.Height \ 2)
			End If
		End Sub
		''' <summary>
		''' Shifts the picture by the same delta, which keeps it at the offset SetLocationLeft gave
		''' it.
		''' </summary>
		Public Sub AdjustLocationLeft(leftAdjustment As Integer)
			Me.Left += leftAdjustment
			If Picture.Image IsNot Nothing Then
				Picture.Left += leftAdjustment
			End If
		End Sub
		Public Sub AdjustLocationTop(topAdjustment As Integer)
			Me.Top += topAdjustment
			If Picture.Image IsNot Nothing Then
				Picture.Top += topAdjustment
			End If
		End Sub
		Public Sub Refresh(font As System.Drawing.Font, color As Color)
			Me.Font = font
			Me.Color = color
		End Sub
		''' <summary>
		''' Sizes the picture to the image and clears the text, so Draw takes the picture branch.
		''' The picture stays at its default position until SetLocationLeft and SetLocationTop
		''' centre it.
		''' </summary>
		Public Sub AddPicture(newImage As System.Drawing.Image)
			Picture.Width = newImage.Width
			Picture.Height = newImage.Height
			Picture.Image = newImage
			Me.Text = String.Empty
		End Sub
		Public Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
			If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
			If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
			' A hidden cell draws nothing at all, not even its lines, which leaves a blank gap in
			' the grid.
			If Me.CellHidden Then Exit Sub
			' Each cell draws only its left and bottom lines. Neighbouring cells and the table's
			' DrawBorder supply the right and top lines.
			If Not Me.BorderHidden Then
				DrawLeftBorder(graphics, offsetLeft, offsetTop, zoom)
				DrawBottomBorder(graphics, offsetLeft, offsetTop, zoom)
			End If
			If Me.HasCircle Then
				DrawCircle(graphics, offsetLeft, offsetTop, zoom)
			End If

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
			Else
				' Coordinates are scaled by zoom before the offset is taken away, so offsets are
				' in zoomed pixels. The font size is scaled too, so text keeps its size relative
				' to the cell.
				Dim brush As New SolidBrush(Me.Color)
				Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
				Dim rect As New RectangleF(Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)
				' Centring is applied to a copy so that the caller's StringFormat keeps its own
				' alignment.
				Dim stringFormat As StringFormat = myStringFormat.Clone
				stringFormat.Alignment = StringAlignment.Center
				stringFormat.LineAlignment = StringAlignment.Center
				graphics.DrawString(Me.Text, font, brush, rect, stringFormat)
				brush.Dispose()
				font.Dispose()
				stringFormat.Dispose()
			End If
		End Sub
		Public Sub DrawLeftBorder(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
			If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
			' The line width scales with zoom, so a 2x zoom draws a 2-pixel line.
			Dim myPenWidth As Single = 1 * zoom
			Dim pen As New Pen(System.Drawing.Color.Black, myPenWidth)
			Dim left1 As Single = Me.Left * zoom - offsetLeft
			Dim left2 As Single = Me.Left * zoom - offsetLeft
			Dim top1 As Single = Me.Top * zoom - offsetTop
			Dim top2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
			graphics.DrawLine(pen, left1, top1, left2, top2)
			pen.Dispose()
		End Sub
		Public Sub DrawBottomBorder(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
			If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
			Dim myPenWidth As Single = 1 * zoom
			Dim pen As New Pen(System.Drawing.Color.Black, myPenWidth)
			Dim left1 As Single = Me.Left * zoom - offsetLeft
			Dim left2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
			Dim top1 As Single = (Me.Top + Me.Height) * zoom - offsetTop
			Dim top2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
			graphics.DrawLine(pen, left1, top1, left2, top2)
			pen.Dispose()
		End Sub
		Public Sub DrawCircle(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
			If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
			Dim objPen As New Pen(Me.Color, 1)
			' Insets the ellipse by 3 units on every side. Example: a 40-unit cell at zoom 1 gives
			' a 34x34 circle starting 3 units in. Unlike the grid lines, the pen width stays 1 at
			' any zoom.
			Dim pad As Integer = 3
			Dim x As Integer = CInt((Me.Left + pad) * zoom - offsetLeft)
			Dim y As Integer = CInt((Me.Top + pad) * zoom - offsetTop)
			Dim width As Integer = CInt((Me.Width - pad * 2) * zoom)
			Dim height As Integer = CInt((Me.Height - pad * 2) * zoom)
			Dim bounds As New Rectangle(x, y, width, height)
			graphics.DrawEllipse(objPen, bounds)
			objPen.Dispose()
		End Sub
#End Region

#Region "ICloneable Support"
		Public Function Clone() As Object Implements ICloneable.Clone
			' The shallow copy shares Font, while Picture is cloned so that moving or changing the
			' copy's picture does not touch the original's.
			Dim newCell As Cell = Me.MemberwiseClone
			newCell.Picture = CType(Me.Picture.Clone, Components.XPicture)
			Return newCell
		End Function
#End Region

	End Class
#End Region

#Region "Class-Level Variables"
	Private _columns As New MyCollections.TCollection(Of Column)
	Private _rows As New MyCollections.TCollection(Of Row)
	''' <summary>
	''' Lists cells row by row, so the index is rowIndex * column count + columnIndex. ApplyValues
	''' and the trail indices depend on this order.
	''' </summary>
	Private _cells As New MyCollections.TCollection(Of Cell)

	Private _visible As Boolean = True

	Private _width As Integer
	Private _height As Integer
	Private _left As Integer
	Private _top As Integer
	Private _myColor As Color
	Private _keyColor As Color

	''' <summary>
	''' Holds indices into _cells in path order. Only ApplyValues sets it, and DrawTrail reads it.
	''' </summary>
	Private _trail() As Integer
#End Region

#Region "Accessors"
	Public Property Visible As Boolean
		Get
			Return _visible
		End Get
		Set(value As Boolean)
			_visible = value
		End Set
	End Property
	Public Property Width As Integer
		Get
			Return _width
		End Get
		Set(value As Integer)
			_width = value
		End Set
	End Property
	Public Property Height As Integer
		Get
			Return _height
		End Get
		Set(value As Integer)
			_height = value
		End Set
	End Property
	Public Property Left As Integer
		Get
			Return _left
		End Get
		Set(value As Integer)
			_left = value
		End Set
	End Property
	Public Property Top As Integer
		Get
			Return _top
		End Get
		Set(value As Integer)
			_top = value
		End Set
	End Property
	Public Property MyColor As Color
		Get
			Return _myColor
		End Get
		Set(value As Color)
			_myColor = value
		End Set
	End Property
	Public Property KeyColor As Color
		Get
			Return _keyColor
		End Get
		Set(value As Color)
			_keyColor = value
		End Set
	End Property
#End Region

#Region "New"
	Public Sub New()

	End Sub
#End Region

#Region "Private Methods"
	''' <summary>
	''' Clears the old grid, then creates each cell once and adds that same object to its row, its
	''' column and _cells. A change made through any of the three lists is therefore seen by the
	''' others.
	''' </summary>
	Private Sub Build(numberOfColumns As Integer, numberOfRows As Integer)
		_columns.Clear()
		_rows.Clear()
		_cells.Clear()

		Dim i As Integer
		Dim column As Column
		Dim row As Row
		Dim cell As Cell
		Dim columnIndex, rowIndex As Integer

		For i = 0 To numberOfColumns - 1
			column = New Column
			_columns.Add(column)
		Next
		For i = 0 To numberOfRows - 1
			row = New Row
			_rows.Add(row)
		Next

		For rowIndex = 0 To _rows.Count - 1
			For columnIndex = 0 To _columns.Count - 1
				cell = New Cell
				cell.RowIndex = rowIndex
				_rows(rowIndex).Cells.Add(cell)
				cell.ColumnIndex = columnIndex
				_columns(columnIndex).Cells.Add(cell)
				_cells.Add(cell)
			Next
		Next
	End Sub
#End Region

#Region "Public Methods"
	''' <summary>
	''' Builds one row more than the trail size, and the extra bottom row holds the equation end.
	''' Three by three: cells 9 to 11 form the last row, so 9 is hidden, 10 shows the operation
	''' picture without its own lines, and 11 shows the solution in a circle. The first trail cell
	''' is circled as the start. Any other TrailSize value leaves the grid unchanged.
	''' </summary>
	Public Sub ApplyValues(valueSet As SecretTrailsValueSet)
		Select Case valueSet.TrailSize
			Case SecretTrailsTrailSizeEnumeration.ThreeXThree
				Build(3, 4)
				_cells(9).CellHidden = True
				_cells(10).BorderHidden = True
				_trail = valueSet.AcquireTrail
				_cells(11).Text = valueSet.Solution
				_cells(valueSet.AcquireTrail(0)).HasCircle = True
				_cells(11).HasCircle = True
				If valueSet.Operation = SecretTrailsOperationEnumeration.Addition Then
					_cells(10).AddPicture(My.Resources.addition)
				Else
					_cells(10).AddPicture(My.Resources.subtraction)
				End If
			' Four by four uses the same layout in a 4x5 grid: the last row is cells 16 to 19,
			' with two hidden cells, the picture in 18 and the solution in 19.
			Case SecretTrailsTrailSizeEnumeration.FourXFour
				Build(4, 5)
				_cells(16).CellHidden = True
				_cells(17).CellHidden = True
				_cells(18).BorderHidden = True
				_trail = valueSet.AcquireTrail
				_cells(19).Text = valueSet.Solution
				_cells(valueSet.AcquireTrail(0)).HasCircle = True
				_cells(19).HasCircle = True
				If valueSet.Operation = SecretTrailsOperationEnumeration.Addition Then
					_cells(18).AddPicture(My.Resources.addition)
				Else
					_cells(18).AddPicture(My.Resources.subtraction)
				End If
		End Select
	End Sub
	''' <summary>
	''' Writes the values in _cells order starting at index 0, then sets every cell to cellSize
	''' square. With 3 columns and cellSize 40 the table is 120 wide, and 120 \ 3 gives a cell width
	''' of 40.
	''' </summary>
	Public Sub Refresh(font As System.Drawing.Font, color As Color, keyColor As Color, cellSize As Integer, valueSet As SecretTrailsValueSet)
		Me.MyColor = color
		Me.KeyColor = keyColor
		' When the value count is smaller than the cell count, the remaining cells keep their
		' earlier text, such as the solution written by ApplyValues.
		For i As Integer = 0 To valueSet.Values.Count - 1
			_cells(i).Text = MyMath.Utilities.NumberToCurrentCultureFormat(valueSet.Values(i))
		Next

		Me.Height = _rows.Count * cellSize
		Me.Width = _columns.Count * cellSize

		Dim newCellWidth As Integer
		' With no columns, for example before ApplyValues, Width is 0 and the integer division
		' throws. The exception is caught and the width stays 0.
		Try
			newCellWidth = Me.Width \ _columns.Count
		Catch ex As DivideByZeroException
		End Try
		Dim newCellHeight As Integer
		Try
			newCellHeight = Me.Height \ _rows.Count
		Catch ex As DivideByZeroException
		End Try
		For Each cell As Cell In _cells
			cell.Width = newCellWidth
			cell.Height = newCellHeight
			cell.Refresh(font, color)
		Next
	End Sub
	''' <summary>
	''' Needs Width from Refresh, and it adds a fixed 4-unit margin to the position it is given.
	''' Example: left 10, 3 columns, width 120 gives column lefts 14, 54 and 94. Each cell then
	''' takes its column's left, and that call also re-centres any picture.
	''' </summary>
	Public Sub SetLocationLeft(left As Integer)
		Dim horizontalAdjust As Integer = 4
		Me.Left = left + horizontalAdjust

		For Each row As Row In _rows
			row.SetLocationLeft(Me.Left)
		Next

		Dim currentLeft As Integer = Me.Left
		Dim newCellWidth As Integer
		Try
			newCellWidth = Me.Width \ _columns.Count
		Catch ex As DivideByZeroException
		End Try
		For Each column As Column In _columns
			column.SetLocationLeft(currentLeft)
			currentLeft += newCellWidth
		Next

		For Each cell As Cell In _cells
			cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
		Next
	End Sub
	''' <summary>
	''' Works like SetLocationLeft, but with no margin. The rows are stacked by cell height, and
	''' each cell takes its row's top.
	''' </summary>
	Public Sub SetLocationTop(top As Integer)
		Me.Top = top

		For Each column As Column In _columns
			column.SetLocationTop(Me.Top)
		Next

		Dim currentTop As Integer = Me.Top
		Dim newCellHeight As Integer
		Try
			newCellHeight = Me.Height \ _rows.Count
		Catch ex As DivideByZeroException
		End Try
		For Each row As Row In _rows
			row.SetLocationTop(currentTop)
			currentTop += newCellHeight
		Next

		For Each cell As Cell In _cells
			cell.SetLocationTop(_rows(cell.RowIndex).Top)
		Next
	End Sub
	''' <summary>
	''' Moves the table, its rows, its columns and every cell by the same delta. Because all three
	''' lists hold the same cell objects, each cell is visited once, through _cells.
	''' </summary>
	Public Sub AdjustLocationLeft(leftAdjustment As Integer)
		Me.Left += leftAdjustment

		For Each row As Row In _rows
			row.AdjustLocationLeft(leftAdjustment)
		Next
		For Each column As Column In _columns
			column.AdjustLocationLeft(leftAdjustment)
		Next
		For Each cell As Cell In _cells
			cell.AdjustLocationLeft(leftAdjustment)
		Next
	End Sub
	Public Sub AdjustLocationTop(topAdjustment As Integer)
		Me.Top += topAdjustment

		For Each row As Row In _rows
			row.AdjustLocationTop(topAdjustment)
		Next
		For Each column As Column In _columns
			column.AdjustLocationTop(topAdjustment)
		Next
		For Each cell As Cell In _cells
			cell.AdjustLocationTop(topAdjustment)
		Next
	End Sub
	''' <summary>
	''' Changes text colour and circle colour at once, because both are drawn with the cell's Color.
	''' The trail uses KeyColor and is not affected.
	''' </summary>
	Public Sub ApplyFontColorChange(newColor As Color)
		Me.MyColor = newColor
		For Each cell As Cell In _cells
			cell.Color = newColor
		Next
	End Sub
	Public Sub ApplyKeyColorChange(newColor As Color)
		Me.KeyColor = newColor
	End Sub
	''' <summary>
	''' The trail is painted before the cells so that cell text and lines are drawn on top of it.
	''' The outer border comes last, to close the right and top edges that cells never draw.
	''' </summary>
	Public Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
		If drawKey Then DrawTrail(graphics, offsetLeft, offsetTop, zoom)

		For Each cell As Cell In _cells
			cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		Next
		DrawBorder(graphics, offsetLeft, offsetTop, zoom)
	End Sub
	''' <summary>
	''' Draws only the table's right edge and top edge. These are the two sides that no cell draws,
	''' because each cell adds just its own left and bottom lines.
	''' </summary>
	Public Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
		If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
		Dim myPenWidth As Single = 1 * zoom
		Dim pen As New Pen(Color.Black, myPenWidth)
		Dim left1 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
		Dim left2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
		Dim top1 As Single = Me.Top * zoom - offsetTop
		Dim top2 As Single = (Me.Top + Me.Height) * zoom - offsetTop
		graphics.DrawLine(pen, left1, top1, left2, top2)
		left1 = Me.left * zoom - offsetLeft
		left2 = (Me.Left + Me.Width) * zoom - offsetLeft
		top1 = Me.Top * zoom - offsetTop
		top2 = Me.Top * zoom - offsetTop
		graphics.DrawLine(pen, left1, top1, left2, top2)
		pen.Dispose()
	End Sub
	''' <summary>
	''' Relies on _trail from ApplyValues. Each point is the centre of a trail cell, scaled by zoom
	''' and then moved by the offset. The path joins the points in trail order, with round anchor
	''' caps that mark the start and the end.
	''' </summary>
	Public Sub DrawTrail(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
		If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
		Dim pointArrayA() As Point

		Dim x, y As Integer
		Dim points As Point

		For i As Integer = 0 To _trail.Length - 1
			Dim cell As Cell = _cells(_trail(i))
			x = CInt((cell.Left + (cell.Width \ 2)) * zoom) - offsetLeft
			y = CInt((cell.Top + (cell.Height \ 2)) * zoom) - offsetTop

			points = New Point(x, y)
			' The array grows by one on each pass, so after the loop it holds exactly one point
			' for each trail index.
			ReDim Preserve pointArrayA(i)
			pointArrayA(i) = points
		Next
		Dim path As New System.Drawing.Drawing2D.GraphicsPath
		path.AddLines(pointArrayA)

		Dim pen As New System.Drawing.Pen(Me.keyColor, 2 * zoom)
		pen.StartCap = Drawing2D.LineCap.RoundAnchor
		pen.EndCap = Drawing2D.LineCap.RoundAnchor

		graphics.DrawPath(pen, path)
		pen.Dispose()
		path.Dispose()
	End Sub
#End Region

#Region "ICloneable Support"
	''' <summary>
	''' Copies the table shallowly, then replaces the three lists. Each list clones its own cells,
	''' so in the copy a row's cell and the matching _cells entry are separate objects. _trail, a
	''' reference array, is shared with the original.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Dim newPuzzle As SecretTrailsTable = Me.MemberwiseClone

		Dim newColumns As New MyCollections.TCollection(Of Column)
		For Each column As Column In _columns
			newColumns.Add(column.Clone)
		Next
		newPuzzle._columns = newColumns
		Dim newRows As New MyCollections.TCollection(Of Row)
		For Each row As Row In _rows
			newRows.Add(row.Clone)
		Next
		newPuzzle._rows = newRows
		Dim newCells As New MyCollections.TCollection(Of Cell)
		For Each cell As Cell In _cells
			newCells.Add(cell.Clone)
		Next
		newPuzzle._cells = newCells

		Return newPuzzle
	End Function
#End Region

End Class
End Namespace
