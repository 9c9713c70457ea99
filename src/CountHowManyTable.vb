' Lays out a count as a grid of image cells, ten to a row, and draws it onto a Graphics surface
' with zoom and scroll offsets. Build creates the rows and cells, all showing one image. Refresh
' then sizes the table, rows and cells from the image size, and SetLocationLeft and SetLocationTop
' place them. Placement depends on those sizes, so Refresh must run first. Adjust calls shift
' every level by a delta, Draw passes down to each cell, and DrawLines adds a border. Clone copies
' the rows and cells so the copy can be moved independently.
Imports ZallaLor.MathResourceStudio6.MyCollections
Public Class CountHowManyTable
    Implements ICloneable
#Region "Fields"
    ''' <summary>
    ''' Rows in display order; each row's Index equals its position. Only Build fills it, and Clone
    ''' replaces it in the copy.
    ''' </summary>
    Private Rows As TCollection(Of Row) = New TCollection(Of Row)
    'properties
    Private _visible As Boolean = True
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property


    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property

    Private _myColor As Color
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Clears the table and rebuilds it for value cells. For example, 23 gives remainder 3 and
    ''' three rows holding 10, 10 and 3 cells, while 20 gives remainder 0 and two full rows. For 0
    ''' or a negative value, the integer division yields 0 rows, so the table ends up empty.
    ''' </summary>
    Public Sub Build(value As Integer, myImage As Image)
        Dim selectedCellNumber As Integer
        Dim newRow As Row = Nothing
        'make sure the table is empty
        Rows.Clear()

        'leftRemainder will be used to determine the size of the last row
        Dim leftRemainder As Integer = value Mod 10

        'get the Count of rows to be created
        If leftRemainder <= 0 Then
            ' Remainder zero (or negative for negative input) means every row is full, so no
            ' partial row is added.
            selectedCellNumber = value \ 10
        Else
            selectedCellNumber = (value \ 10) + 1
        End If

        'loop will create one row with 10 cells, then copy it into the Rows collection "selectedCellNumber" number of times
        For rowNumber As Integer = 0 To selectedCellNumber - 1
            ' Only the final row can be short, and only when there is a remainder; every earlier
            ' row gets ten cells. Each pass constructs a separate Row.
            If (leftRemainder > 0) AndAlso (rowNumber = selectedCellNumber - 1) Then
                newRow = New Row(leftRemainder, myImage)
            Else
                newRow = New Row(10, myImage)
            End If
            ' Index mirrors the loop counter, so it matches the row's position in Rows.
            newRow.Index = rowNumber
            Rows.Add(newRow)
        Next rowNumber

    End Sub

    ''' <summary>
    ''' Each cell is imageSize plus 2 on each side, which leaves the 1-unit margin that Cell.Draw
    ''' trims off. The table is always ten cells wide, even when the last row is short. For example,
    ''' imageSize 30 gives a span of 32, Width 320, and with three rows Height 96.
    ''' </summary>
    Public Sub Refresh(imageSize As Integer)

        Dim mySpanToBottom As Integer = imageSize + 2
        Width = 10 * (imageSize + 2)
        Height = Rows.Count * mySpanToBottom

        For Each currentRow In Rows
            currentRow.Height = mySpanToBottom
            currentRow.Width = Width
            currentRow.Refresh(imageSize)
        Next
    End Sub

    ''' <summary>
    ''' Stores the table left as the given left plus a fixed gap of 4, then lays out every row from
    ''' that edge. Cell widths come from Refresh, so calling this before Refresh leaves every cell
    ''' at the same left.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)

        'variables
        Dim myHorizontalGap As New Integer
        Dim returnValue As Integer

        'set left boundary
        myHorizontalGap = 4
        Me.Left = left + myHorizontalGap

        'set left position of all cells in rows
        For Each myRow In Rows
            myRow.SetLocationLeft(Me.Left)
        Next

        'clean up
        returnValue = Me.Left
    End Sub

    ''' <summary>
    ''' Sets the table top and stacks the rows downward, each one row height below the previous.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)

        'variables
        Dim workingTop As Integer

        'get values
        Me.Top = top
        workingTop = Me.Top
        'set the height of each row in the table
        Dim rowHeight As Integer
        Try
            ' Row height is the Height from Refresh split evenly across the rows. For example, 96
            ' over 3 rows gives tops at top, top+32 and top+64. With no rows, the caught
            ' DivideByZeroException leaves rowHeight 0, and the loop below has nothing to place.
            rowHeight = Me.Height \ Rows.Count
        Catch ex As DivideByZeroException
            'do nothing
        End Try
        'set the top boundary of each cell in each row
        For Each currentRow In Rows
            currentRow.SetLocationTop(workingTop)
            workingTop += rowHeight
        Next
    End Sub
    ''' <summary>
    ''' Shifts the table and every row and cell by the same delta, keeping their relative layout
    ''' without recomputing it.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)


        'adjust the left location
        Me.Left += leftAdjustment

        'adjust the left location of each row
        For Each currentRow In Rows
            currentRow.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft: the same delta is added at every level.
    ''' </summary>
    Public Sub AdjustLocationTop(topAdjustment As Integer)


        'adjust the top location
        Me.Top += topAdjustment

        'adjust the top location of each row
        For Each currentRow In Rows
            currentRow.AdjustLocationTop(topAdjustment)
        Next
    End Sub
    ''' <summary>
    ''' Passes all drawing arguments unchanged to each row, which checks graphics for null. An empty
    ''' table draws nothing.
    ''' </summary>
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics,
                    offsetLeft As Integer,
                    offsetTop As Integer,
                    zoom As Single,
                    ByVal myStringFormat As StringFormat,
                    drawKey As Boolean,
                    toPrinter As Boolean)

        'draw all rows
        For Each currentRow In Rows
            currentRow.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

    End Sub

    ''' <summary>
    ''' Draws the table's border as four separate lines. Model coordinates are multiplied by zoom
    ''' before the offsets are subtracted, so offsets are in zoomed units. The pen thickness also
    ''' scales with zoom.
    ''' </summary>
    Public Sub DrawLines(ByVal graphics As System.Drawing.Graphics,
                         offsetLeft As Integer,
                         offsetTop As Integer,
                         zoom As Single)

        If (graphics Is Nothing) Then
            Throw New System.ArgumentNullException("graphics")
        End If

        Dim myPen As System.Drawing.Pen
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim lineThickness As Single = 1 * zoom
        ' The pen is created for this call and disposed after the last line.
        myPen = New System.Drawing.Pen(Color.Black, lineThickness)

        'draw left line
        x1 = (Me.Left * zoom) - offsetLeft
        ' Left already includes the gap of 4 from SetLocationLeft, and rows start at the same
        ' Left, so this line sits on the first cell's left edge.
        x2 = (Me.Left * zoom) - offsetLeft
        y1 = (Me.Top * zoom) - offsetTop
        y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        'draw right line
        x1 = ((Me.Left + Me.Width) * zoom) - offsetLeft
        x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
        y1 = (Me.Top * zoom) - offsetTop
        y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        'draw top line
        x1 = (Me.Left * zoom) - offsetLeft
        x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
        y1 = (Me.Top * zoom) - offsetTop
        y2 = (Me.Top * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        'draw bottom line
        x1 = Me.Left * zoom - offsetLeft
        x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
        y1 = ((Me.Top + Me.Height) * zoom) - offsetTop
        y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        myPen.Dispose()

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the size and position values, but the copy would still point at
        ' the same Rows collection. That collection is replaced below.
        Dim clonedCountHowManyTable As CountHowManyTable = DirectCast(MyBase.MemberwiseClone(), CountHowManyTable)
        Dim clonedRows As TCollection(Of Row) = New TCollection(Of Row)
        For Each currentRow In Rows
            clonedRows.Add(DirectCast(currentRow.Clone, Row))
        Next
        ' Gives the copy its own cloned rows, so adjusting the copy's location does not move the
        ' original's rows.
        clonedCountHowManyTable.Rows = clonedRows
        Return clonedCountHowManyTable
    End Function


    ''' <summary>
    ''' One line of cells, whose own Left and Top track those of its first cell.
    ''' </summary>
    Private Class Row
        Implements ICloneable

