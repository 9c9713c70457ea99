''' <summary>
''' Shows one addend as a grid of repeated pictures, with at most five per row. Build splits the
''' value into rows of cells that all share one image. Refresh sizes every cell to the image size
''' plus 2 and derives the table's Width and Height. SetLocationLeft and SetLocationTop then place
''' rows and cells from the table's origin, and Draw paints each cell's image. Build must come
''' before Refresh, and Refresh before SetLocationTop, because row spacing is computed from Height.
''' Clone copies the nested rows and cells, so copies never share them.
''' </summary>
Public Class PictorialAdditionTable
    Implements ICloneable

    ''' <summary>
    ''' Rows in order; every row except possibly the last holds five cells.
    ''' </summary>
    Dim Rows As New MyCollections.TCollection(Of Row)
    Public Property Visible As Boolean = True
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property MyColor As Color

    ''' <summary>
    ''' Splits value into rows of five, with a shorter last row for the remainder. For 12, remainder
    ''' 2 gives 12\5+1 = 3 rows of 5, 5 and 2 cells. For 10 the remainder is 0, giving 2 full rows.
    ''' For 0 no rows are built.
    ''' </summary>
    Public Sub Build(value As Integer, myImage As Image)
        Const MY_MAX As Integer = 5
        Dim aRow As Row = Nothing
        ' Clearing first makes a rebuild replace the rows instead of adding to them.
        Rows.Clear()
        Dim numberOfRows, remainder As Integer
        remainder = value Mod MY_MAX
        If remainder = 0 Then
            numberOfRows = value \ MY_MAX
        Else
            numberOfRows = (value \ MY_MAX) + 1
        End If
        For i As Integer = 0 To numberOfRows - 1
            ' Only the final row takes the remainder, and only when there is one.
            If remainder > 0 AndAlso i = numberOfRows - 1 Then
                aRow = New Row(remainder, myImage)
            Else
                aRow = New Row(MY_MAX, myImage)
            End If
            aRow.Index = i
            Rows.Add(aRow)
        Next
    End Sub

    ''' <summary>
    ''' Width is set before the loop because each row copies it. Every row gets the full five-cell
    ''' width even when it holds fewer cells. With imageSize 20, cells are 22, the width is 110, and
    ''' 3 rows give a height of 66.
    ''' </summary>
    Public Sub Refresh(imageSize As Integer)
        Dim cellSize As Integer = imageSize + 2
        Width = 5 * (imageSize + 2)
        Height = Rows.Count * cellSize
        For Each aRow As Row In Rows
            aRow.Height = cellSize
            aRow.Width = Width
            aRow.Refresh(imageSize)
        Next
    End Sub

    ''' <summary>
    ''' The table sits 4 units right of the given left, and every row starts at that same left
    ''' before laying its cells side by side.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)
        Dim myLeft As Integer
        Const Padding As Integer = 4
        Me.Left = left + Padding
        For Each aRow As Row In Rows
            aRow.SetLocationLeft(Me.Left)
        Next
        myLeft = Me.Left
    End Sub

    ''' <summary>
    ''' Rows are stacked at Height divided by the row count, which equals the cell size set by
    ''' Refresh. With no rows the integer division throws, rowHeight stays 0 and the loop has
    ''' nothing to place.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)
        Me.Top = top
        Dim myTop As Integer = Me.Top
        Dim rowHeight As Integer
        Try
            rowHeight = (Height) \ Rows.Count
        Catch ex As DivideByZeroException

        End Try
        For Each aRow As Row In Rows
            aRow.SetLocationTop(myTop)
            myTop += rowHeight
        Next
    End Sub

    ''' <summary>
    ''' Moves the table and, through each row, every cell by the same amount without recomputing
    ''' positions.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left += leftAdjustment
        For Each aRow As Row In Rows
            aRow.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment
        For Each aRow As Row In Rows
            aRow.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Drawing passes through rows to cells; only the cell images are painted here.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        For Each aRow As Row In Rows
            aRow.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

    End Sub

    ''' <summary>
    ''' Draws a border around the table's rectangle with a line weight of 1 scaled by zoom. Each
    ''' coordinate is scaled by zoom and then shifted by the offset, the same mapping Cell.Draw
    ''' uses.
    ''' </summary>
    Public Sub DrawLines(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim x1, x2, y1, y2 As Single
        Dim myLineWeight As Single = 1 * zoom
        Dim myPen As New Pen(Color.Black, myLineWeight)
        '/// left
        x1 = Left * zoom - offsetLeft
        x2 = Left * zoom - offsetLeft
        y1 = Top * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        '/// right
        x1 = (Left + Width) * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = Top * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        '/// top
        x1 = Left * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = Top * zoom - offsetTop
        y2 = Top * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        '/// bottom
        x1 = Left * zoom - offsetLeft
        x2 = (Left + Width) * zoom - offsetLeft
        y1 = (Top + Height) * zoom - offsetTop
        y2 = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)
        ' The pen is created on every call and disposed of once all four sides are drawn.
        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' MemberwiseClone would share the Rows collection, so it is replaced by a new collection of
    ''' cloned rows; the scalar properties are copied as they are.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim miNew As PictorialAdditionTable = MemberwiseClone()
        Dim newRows As New MyCollections.TCollection(Of Row)
        Dim aRow As Row
        For Each aRow In Rows
            newRows.Add(aRow.Clone)
        Next
        miNew.Rows = newRows
        Return miNew
    End Function

    ''' <summary>
    ''' One horizontal run of cells; Index is its position in the table, assigned by Build.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        Public Property Index As Integer
        Public Property Width As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Height As Integer

        Dim _cells As New MyCollections.TCollection(Of Cell)

        Public Property Cells As MyCollections.TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(value As MyCollections.TCollection(Of Cell))
                _cells = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the given number of cells that all reference the same image object; zero gives
        ''' an empty row.
        ''' </summary>
        Public Sub New(numberOfCells As Integer, selectedImage As Image)
            Dim aCell As Cell
            For i As Integer = 0 To numberOfCells - 1
                aCell = New Cell
                aCell.Index = i
                aCell.CellImage = selectedImage
                Cells.Add(aCell)
            Next
        End Sub

        ''' <summary>
        ''' Each cell is the image size plus 2, and Cell.Draw takes those 2 units back by insetting
        ''' 1 on each side.
        ''' </summary>
        Public Sub Refresh(imageSize As Integer)
            For Each aCell As Cell In Cells
                aCell.Height = imageSize + 2
                aCell.Width = imageSize + 2
                aCell.Refresh()
            Next
        End Sub

        ''' <summary>
        ''' Cells are placed edge to edge, each at the previous Left plus that cell's Width. Refresh
        ''' must run first, or every cell has zero width and lands at the same left.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left
            Dim myLeft As Integer = left
            For Each aCell As Cell In Cells
                aCell.SetLocationLeft(myLeft)
                myLeft += aCell.Width
            Next
        End Sub

        ''' <summary>
        ''' All cells in a row share the row's top.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top
            For Each tcell As Cell In Cells
                tcell.SetLocationTop((top))
            Next
        End Sub

        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each tcell As Cell In Cells
                tcell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
            For Each tcell As Cell In Cells
                tcell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                        myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            For Each tcell As Cell In Cells
                tcell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub

        ''' <summary>
        ''' Cells are cloned into a new collection so that the copy's cells can be moved on their
        ''' own.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim miNew As Row = MemberwiseClone()
            Dim newCells As New MyCollections.TCollection(Of Cell)
            Dim aCell As Cell
            For Each aCell In Cells
                newCells.Add(aCell.Clone)
            Next
            miNew.Cells = newCells
            Return miNew
        End Function


    End Class

    ''' <summary>
    ''' A single picture slot; its position and size are layout units that Draw scales by zoom.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        Public Property Index As Integer
        Public Property CellImage As Image
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer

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

        Public Sub Refresh()

        End Sub

        ''' <summary>
        ''' Stretches the image into the cell rectangle inset by 1 unit on each side. A 22-unit cell
        ''' at zoom 2 gives a 40-pixel square starting 2 pixels in. A cell with no image draws
        ''' nothing.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                        myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            Dim r As RectangleF
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim x As Single = (Me.Left + 1) * zoom - offsetLeft
            Dim y As Single = (Me.Top + 1) * zoom - offsetTop
            Dim w As Single = (Me.Width - 2) * zoom
            Dim h As Single = (Me.Height - 2) * zoom
            r = New RectangleF(x, y, w, h)
            If CellImage IsNot Nothing Then
                graphics.DrawImage(CellImage, r)
            End If
        End Sub

        ''' <summary>
        ''' Copies the fields only, so the clone refers to the same Image object.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class
End Class
