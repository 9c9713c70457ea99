Imports System.Drawing
Imports System.XML
Imports System.XML.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections


Namespace Puzzles
    Public Class AcrossDownsTable
        Implements ICloneable, IDisposable
        Private _columns As TCollection(Of Column)
        Private _rows As TCollection(Of Row)
        Private _cells As TCollection(Of Cell)

        Private _visible As Boolean = True
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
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

        Private _myColor As Color
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        Public Sub New()
            _columns = New TCollection(Of Column)()
            _rows = New TCollection(Of Row)()
            _cells = New TCollection(Of Cell)()
        End Sub

        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()

            For i = 0 To numberOfColumns - 1
                Dim c As New Column()
                _columns.Add(c)
            Next

            For i = 0 To numberOfRows - 1
                Dim r As New Row()
                _rows.Add(r)
            Next

            For i = 0 To _rows.Count - 1
                For j = 0 To _columns.Count - 1
                    Dim t As New Cell()
                    t.RowIndex = i
                    _rows(i).Cells.Add(t)
                    t.ColumnIndex = j
                    _columns(j).Cells.Add(t)
                    _cells.Add(t)
                Next
            Next
        End Sub

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            MyColor = color
            Height = _rows.Count * cellSize
            Width = _columns.Count * cellSize

            Dim colWidth As Integer
            Try
                colWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException

            End Try
            Dim rowHeight As Integer
            Try
                rowHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException

            End Try

            For Each column As Column In _columns
                '## may change in the future
                column.Height = Height
            Next

            For Each row As Row In _rows
                '## may change in the future
                row.Width = Width
            Next

            For Each cell As Cell In _cells
                cell.Width = colWidth
                cell.Height = rowHeight
                cell.Refresh(font, color, keyColor)
            Next
        End Sub

        Public Sub ApplyItems(ByVal items As TCollection(Of AcrossDownItem))
            For i As Integer = 0 To 48
                _cells(i).Text = items(i).StringValue
                _cells(i).Answer = items(i).Answer
            Next
        End Sub

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each cell As Cell In _cells
                cell.RefreshKeyColor(keyColor)
            Next
        End Sub

        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim padding As Integer = 4
            Me.Left = left + padding
            For Each row As Row In _rows
                row.SetLocationLeft(Me.Left)
            Next

            Dim cL As Integer = Me.Left
            Dim colWidth As Integer
            Try
                colWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException

            End Try
            For Each column As Column In _columns
                column.SetLocationLeft(cL)
                cL += colWidth
            Next

            For Each cell As Cell In _cells
                cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
            Next
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            For Each column As Column In _columns
                column.SetLocationTop(Me.Top)
            Next

            Dim cT As Integer = Me.Top
            Dim rowHeight As Integer
            Try
                rowHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException

            End Try
            For Each row As Row In _rows
                row.SetLocationTop(cT)
                cT += rowHeight
            Next

            For Each cell As Cell In _cells
                cell.SetLocationTop(_rows(cell.RowIndex).Top)
            Next
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment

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

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment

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

        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            MyColor = newColor
            For Each cell As Cell In _cells
                cell.Color = newColor
            Next
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            For Each cell As Cell In _cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            For Each column As Column In _columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each row As Row In _rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim myPen As Pen
            Dim penWidth As Single = 1 * zoom
            myPen = New Pen(Drawing.Color.Black, penWidth)

            Dim x1 As Single, x2 As Single, y1 As Single, y2 As Single

            '## right side
            x1 = (Left + Width) * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = Top * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            '## bottom
            x1 = Left * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = (Top + Height) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim clonedTable As AcrossDownsTable = DirectCast(Me.MemberwiseClone(), AcrossDownsTable)
            Dim clonedColumns As New TCollection(Of Column)()
            For Each column As Column In _columns
                clonedColumns.Add(DirectCast(column.Clone(), Column))
            Next
            clonedTable._columns = clonedColumns

            Dim clonedRows As New TCollection(Of Row)()
            For Each row As Row In _rows
                clonedRows.Add(DirectCast(row.Clone(), Row))
            Next
            clonedTable._rows = clonedRows

            Dim clonedCells As New TCollection(Of Cell)()
            For Each cell As Cell In _cells
                clonedCells.Add(DirectCast(cell.Clone(), Cell))
            Next
            clonedTable._cells = clonedCells

            Return clonedTable
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _columns.Dispose()
                    _rows.Dispose()
                    _cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Private disposedValue As Boolean = False        ' To detect redundant calls

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Private Class Column
            Implements ICloneable, IDisposable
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

            Private _cells As TCollection(Of Cell)
            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property


            Public Sub New()
                _cells = New TCollection(Of Cell)()
            End Sub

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
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                Dim myPen As Pen
                Dim penWidth As Single = 1 * zoom
                myPen = New Pen(Drawing.Color.Black, penWidth)

                Dim x1 As Single, x2 As Single, y1 As Single, y2 As Single

                '## always at far left...
                x1 = Me.Left * zoom - offsetLeft
                x2 = Me.Left * zoom - offsetLeft

                '## top
                y1 = Me.Top * zoom - offsetTop
                '## bottom
                y2 = (Me.Top + Me.Height) * zoom - offsetTop
                graphics.DrawLine(myPen, x1, y1, x2, y2)

                myPen.Dispose()
            End Sub

            Public Function Clone() As Object Implements ICloneable.Clone
                Dim clonedColumn As Column = DirectCast(Me.MemberwiseClone(), Column)
                Dim clonedCells As New TCollection(Of Cell)()
                For Each cell In Cells
                    clonedCells.Add(DirectCast(cell.Clone(), Cell))
                Next
                clonedColumn.Cells = clonedCells

                Return clonedColumn
            End Function

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        _cells.Dispose()
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Private disposedValue As Boolean = False        ' To detect redundant calls

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
        End Class

        Private Class Row
            Implements ICloneable, IDisposable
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

            Private _cells As TCollection(Of Cell)
            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property


            Public Sub New()
                _cells = New TCollection(Of Cell)()
            End Sub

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
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                Dim myPen As Pen
                Dim penWidth As Single = 1 * zoom
                myPen = New Pen(Drawing.Color.Black, penWidth)

                Dim x1 As Single, x2 As Single, y1 As Single, y2 As Single
                x1 = Me.Left * zoom - offsetLeft
                x2 = (Me.Left + Me.Width) * zoom - offsetLeft
                y1 = Me.Top * zoom - offsetTop
                y2 = Me.Top * zoom - offsetTop
                graphics.DrawLine(myPen, x1, y1, x2, y2)

                myPen.Dispose()
            End Sub

            Public Function Clone() As Object Implements ICloneable.Clone
                Dim clonedRow As Row = DirectCast(Me.MemberwiseClone(), Row)
                Dim clonedCells As New TCollection(Of Cell)()
                For Each cell In Cells
                    clonedCells.Add(DirectCast(cell.Clone(), Cell))
                Next
                clonedRow.Cells = clonedCells

                Return clonedRow
            End Function

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        _cells.Dispose()
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Private disposedValue As Boolean = False        ' To detect redundant calls

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
        End Class

        Private Class Cell
            Implements ICloneable, IDisposable
            Private _columnIndex As Integer
            Public Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property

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

            Private _text As String = String.Empty
            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            Private _picture As New XPicture()
            Public Property Picture() As XPicture
                Get
                    Return _picture
                End Get
                Set(ByVal value As XPicture)
                    _picture = value
                End Set
            End Property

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

                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Left = Me.Left + (Me.Width \ 2) - (Me.Picture.Width \ 2)
                End If
            End Sub

            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top

                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Top = Me.Top + (Me.Height \ 2) - (Me.Picture.Height \ 2)
                End If
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment

                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Left += leftAdjustment
                End If
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment

                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Top += topAdjustment
                End If
            End Sub

            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

                Dim colorB As New SolidBrush(Me.Color)
                Dim keyColorB As New SolidBrush(Me.KeyColor)
                Dim disabledBackColorB As New SolidBrush(Color.DarkGray)

                Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                Dim drawRect As New RectangleF(Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)
                If Me.Text.Trim() = String.Empty Then
                    graphics.FillRectangle(disabledBackColorB, drawRect)
                End If
                Dim cellStringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
                cellStringFormat.Alignment = StringAlignment.Center
                cellStringFormat.LineAlignment = StringAlignment.Center
                If Me.Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, myFont, keyColorB, drawRect, cellStringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, myFont, colorB, drawRect, cellStringFormat)
                End If

                If Me.Picture.Image IsNot Nothing Then
                    Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                End If

                colorB.Dispose()
                keyColorB.Dispose()
                disabledBackColorB.Dispose()
                myFont.Dispose()
                cellStringFormat.Dispose()
            End Sub

            Public Function Clone() As Object Implements ICloneable.Clone
                Dim clonedCell As Cell = DirectCast(Me.MemberwiseClone(), Cell)
                clonedCell.Picture = DirectCast(Me.Picture.Clone(), XPicture)

                Return clonedCell
            End Function

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If _picture IsNot Nothing Then
                            _picture.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            Private disposedValue As Boolean = False        ' To detect redundant calls

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region
        End Class

    End Class
End Namespace