#Region "Fields"
        Private _index As Integer
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal Value As Integer)
                _index = Value
            End Set
        End Property

        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property

        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal Value As Integer)
                _left = Value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property

        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property

        ''' <summary>
        ''' Cells in left-to-right order; Index equals position. Clone replaces this collection in
        ''' the copy.
        ''' </summary>
        Private _cells As TCollection(Of Cell) = New TCollection(Of Cell)
        Public Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal Value As TCollection(Of Cell))
                _cells = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Creates numberOfCells cells, each referencing the same image object. A count of 0 or
        ''' less creates none.
        ''' </summary>
        Public Sub New(numberOfCells As Integer, selectedImage As Image)

            Dim newCell As Cell

            'build the cells
            For cellIndex As Integer = 0 To numberOfCells - 1
                newCell = New Cell
                newCell.Index = cellIndex
                newCell.CellImage = selectedImage
                Cells.Add(newCell)
            Next
        End Sub
        ''' <summary>
        ''' Makes every cell a square of imageSize+2. The row's own Width and Height are set by the
        ''' table, not here.
        ''' </summary>
        Public Sub Refresh(imageSize As Integer)

            'Refresh all cells
            For Each currentCell In Cells
                currentCell.Height = imageSize + 2
                currentCell.Width = imageSize + 2
                currentCell.Refresh()
            Next
        End Sub

        ''' <summary>
        ''' Places cells edge to edge starting at left, advancing by each cell's width. With width
        ''' 32 and left 104, the cells sit at 104, 136, 168 and so on.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)

            'properties
            Me.Left = left

            'calculate positions of cells
            Dim currentLeft As Integer = left
            For Each currentCell In Cells
                currentCell.SetLocationLeft(currentLeft)
                currentLeft += currentCell.Width
            Next
        End Sub
        ''' <summary>
        ''' Every cell in a row shares the row's top.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)

            Me.Top = top

            For Each currentCell In Cells
                currentCell.SetLocationTop(top)
            Next
        End Sub
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)

            Me.Left += leftAdjustment

            For Each currentCell In Cells
                currentCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)

            Me.Top += topAdjustment

            For Each currentCell In Cells
                currentCell.AdjustLocationTop(topAdjustment)
            Next
        End Sub
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics,
                        offsetLeft As Integer,
                        offsetTop As Integer,
                        zoom As Single,
                        ByVal myStringFormat As StringFormat,
                        drawKey As Boolean,
                        toPrinter As Boolean)

            If (graphics Is Nothing) Then
                Throw New System.ArgumentNullException("graphics")
            End If
            For Each currentCell In Cells
                currentCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

        End Sub
        ''' <summary>
        ''' Shallow-copies the row's numbers, then swaps in a collection of cloned cells so the
        ''' copy's cells move independently.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim clonedTableRow As Row = DirectCast(MyBase.MemberwiseClone(), Row)
            Dim clonedCells As TCollection(Of Cell) = New TCollection(Of Cell)
            For Each currentCell In Cells
                clonedCells.Add(DirectCast(currentCell.Clone, Cell))
            Next
            clonedTableRow.Cells = clonedCells
            Return clonedTableRow
        End Function


    End Class
    ''' <summary>
    ''' One image slot; its bounds are set by Row, and it draws its image inset by one unit on each
    ''' side.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

#Region "Fields"
        Private _index As Integer
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal Value As Integer)
                _index = Value
            End Set
        End Property


        Private _cellImage As Image
        Public Property CellImage() As Image
            Get
                Return _cellImage
            End Get
            Set(ByVal Value As Image)
                _cellImage = Value
            End Set
        End Property

        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property

        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property

        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal Value As Integer)
                _left = Value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property
#End Region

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
        ''' Throws ArgumentNullException if graphics or the string format is Nothing.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics,
                        offsetLeft As Integer,
                        offsetTop As Integer,
                        zoom As Single,
                        ByVal myStringFormat As StringFormat,
                        drawKey As Boolean,
                        toPrinter As Boolean)

            If (graphics Is Nothing) Then
                Throw New System.ArgumentNullException("graphics")
            End If

            If (myStringFormat Is Nothing) Then
                Throw New System.ArgumentNullException("stringFormat")
            End If

            'set the outline (bounds) of the cell
            Dim x As Single = ((Me.Left + 1) * zoom) - offsetLeft
            Dim y As Single = ((Me.Top + 1) * zoom) - offsetTop
            Dim w As Single = (Me.Width - 2) * zoom
            Dim h As Single = (Me.Height - 2) * zoom
            Dim rect As New RectangleF(x, y, w, h)


            'draw the image
            If Not CellImage Is Nothing Then
                graphics.DrawImage(CellImage, rect)
            End If

        End Sub


        Public Function Clone() As Object Implements ICloneable.Clone
            ' Shallow copy: the clone shares the same Image object, which is not duplicated.
            Return DirectCast(MyBase.MemberwiseClone(), Cell)
        End Function


    End Class

End Class
