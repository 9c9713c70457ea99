' Builds and draws a ten-by-ten grid that shades a fraction's share of 100 cells, for example 3/4
' as 75 cells. Create fills the nested Row objects, each holding ten Cell objects, and ten Column
' objects. SetLocationLeft and SetLocationTop then place them, and the Adjust methods shift
' everything by a relative amount. Draw renders the outer bottom and right edges itself, then each
' row's top line and shaded cells, then each column's left line, so together they form the full
' lattice. Create must come before the location calls, because it rebuilds the collections with
' every part at position zero.
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Fractions

    Public Class FractionGrid
        Implements ICloneable, IDisposable

        '$------------------------------------------------------------------------------
        '$ Private instance variables
        '$------------------------------------------------------------------------------
        Private Rows As New TCollection(Of Row)
        ''' <summary>
        ''' Rows above holds the ten horizontal strips from top to bottom, and Columns holds ten
        ''' vertical line segments from left to right. Both are emptied and refilled by Create and
        ''' replaced wholesale by Clone.
        ''' </summary>
        Private Columns As New TCollection(Of Column)

        '$------------------------------------------------------------------------------
        '$ Public properties
        '$------------------------------------------------------------------------------
        Public Property Width As Integer
        ''' <summary>
        ''' Width above and this Height are set by Create to ten cell sizes. Left and Top are the
        ''' grid's position in unzoomed units, set by SetLocationLeft and SetLocationTop.
        ''' </summary>
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Color As Drawing.Color = Drawing.Color.White
        ''' <summary>
        ''' LineWidth is in unzoomed units; Draw multiplies it by zoom to get the pen width.
        ''' </summary>
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Drawing.Color = Drawing.Color.Black

        '$------------------------------------------------------------------------------
        '$ Constuctor
        '$------------------------------------------------------------------------------
        Public Sub New()

        End Sub

        '$------------------------------------------------------------------------------
        '$ Public methods
        '$------------------------------------------------------------------------------
        Public Sub Create(fraction As Fraction, isKey As Boolean, shadingColor As Drawing.Color, keyColor As Drawing.Color, cellSize As Single)
            Dim gridWidth As Integer = 100
            Dim gridHeight As Integer = 10
            Dim gridLineWidth As Integer = 1
            ' Cells are 20 percent larger than cellSize, rounded by CInt. For cellSize 20, each
            ' cell is 24 units and the grid is 240 by 240.
            Dim cellWidth As Integer = CInt(cellSize * 1.2)
            Dim cellHeight As Integer = CInt(cellSize * 1.2)

            Me.Width = cellWidth * 10
            Me.Height = cellHeight * 10

            ' currentLeft (one cell width) and currentHeight (the whole grid height) are passed to
            ' Column's constructor as its width and height, so every column is one cell wide and
            ' spans the full grid.
            Dim currentLeft As Integer = cellWidth
            Dim currentHeight As Integer = Me.Height

            ' Clearing first lets Create run again on the same grid without doubling the columns
            ' or rows.
            Columns.Clear()

            Dim column As Column

            For i = 0 To 9
                column = New Column(currentLeft, currentHeight)
                Columns.Add(column)
            Next

            Rows.Clear()

            ' Each row gets the full grid width and one cell of height, passed through the same
            ' width and height parameters.
            Dim currentWidth As Integer = Me.Width
            Dim currentTop As Integer = cellHeight
            ' The shaded count is out of 100 and uses integer division. 3/4 gives 3 * 25 = 75, and
            ' 1/3 gives 1 * 33 = 33. A zero denominator throws DivideByZeroException here.
            Dim shadedBoxesRemaining As Integer = fraction.Numerator * (100 \ fraction.Denominator)
            Dim shadedBoxesInRow As Integer

            For i = 0 To 9
                ' Each row takes up to ten cells from the remaining count, filling rows from the
                ' top. With 75, rows one to seven take 10 each, row eight takes 5, and rows nine
                ' and ten take 0. Anything above 100 stays in the count and is never shown.
                If shadedBoxesRemaining > 9 Then
                    shadedBoxesInRow = 10
                Else
                    shadedBoxesInRow = shadedBoxesRemaining
                End If
                shadedBoxesRemaining = shadedBoxesRemaining - shadedBoxesInRow

                ' Rows and their cells are created at position zero, so SetLocationLeft and
                ' SetLocationTop must follow to lay them out.
                Dim row As New Row(currentWidth, currentTop, 10, shadedBoxesInRow, isKey, shadingColor, keyColor)
                Rows.Add(row)
            Next

        End Sub

        ''' <summary>
        ''' Every row starts at the same left edge and spreads its own cells to the right. Columns
        ''' are placed one after another by their widths: left, left + 24, left + 48 and so on for
        ''' 24-unit cells.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left

            Dim currentLeft As Integer

            For Each row In Rows
                row.SetLocationLeft(left)
            Next

            currentLeft = left
            For Each column In Columns
                column.SetLocationLeft(currentLeft)
                currentLeft = currentLeft + column.Width
            Next
        End Sub

        ''' <summary>
        ''' Rows are stacked downward by their heights, while every column starts at the grid top
        ''' because each column spans the full height.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top

            Dim currentTop As Integer = top

            For Each row In Rows
                row.SetLocationTop(currentTop)
                currentTop = currentTop + row.Height
            Next

            For Each column In Columns
                column.SetLocationTop(top)
            Next
        End Sub

        ''' <summary>
        ''' Shifts the grid and every row, column and cell by the same amount, keeping their
        ''' relative layout. It assumes the Set methods have already placed them.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment

            For Each row In Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next

            For Each column In Columns
                column.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving every part down by topAdjustment, or
        ''' up when the value is negative.
        ''' </summary>
        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment

            For Each row In Rows
                row.AdjustLocationTop(topAdjustment)
            Next

            For Each column In Columns
                column.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Changes the key color on every cell of every row, shaded or not. Only shaded key cells
        ''' drawn with drawKey set ever show it.
        ''' </summary>
        Public Sub SetKeyColor(keyColor As Drawing.Color)
            For Each row In Rows
                row.SetKeyColor(keyColor)
            Next
        End Sub

        ''' <summary>
        ''' Positions are scaled by zoom before the offsets are subtracted, so leftOffset and
        ''' topOffset are in output units rather than grid units.
        ''' </summary>
        Public Sub Draw(myGraphics As Drawing.Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)
            Dim drawWidth As Single = Me.LineWidth * zoom
            Dim pen As New Drawing.Pen(Me.LineColor, drawWidth)

            ' The grid draws only its bottom edge and right edge. The top and left edges come from
            ' the first row's top line and the first column's left line.
            Dim x1 As Single = Me.Left * zoom - leftOffset
            Dim x2 As Single = (Me.Left + Me.Width) * zoom - leftOffset
            Dim y1 As Single = (Me.Top + Me.Height) * zoom - topOffset
            Dim y2 As Single = (Me.Top + Me.Height) * zoom - topOffset

            myGraphics.DrawLine(pen, x1, y1, x2, y2)

            x1 = (Me.Left + Me.Width) * zoom - leftOffset
            x2 = (Me.Left + Me.Width) * zoom - leftOffset
            y1 = Me.Top * zoom - topOffset
            y2 = (Me.Top + Me.Height) * zoom - topOffset

            myGraphics.DrawLine(pen, x1, y1, x2, y2)
            ' The pen is disposed before the children draw, since each child creates its own pen
            ' or brush.
            pen.Dispose()

            ' Rows draw their lines and shaded cells first. The columns follow, so their vertical
            ' lines paint over the cell fills.
            For Each row In Rows
                row.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
            Next

            For Each column In Columns
                column.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
            Next
        End Sub

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing the same Rows and Columns
        ''' collections, so moving one grid would move the other. Fresh collections of cloned rows
        ''' and columns break that link.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newRectangle As FractionGrid = Me.MemberwiseClone

            Dim newRows As New TCollection(Of Row)
            For Each row In Rows
                newRows.Add(row.Clone)
            Next
            newRectangle.Rows = newRows

            Dim newColumns As New TCollection(Of Column)
            For Each column In Columns
                newColumns.Add(column.Clone)
            Next
            newRectangle.Columns = newColumns

            Return newRectangle
        End Function

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ''' <summary>
        ''' The two collections are disposed only when disposing is True. The flag is set either
        ''' way, so any later call is skipped.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If Not (Rows Is Nothing) Then
                        Rows.Dispose()
                    End If
                    If Not (Columns Is Nothing) Then
                        Columns.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Holds one vertical line segment of the grid. Create gives it a one-cell width and the
        ''' full grid height, and the width only spaces columns in SetLocationLeft.
        ''' </summary>
        Public Class Column
            Implements ICloneable, IDisposable

            '$------------------------------------------------------------------------------
            '$ Private instance variables
            '$------------------------------------------------------------------------------

            '$------------------------------------------------------------------------------
            '$ Public properties
            '$------------------------------------------------------------------------------
            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property LineWidth As Integer = 1
            Public Property LineColor As Drawing.Color = Drawing.Color.Black

            '$------------------------------------------------------------------------------
            '$ Constuctor
            '$------------------------------------------------------------------------------
            Public Sub New(width As Integer, height As Integer)
                Me.Width = width
                Me.Height = height
            End Sub

            '$------------------------------------------------------------------------------
            '$ Public methods
            '$------------------------------------------------------------------------------
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Me.Left = Me.Left + leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Me.Top = Me.Top + topAdjustment
            End Sub

            ''' <summary>
            ''' Draws only the line at the column's left edge, running from Top down Height units,
            ''' all scaled by zoom.
            ''' </summary>
            Public Sub Draw(myGraphics As Drawing.Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)
                Dim drawWidth As Single = Me.LineWidth * zoom
                Dim pen As New Drawing.Pen(Me.LineColor, drawWidth)

                Dim x1 As Single = Me.Left * zoom - leftOffset
                Dim x2 As Single = Me.Left * zoom - leftOffset
                Dim y1 As Single = Me.Top * zoom - topOffset
                Dim y2 As Single = (Me.Top + Me.Height) * zoom - topOffset

                myGraphics.DrawLine(pen, x1, y1, x2, y2)
                pen.Dispose()
            End Sub

            ''' <summary>
            ''' All fields are integers and colors, so a memberwise copy is independent of the
            ''' original.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return Me.MemberwiseClone
            End Function

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ''' <summary>
            ''' A column holds nothing to release, so only the flag is set.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not disposedValue Then
                    If disposing Then
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class

        ''' <summary>
        ''' One horizontal strip of cells. Only its top line is drawn, so the grid supplies the
        ''' bottom edge under the last row.
        ''' </summary>
        Private Class Row
            Implements ICloneable, IDisposable

            '$------------------------------------------------------------------------------
            '$ Private instance variables
            '$------------------------------------------------------------------------------

            '$------------------------------------------------------------------------------
            '$ Public properties
            '$------------------------------------------------------------------------------
            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            ''' <summary>
            ''' Cells are ordered left to right. That order decides both which cells are shaded
            ''' (leftmost first) and where SetLocationLeft places them.
            ''' </summary>
            Public Property Cells As New TCollection(Of Cell)
            Public Property LineWidth As Integer = 1
            Public Property LineColor As Drawing.Color = Drawing.Color.Black

            '$------------------------------------------------------------------------------
            '$ Constuctor
            '$------------------------------------------------------------------------------
            Public Sub New(width As Integer, height As Integer, numberOfCells As Integer,
                           numberOfShadedCells As Integer, isKey As Boolean, shadingColor As Drawing.Color,
                           keyColor As Drawing.Color)
                Me.Width = width
                Me.Height = height

                ' This is integer division. Create passes a width of exactly ten cell widths, so
                ' the split is exact: 240 units give cells of 24.
                Dim cellWidth As Integer = Me.Width \ numberOfCells
                Dim cellHeight As Integer = Me.Height

                Dim totalShadedCells As Integer
                Dim cell As Cell
                For i As Integer = 0 To numberOfCells - 1
                    cell = New Cell(cellWidth, cellHeight, shadingColor, keyColor)
                    ' The first numberOfShadedCells cells are shaded, so shading runs from the
                    ' left. A count of 0 leaves the row blank, and a count above numberOfCells
                    ' shades every cell.
                    If totalShadedCells < numberOfShadedCells Then
                        cell.Shaded = True
                        ' Key marking applies only to shaded cells; unshaded cells keep IsKey
                        ' False.
                        cell.IsKey = isKey
                        totalShadedCells = totalShadedCells + 1
                    End If
                    Me.Cells.Add(cell)
                Next
            End Sub

            '$------------------------------------------------------------------------------
            '$ Public methods
            '$------------------------------------------------------------------------------
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
                ' Cells are laid edge to edge, starting at the row's left.
                Dim currentLeft As Integer = left
                For Each cell In Me.Cells
                    cell.SetLocationLeft(currentLeft)
                    currentLeft = currentLeft + cell.Width
                Next
            End Sub

            ''' <summary>
            ''' Every cell shares the row's top, since the row is one cell high.
            ''' </summary>
            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
                For Each cell In Me.Cells
                    cell.SetLocationTop(top)
                Next
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Me.Left = Me.Left + leftAdjustment
                For Each cell In Me.Cells
                    cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Me.Top = Me.Top + topAdjustment
                For Each cell In Me.Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub

            Public Sub SetKeyColor(keyColor As Drawing.Color)
                For Each cell In Me.Cells
                    cell.KeyColor = keyColor
                Next
            End Sub

            ''' <summary>
            ''' The top line is drawn before the cells. Unshaded cells are skipped entirely, leaving
            ''' whatever is underneath visible.
            ''' </summary>
            Public Sub Draw(myGraphics As Drawing.Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)
                Dim drawWidth As Single = Me.LineWidth * zoom
                Dim pen As New Drawing.Pen(Me.LineColor, drawWidth)

                Dim x1 As Single = Me.Left * zoom - leftOffset
                Dim x2 As Single = (Me.Left + Me.Width) * zoom - leftOffset
                Dim y1 As Single = Me.Top * zoom - topOffset
                Dim y2 As Single = Me.Top * zoom - topOffset

                myGraphics.DrawLine(pen, x1, y1, x2, y2)
                pen.Dispose()

                For Each cell In Me.Cells
                    If cell.Shaded Then
                        cell.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
                    End If
                Next
            End Sub

            ''' <summary>
            ''' The Cells collection is rebuilt with cloned cells, so the copy's cells move and
            ''' recolor independently of the original's.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim newRow As Row = Me.MemberwiseClone
                Dim newCells As New TCollection(Of Cell)
                For Each cell In Me.Cells
                    newCells.Add(CType(cell.Clone, Cell))
                Next
                newRow.Cells = newCells
                Return newRow
            End Function

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ''' <summary>
            ''' The Cells collection is disposed only when disposing is True; the flag is set either
            ''' way.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If Not (Me.Cells Is Nothing) Then
                            Me.Cells.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class

        ''' <summary>
        ''' A single rectangle of the grid. It is filled with a color but draws no border, leaving
        ''' borders to rows, columns and the grid.
        ''' </summary>
        Private Class Cell
            Implements ICloneable, IDisposable

            '$------------------------------------------------------------------------------
            '$ Private instance variables
            '$------------------------------------------------------------------------------

            '$------------------------------------------------------------------------------
            '$ Public properties
            '$------------------------------------------------------------------------------
            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            ''' <summary>
            ''' These defaults are always replaced by the colors passed to the constructor.
            ''' </summary>
            Public Property ShadingColor As Drawing.Color = Drawing.Color.CornflowerBlue
            Public Property KeyColor As Drawing.Color = Drawing.Color.Red
            ''' <summary>
            ''' Shaded and IsKey start False; Row's constructor sets them for the leftmost cells.
            ''' </summary>
            Public Property Shaded As Boolean
            Public Property IsKey As Boolean

            '$------------------------------------------------------------------------------
            '$ Constuctor
            '$------------------------------------------------------------------------------
            Public Sub New(width As Integer, height As Integer, shadingColor As Drawing.Color, keyColor As Drawing.Color)
                Me.Width = width
                Me.Height = height
                Me.ShadingColor = shadingColor
                Me.KeyColor = keyColor
            End Sub

            '$------------------------------------------------------------------------------
            '$ Public methods
            '$------------------------------------------------------------------------------
            Public Sub SetLocationLeft(left As Integer)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Integer)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Me.Left = Me.Left + leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Me.Top = Me.Top + topAdjustment
            End Sub

            ''' <summary>
            ''' A key cell is drawn only when drawKey is True, and then in KeyColor. A non-key cell
            ''' is filled with ShadingColor.
            ''' </summary>
            Public Sub Draw(myGraphics As Drawing.Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)
                If Me.IsKey AndAlso Not drawKey Then Exit Sub
                Dim backBrush As Drawing.SolidBrush
                If drawKey And Me.IsKey Then
                    backBrush = New Drawing.SolidBrush(Me.KeyColor)
                Else
                    backBrush = New Drawing.SolidBrush(Me.ShadingColor)
                End If

                ' Both position and size scale by zoom. For Left 48, zoom 2 and leftOffset 10, the
                ' fill starts at x = 86.
                Dim x As Single = Me.Left * zoom - leftOffset
                Dim y As Single = Me.Top * zoom - topOffset
                Dim cellWidth As Single = Me.Width * zoom
                Dim cellHeight As Single = Me.Height * zoom

                myGraphics.FillRectangle(backBrush, x, y, cellWidth, cellHeight)
                backBrush.Dispose()
            End Sub

            ''' <summary>
            ''' All fields hold values only, so a memberwise copy is enough.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return Me.MemberwiseClone
            End Function

            Private disposedValue As Boolean = False        ' To detect redundant calls

            ''' <summary>
            ''' A cell holds nothing to release, so only the flag is set.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not disposedValue Then
                    If disposing Then
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
        End Class

    End Class

End Namespace
