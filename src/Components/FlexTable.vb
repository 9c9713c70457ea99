' Lays out and draws a grid of cells with an optional instruction label above it, scaled by a zoom
' factor and shifted by scroll offsets. Build creates the structure; Refresh sets sizes, fonts and
' colors; SetLocationLeft and SetLocationTop then place everything. Each FlexCell object is shared
' by reference between its row's Cells, its column's Cells and the table's flat Cells list.
' Refresh must come before placement, because placement reads the widths, heights and label height
' it computes. Drawing combines column left lines, row top lines and the table's right and bottom
' border into a full grid.
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Components

    Public Class FlexTable
        Implements ICloneable
        ''' <summary>
        ''' The label sits above the grid, and its height is added to Height.
        ''' </summary>
        Private _labelInstructions As New XLabel

        Public ReadOnly Property Columns As New TCollection(Of FlexColumn)
        Public ReadOnly Property Rows As New TCollection(Of FlexRow)
        ''' <summary>
        ''' Filled in row-major order by Build, so for 3 columns the list runs
        ''' (0,0),(0,1),(0,2),(1,0) and so on.
        ''' </summary>
        Public ReadOnly Property Cells As New TCollection(Of FlexCell)

        Public Property Visible As Boolean = True
        Public Property Width As Integer
        Public Property Height As Integer
        ''' <summary>
        ''' Height of the grid alone, while Height also counts the instruction label and a 2-unit
        ''' border allowance.
        ''' </summary>
        Public Property TableHeight As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property MyColor As Color

        ''' <summary>
        ''' Clears everything, so any earlier cells, text and pictures are discarded. The same cell
        ''' instance goes into its row, its column and the flat list. Because cells are added to a
        ''' row in column order, Rows(i).Cells(j) is the cell in column j.
        ''' </summary>
        Public Sub Build(numberOfColumns As Integer, numberOfRows As Integer)
            Columns.Clear()
            Rows.Clear()
            Cells.Clear()
            Dim i As Integer
            For i = 0 To numberOfColumns - 1
                Dim newColumn As New FlexColumn
                Me.Columns.Add(newColumn)
            Next
            For i = 0 To numberOfRows - 1
                Dim newRow As New FlexRow
                Me.Rows.Add(newRow)
            Next
            Dim x, y As Integer
            For x = 0 To Me.Rows.Count - 1
                For y = 0 To Me.Columns.Count - 1
                    Dim newCell As New FlexCell
                    newCell.RowIndex = x
                    Me.Rows(x).Cells.Add(newCell)
                    newCell.ColumnIndex = y
                    Me.Columns(y).Cells.Add(newCell)
                    Me.Cells.Add(newCell)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Each cell is square with side cellSize. For example, 5 columns, 4 rows and cellSize 30
        ''' give Width 150 and TableHeight 120, and each cell is 30 by 30.
        ''' </summary>
        Public Sub Refresh(font As Font, color As Color, keyColor As Color, cellSize As Integer, instructions As String)
            Me.MyColor = color
            Me.TableHeight = Me.Rows.Count * cellSize
            Me.Width = Me.Columns.Count * cellSize
            Dim cellWidth As Integer
            Dim cellHeight As Integer
            ' With no columns or rows, integer division throws, and the catch leaves the cell size
            ' at zero instead of failing.
            Try
                cellWidth = Me.Width \ Me.Columns.Count
            Catch ex As DivideByZeroException
            End Try
            Try
                cellHeight = Me.TableHeight \ Me.Rows.Count
            Catch ex As DivideByZeroException
            End Try
            For Each column In Me.Columns
                column.Width = cellWidth
                column.Height = Me.TableHeight
            Next
            For Each row In Me.Rows
                row.Height = cellHeight
                row.Width = Me.Width
            Next
            For Each cell In Me.Cells
                cell.Width = cellWidth
                cell.Height = cellHeight
                cell.Refresh(font, color, keyColor)
            Next
            Me._labelInstructions.Text = instructions
            Me._labelInstructions.Font = font
            Me._labelInstructions.Color = color
            ' The label must measure itself before its height is used here and in SetLocationTop.
            Me._labelInstructions.CalculateDimensions()
            Me.Height = Me.TableHeight + Me._labelInstructions.Height + 2 'allow 2 for top border and bottom
        End Sub

        ''' <summary>
        ''' Walks column by column and skips row 0 and column 0, taking one hint per cell in
        ''' sequence, so hints needs at least (columns-1)*(rows-1) items. With 3 rows, index 0 is
        ''' (row1,col1), index 1 is (row2,col1) and index 2 is (row1,col2). An active hint makes the
        ''' cell a question cell, whose text is always drawn. Otherwise the cell is an answer cell,
        ''' shown only with the key or when IsHint is set.
        ''' </summary>
        Public Sub ApplyHints(hints As MySystem.Hints)
            Dim i, j, index As Integer
            For j = 1 To Me.Columns.Count - 1 'skip 1st column
                For i = 1 To Me.Rows.Count - 1 'skip 1st row
                    If hints.Items(index).Active Then 'is a hint
                        Me.Rows(i).Cells(j).Answer = False
                    Else 'not a hint
                        Me.Rows(i).Cells(j).Answer = True
                    End If
                    index = index + 1
                Next
            Next
        End Sub

        ''' <summary>
        ''' Same mapping as ApplyHints but covers every cell, including the first row and column, so
        ''' hints needs columns*rows items.
        ''' </summary>
        Public Sub ApplyCountingHints(hints As MySystem.Hints)
            Dim i, j, index As Integer
            For j = 0 To Me.Columns.Count - 1 'start with 1st column
                For i = 0 To Me.Rows.Count - 1 'start with 1st row
                    If hints.Items(index).Active Then 'is a hint
                        Me.Rows(i).Cells(j).Answer = False
                    Else 'not a hint
                        Me.Rows(i).Cells(j).Answer = True
                    End If
                    index = index + 1
                Next
            Next
        End Sub

        Public Sub RefreshKeyColor(keyColor As Color)
            For Each cell In Me.Cells
                cell.RefreshKeyColor(keyColor)
            Next
        End Sub


        ''' <summary>
        ''' The grid is indented 4 units, but the label is placed at the unindented left. Columns
        ''' are laid out first because each cell copies its column's Left. For example, left 10 and
        ''' cellWidth 30 put columns at 14, 44 and 74.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            Dim leftMargin As Integer = 4
            Me.Left = left + leftMargin
            For Each row In Me.Rows
                row.SetLocationLeft(Me.Left)
            Next
            Dim xPosition, cellWidth As Integer
            xPosition = Me.Left
            Try
                cellWidth = Me.Width \ Me.Columns.Count
            Catch ex As DivideByZeroException
            End Try
            For Each column In Me.Columns
                column.SetLocationLeft(xPosition)
                xPosition = xPosition + cellWidth
            Next
            ' Iterates the flat list only, so each shared cell is positioned once. Cells center
            ' their picture using Width, which comes from Refresh.
            For Each cell In Me.Cells
                cell.SetLocationLeft(Me.Columns(cell.ColumnIndex).Left)
            Next
            Me._labelInstructions.Left = left
        End Sub

        ''' <summary>
        ''' The label takes the given top. When it has visible text, the grid moves down by its
        ''' height plus 2. For example, top 10 and label height 20 give a grid top of 32, and with
        ''' cellHeight 30 the rows start at 32, 62 and 92.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            Dim yPosition As Integer = top
            Me._labelInstructions.Top = yPosition
            If Me._labelInstructions.Text.Trim <> String.Empty Then
                yPosition = yPosition + Me._labelInstructions.Height + 2
            End If
            Me.Top = yPosition
            For Each column In Me.Columns
                column.SetLocationTop(yPosition)
            Next
            Dim cellHeight As Integer
            Try
                cellHeight = Me.TableHeight \ Me.Rows.Count
            Catch ex As DivideByZeroException
            End Try
            For Each row In Me.Rows
                row.SetLocationTop(yPosition)
                yPosition = yPosition + cellHeight
            Next
            ' Rows must already be placed, since each cell copies its row's Top.
            For Each cell In Me.Cells
                cell.SetLocationTop(Me.Rows(cell.RowIndex).Top)
            Next

        End Sub

        ''' <summary>
        ''' Shifts by a delta without recomputing the layout. Only the flat Cells list is walked, so
        ''' each shared cell moves exactly once and is not double-shifted through the row and column
        ''' collections.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
            For Each row In Me.Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next
            For Each column In Me.Columns
                column.AdjustLocationLeft(leftAdjustment)
            Next
            For Each cell In Me.Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
            Me._labelInstructions.Left += leftAdjustment
        End Sub

        ''' <summary>
        ''' Same as AdjustLocationLeft, applied vertically.
        ''' </summary>
        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            For Each row In Me.Rows
                row.AdjustLocationTop(topAdjustment)
            Next
            For Each column In Me.Columns
                column.AdjustLocationTop(topAdjustment)
            Next
            For Each cell In Me.Cells
                cell.AdjustLocationTop(topAdjustment)
            Next
            Me._labelInstructions.Top += topAdjustment
        End Sub


        ''' <summary>
        ''' Changes only the text color. Cell key colors are left as they are.
        ''' </summary>
        Public Sub ApplyFontColorChange(newColor As Color)
            Me.MyColor = newColor
            For Each cell In Me.Cells
                cell.Color = newColor
            Next
            Me._labelInstructions.Color = newColor
        End Sub

        ''' <summary>
        ''' Grid lines come first, then cell text and the label, then the outer border. Columns
        ''' supply left edges, rows supply top edges, and DrawBorder closes the right and bottom.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            For Each column In Me.Columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each row In Me.Rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            For Each cell In Me.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            ' A blank label is not drawn, which matches SetLocationTop reserving no space for it.
            If Not Me._labelInstructions.Text.Trim = String.Empty Then
                Me._labelInstructions.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Logical coordinates are mapped to the surface by multiplying by zoom and subtracting the
        ''' offset. The pen width scales with zoom so lines keep their proportion.
        ''' </summary>
        Public Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderWidth As Single = zoom * 1.0F
            Dim borderPen As Pen = New Pen(Color.Black, borderWidth)
            Dim x1, x2, y1, y2 As Single
            'do right
            x1 = (Me.Left + Me.Width) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = (Me.Top) * zoom - offsetTop
            y2 = (Me.Top + Me.TableHeight) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            'do bottom
            x1 = Me.Left * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = (Me.Top + Me.TableHeight) * zoom - offsetTop
            y2 = (Me.Top + Me.TableHeight) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            'clean up GDI object
            borderPen.Dispose()
        End Sub


        ''' <summary>
        ''' MemberwiseClone copies every field. The collection and label backing fields are then
        ''' replaced so the clone does not hold the same collection objects as the original.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As FlexTable = CType(MyBase.MemberwiseClone(), FlexTable)
            myClone._columns = CType(Me.Columns.Clone(), TCollection(Of FlexColumn))
            myClone._rows = CType(Me.Rows.Clone, TCollection(Of FlexRow))
            myClone._cells = CType(Me.Cells.Clone, TCollection(Of FlexCell))
            myClone._labelInstructions = CType(Me._labelInstructions.Clone, XLabel)
            Return myClone
        End Function
    End Class

    ''' <summary>
    ''' A column's only drawn feature is its left edge, and its Cells hold the same instances as the
    ''' table's.
    ''' </summary>
    Public Class FlexColumn
        Implements ICloneable
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public ReadOnly Property Cells As New TCollection(Of FlexCell)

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
        ''' Draws the column's left edge over the column's full Height, which Refresh sets to the
        ''' grid height.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderWidth As Single = zoom * 1.0F
            Dim borderPen As Pen = New Pen(Color.Black, borderWidth)
            Dim x1, x2, y1, y2 As Single
            'do left
            x1 = (Me.Left) * zoom - offsetLeft
            x2 = (Me.Left) * zoom - offsetLeft
            y1 = (Me.Top) * zoom - offsetTop
            y2 = (Me.Top + Me.Height) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            'clean up GDI object
            borderPen.Dispose()
        End Sub


        ''' <summary>
        ''' Every cell in the returned column is a new object from FlexCell.Clone, not an instance
        ''' shared with any row.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As FlexColumn = CType(MyBase.MemberwiseClone(), FlexColumn)
            Dim newCells As New TCollection(Of FlexCell)
            For Each cell In Me.Cells
                Dim myCellClone As FlexCell = CType(cell.Clone(), FlexCell)
                newCells.Add(myCellClone)
            Next
            myClone._cells = newCells
            Return myClone
        End Function
    End Class

    ''' <summary>
    ''' A row's only drawn feature is its top edge.
    ''' </summary>
    Public Class FlexRow
        Implements ICloneable
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public ReadOnly Property Cells As New TCollection(Of FlexCell)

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
        ''' Draws the row's top edge across Width, which Refresh sets to the full table width.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            Dim borderWidth As Single = zoom * 1.0F
            Dim borderPen As Pen = New Pen(Color.Black, borderWidth)
            Dim x1, x2, y1, y2 As Single
            'do top
            x1 = (Me.Left) * zoom - offsetLeft
            x2 = (Me.Left + Me.Width) * zoom - offsetLeft
            y1 = (Me.Top) * zoom - offsetTop
            y2 = (Me.Top) * zoom - offsetTop
            graphics.DrawLine(borderPen, x1, y1, x2, y2)
            'clean up GDI object
            borderPen.Dispose()
        End Sub


        ''' <summary>
        ''' Like FlexColumn.Clone, this gives the clone its own list of freshly cloned cells.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As FlexRow = CType(MyBase.MemberwiseClone(), FlexRow)
            Dim newCells As New TCollection(Of FlexCell)
            For Each cell In Me.Cells
                Dim myCellClone As FlexCell = CType(cell.Clone(), FlexCell)
                newCells.Add(myCellClone)
            Next
            myClone._cells = newCells
            Return myClone
        End Function
    End Class

    ''' <summary>
    ''' Answer, IsHint and the drawKey flag together decide whether Text is drawn and in which
    ''' color.
    ''' </summary>
    Public Class FlexCell
        Implements ICloneable
        Public Property ColumnIndex As Integer
        Public Property RowIndex As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Text As String = String.Empty
        Public Property Picture As New XPicture
        Public Property Font As Font
        Public Property Color As Color
        Public Property KeyColor As Color
        Public Property Alignment As StringAlignment
        Public Property LineAlignment As StringAlignment
        Public Property DrawInRectangle As Boolean
        Public Property Answer As Boolean
        Public Property IsHint As Boolean

        ''' <summary>
        ''' Centers the picture horizontally. For example, Left 100, Width 40 and picture width 16
        ''' give a picture Left of 100 + 20 - 8 = 112.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Left = Me.Left + Me.Width \ 2 - Me.Picture.Width \ 2
            End If
        End Sub

        ''' <summary>
        ''' Centers the picture vertically in the same way, using Height and the picture height.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Top = Me.Top + Me.Height \ 2 - Me.Picture.Height \ 2
            End If
        End Sub

        ''' <summary>
        ''' Moves the picture by the same delta so it stays centered without recomputing.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Left += leftAdjustment
            End If
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Top += topAdjustment
            End If
        End Sub

        ''' <summary>
        ''' Sizes the picture to the image but does not position it. Its location is set on the next
        ''' SetLocationLeft or SetLocationTop.
        ''' </summary>
        Public Sub AddPicture(newImage As Image)
            If newImage Is Nothing Then
                Throw New ArgumentNullException("newImage")
            End If
            Me.Picture.Width = newImage.Width
            Me.Picture.Height = newImage.Height
            Me.Picture.Image = newImage
        End Sub

        Public Sub Refresh(font As Font, color As Color, keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub

        Public Sub RefreshKeyColor(keyColor As Color)
            Me.KeyColor = keyColor
        End Sub


        ''' <summary>
        ''' Font size is multiplied by zoom, so text scales together with the cell rectangle. The
        ''' caller's format is cloned and forced to center both ways, leaving the caller's object
        ''' unchanged.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim myBrush As SolidBrush = New SolidBrush(Me.Color)
            Dim myKeyBrush As SolidBrush = New SolidBrush(Me.KeyColor)
            Dim myFont As Font = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            Dim myRectangleF As RectangleF
            Dim x As Single = Me.Left * zoom - offsetLeft
            Dim y As Single = Me.Top * zoom - offsetTop
            Dim w As Single = Me.Width * zoom
            Dim h As Single = Me.Height * zoom
            myRectangleF = New RectangleF(x, y, w, h)
            Dim cellFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
            cellFormat.Alignment = System.Drawing.StringAlignment.Center
            cellFormat.LineAlignment = System.Drawing.StringAlignment.Center

            ' An answer cell is drawn in the key color when drawKey is set. Otherwise it is drawn
            ' in the normal color only if IsHint is set, and is invisible in all other cases.
            If Me.Answer Then
                If drawKey Then
                    graphics.DrawString(Me.Text, myFont, myKeyBrush, myRectangleF, cellFormat)
                ElseIf Me.IsHint Then
                    graphics.DrawString(Me.Text, myFont, myBrush, myRectangleF, cellFormat)
                End If
            Else 'question cell
                graphics.DrawString(Me.Text, myFont, myBrush, myRectangleF, cellFormat)
            End If
            'Draw Picture
            If Me.Picture.Image IsNot Nothing Then
                ' The picture is drawn after the text, so it appears on top.
                Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
            End If
            'clean up GDI objects
            myBrush.Dispose()
            myKeyBrush.Dispose()
            myFont.Dispose()
            cellFormat.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone shares reference-type fields such as Font with the original. Only the
        ''' picture is replaced with its own clone.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As FlexCell = CType(MyBase.MemberwiseClone(), FlexCell)
            myClone.Picture = CType(Me.Picture.Clone, XPicture)
            Return myClone
        End Function

    End Class

End Namespace
