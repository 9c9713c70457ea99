' Lays out and draws a text table with a first row that lists a set of decimal values, followed by
' rows of label and answer cell pairs built from the elements. Build creates the Row and Cell
' objects from a value set. Refresh then measures them with a font, lines up the four columns
' across the element rows, and sets each cell's width and height. The SetLocation and
' AdjustLocation methods position the rows and cells, and Draw paints them with a zoom factor and
' an offset. Refresh must run before SetLocationLeft, SetLocationTop and Draw, because placement
' uses the widths and height it computes and Draw needs the font it stores.
Imports System.Drawing.Drawing2D

''' <summary>
''' Holds one label and answer pair. Row turns each element into a plain label cell followed by an
''' answer cell. Both strings start empty.
''' </summary>
Public Class MeanMedianModeElement
    Implements ICloneable

    Private _value As String = ""
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Private _label As String = ""
    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property

    ''' <summary>
    ''' A shallow copy is enough here because both fields are immutable strings, so the copy is
    ''' independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class


''' <summary>
''' Owns the rows of the table. Width and Height are set by Refresh, and Left and Top by the
''' location methods, which also pass positions down to every row and cell.
''' </summary>
Public Class MeanMedianModeTable
    Implements ICloneable

    Public Sub New()

    End Sub

    ' Table ----------------------------------------------------
    Private Rows As New MyCollections.TCollection(Of Row)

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
            _Width = Value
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
            _Left = Value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _Top = Value
        End Set
    End Property

    Private _myColor As Color
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _MyColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the rows from scratch. Row 0 is a single cell that joins valueSet.Values. With more
    ''' than two elements, elements 0 and 1 go on one row and all the rest go on a second row, so
    ''' five elements give rows of 4 and 6 cells. With two or fewer elements they all go on one row,
    ''' and zero elements give a row with no cells.
    ''' </summary>
    Public Sub Build(ByVal valueSet As MeanMedianModeValueSet)
        Dim myRow As row = Nothing

        ' Clearing first keeps repeated Build calls from stacking new rows onto old ones.
        Rows.Clear()

        myRow = New row(valueSet.Values)
        Rows.Add(myRow)

        If valueSet.Elements.Count > 2 Then
            myRow = New row(valueSet.Elements, 0, 2)
            Rows.Add(myRow)

            myRow = New row(valueSet.Elements, 2, valueSet.Elements.Count)
            Rows.Add(myRow)
        Else
            myRow = New row(valueSet.Elements, 0, valueSet.Elements.Count)
            Rows.Add(myRow)
        End If

    End Sub

    ' Refresh ----------------------------------------------------
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        MyColor = color            ' Store color

        ' Widths are settled in three passes. First each row's natural width is measured. Next the
        ' element rows are given shared column widths. Last every row is refreshed to the widest
        ' result, and the row heights are summed into the table height.
        Dim testWidth As Integer
        Dim myWidth As New Size
        Dim myHeight As Integer

        ' Find the width of the widest row
        Dim maxWidth As Integer

        ' Find the width of the average row (column headings)
        Dim averageWidth1 As Integer
        Dim averageWidth2 As Integer
        Dim averageWidth3 As Integer
        Dim averageWidth4 As Integer

        ' TestWidth also stores each row's natural column widths, which the next loop reads, so
        ' this loop must run first.
        For Each myRow As Row In Rows
            testWidth = myRow.TestWidth(font)
            If testWidth > maxWidth Then
                maxWidth = testWidth
            End If
        Next

        ' Starts at 1 so the single-cell values row takes no part in column alignment, and only
        ' the label and answer rows are lined up. For example, natural widths 60,50,80,50 and
        ' 70,50,55,90 give shared widths 70,50,80,90.
        For index = 1 To Rows.Count - 1
            If Rows(index).Column1Width > averageWidth1 Then
                averageWidth1 = Rows(index).Column1Width
            End If
            If Rows(index).Column2Width > averageWidth2 Then
                averageWidth2 = Rows(index).Column2Width
            End If
            If Rows(index).Column3Width > averageWidth3 Then
                averageWidth3 = Rows(index).Column3Width
            End If
            If Rows(index).Column4Width > averageWidth4 Then
                averageWidth4 = Rows(index).Column4Width
            End If
        Next


        ' Writes the shared widths back and measures again. With the widths above, an aligned
        ' four-cell row is 70+50+80+90 = 290, which replaces maxWidth if it is wider than every
        ' natural row width.
        For index = 1 To Rows.Count - 1
            Rows(index).Column1Width = averageWidth1
            Rows(index).Column2Width = averageWidth2
            Rows(index).Column3Width = averageWidth3
            Rows(index).Column4Width = averageWidth4
            testWidth = AlignedRowWidth(Rows(index))
            If testWidth > maxWidth Then
                maxWidth = testWidth
            End If
        Next

        ' Every row, including row 0, gets the same overall width, while each cell still gets the
        ' width of its own column.
        For index = 0 To Rows.Count - 1
            Rows(index).Refresh(font, color, keyColor, maxWidth)
            myHeight += Rows(index).Height
        Next

        ' Set size
        Me.Width = maxWidth
        ' Table height is the sum of the row heights, which SetLocationTop later splits evenly
        ' between the rows.
        Me.Height = myHeight
    End Sub

    ''' <summary>
    ''' Adds up the stored column width for each cell position. Positions from the fourth on all use
    ''' Column4Width, so a six-cell row adds Column4Width three times.
    ''' </summary>
    Private Shared Function AlignedRowWidth(ByVal myRow As Row) As Integer
        Dim total As Integer
        For cellIndex As Integer = 0 To myRow.Cells.Count - 1
            Select Case cellIndex
                Case 0
                    total += myRow.Column1Width
                Case 1
                    total += myRow.Column2Width
                Case 2
                    total += myRow.Column3Width
                Case Else
                    total += myRow.Column4Width
            End Select
        Next
        Return total
    End Function

    ''' <summary>
    ''' Only updates the stored key colour in every cell. Colour has no effect on size, so nothing
    ''' is measured again, and the change shows at the next Draw.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each myRow As Row In Rows
            myRow.ApplyKeyColorChange(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Same as the key colour change but for the text colour of every cell, shown at the next Draw.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        For Each myRow As Row In Rows
            myRow.ApplyFontColorChange(color)
        Next
    End Sub

    ''' <summary>
    ''' The flag is set on every cell, but Cell.Draw draws the underline only for answer cells.
    ''' </summary>
    Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each myRow As Row In Rows
            myRow.SetAnswerLineVisibility(visible)
        Next
    End Sub

    ''' <summary>
    ''' Moves the table right by a fixed 4-pixel margin and passes the new left edge to every row.
    ''' Each row lays its cells out from that edge using the widths set by Refresh.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        'Row ----------------------------------------------------
        Dim marginLeft As Integer = 4

        ' Location ----------------------------------------------------
        Me.Left = left + marginLeft
        For Each myRow As Row In Rows
            myRow.SetLocationLeft(Me.Left)
        Next

        ' Refresh ----------------------------------------------------
        Dim myLeft As Integer = Me.Left
    End Sub

    ''' <summary>
    ''' Stacks the rows from the given top in equal steps of Height divided by the row count, not by
    ''' each row's own height. For example, Height 90 with 3 rows puts the rows at top, top+30 and
    ''' top+60.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        ' Row ----------------------------------------------------
        Me.Top = top

        ' Refresh ----------------------------------------------------
        Dim myTop As Integer = Me.Top
        Dim myHeight As Integer
        ' Integer division throws when there are no rows. The step then stays 0, and the loop
        ' below has no rows to place.
        Try
            myHeight = Me.Height \ Rows.Count
        Catch ex As DivideByZeroException
            ' just eat it
        End Try

        ' Locate Children
        For Each myRow As Row In Rows
            myRow.SetLocationTop(myTop)
            myTop += myHeight
        Next
    End Sub

    ''' <summary>
    ''' Moves the table and every row and cell by the same amount, which keeps the layout set by the
    ''' SetLocation methods.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Table ----------------------------------------------------
        Me.Left = Me.Left + leftAdjustment

        ' Children
        For Each myRow As Row In Rows
            myRow.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, shifting the table, its rows and their cells
    ''' together.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Table ----------------------------------------------------
        Me.Top = Me.Top + topAdjustment

        ' Children
        For Each myRow As Row In Rows
            myRow.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ' Draw ----------------------------------------------------
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                    ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                    ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' Rows draw in order, and the argument checks happen inside Row and Cell, so a table with
        ' no rows never reaches them.
        For Each myRow As Row In Rows
            myRow.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone alone would leave both tables sharing one Rows collection, so each row
        ' is cloned into a new collection that replaces it.
        Dim myClone As MeanMedianModeTable = DirectCast(Me.MemberwiseClone(), MeanMedianModeTable)

        ' Row ----------------------------------------------------
        Dim myRowClone As Row
        Dim myRows As MyCollections.TCollection(Of Row) = _
            New MyCollections.TCollection(Of Row)

        For Each myRow As Row In Rows
            myRowClone = DirectCast(myRow.Clone, Row)
            myRows.Add(myRowClone)
        Next
        myClone.Rows = myRows

        Return myClone
    End Function


    ''' <summary>
    ''' A horizontal run of cells. Column1Width to Column4Width hold the widths of the first four
    ''' cell positions. TestWidth writes them, and the table's alignment pass can then overwrite
    ''' them.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        ''' <summary>
        ''' Values row: a single cell whose text joins all the decimals.
        ''' </summary>
        Public Sub New(ByVal values As MyCollections.TCollection(Of Decimal))
            Dim cell As Cell = New Cell(values)
            Cells.Add(cell)
        End Sub

        ''' <summary>
        ''' elementEnd is exclusive, and each element adds a label cell and then an answer cell. For
        ''' example, (elements, 0, 2) gives label0, value0, label1, value1.
        ''' </summary>
        Public Sub New(ByVal elements As MyCollections.TCollection(Of MeanMedianModeElement), _
                          ByVal elementStart As Integer, ByVal elementEnd As Integer)
            Dim cell As Cell = Nothing

            For index As Integer = elementStart To elementEnd - 1
                cell = New Cell
                cell.Text = elements(index).Label
                Cells.Add(cell)

                cell = New Cell
                cell.Text = elements(index).Value
                cell.IsAnswer = True
                Cells.Add(cell)
            Next

        End Sub

        ' Refresh ----------------------------------------------------
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal myWidth As Integer)
            ' Each cell gets the width of its column. The row's Height is taken from the last cell
            ' refreshed, and its Width comes from myWidth.
            Dim myHeight As Integer

            For index As Integer = 0 To Cells.Count - 1
                Dim width As Integer
                Select Case index
                    Case 0
                        width = Column1Width
                    Case 1
                        width = Column2Width
                    Case 2
                        width = Column3Width
                    Case 3
                        width = Column4Width
                End Select

                ' A cell's height depends on its width because the text wraps, so column widths
                ' must be settled before this call.
                Cells(index).Refresh(font, color, keyColor, width)
                myHeight = Cells(index).Height
            Next
            Width = myWidth
            Height = myHeight
        End Sub

        ''' <summary>
        ''' Returns the sum of the cells' natural widths and records them as column widths, while a
        ''' single-cell row records only Column1Width. A row with no cells takes the Else branch and
        ''' returns 0.
        ''' </summary>
        Public Function TestWidth(ByVal font As Font) As Integer
            Dim totalWidth As Integer

            If Cells.Count = 1 Then
                Column1Width = Cells(0).TestWidth(font)
                Return Column1Width
            
            Else
                Dim width As Integer
                For index As Integer = 0 To Cells.Count - 1
                    width = Cells(index).TestWidth(font)

                    Select Case index
                        Case 0
                            Column1Width = width
                        Case 1
                            Column2Width = width
                        Case 2
                            Column3Width = width
                        Case 3
                            Column4Width = width
                    End Select

                    ' The total includes every cell, even positions past the fourth whose widths
                    ' are not stored.
                    totalWidth += width
                Next
            End If
            
            Return totalWidth
        End Function

        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            For Each myCell As Cell In Cells
                myCell.ApplyKeyColorChange(keyColor)
            Next
        End Sub

        ''' <summary>
        ''' Sets the flag on every cell, but only answer cells act on it when drawn.
        ''' </summary>
        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            For Each myCell As Cell In Cells
                myCell.AnswerLineVisible = visible
            Next
        End Sub

        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each myCell As Cell In Cells
                myCell.ApplyFontColorChange(color)
            Next
        End Sub

        ' Property ----------------------------------------------------
        Private _index As Integer
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal Value As Integer)
                _Index = Value
            End Set
        End Property

        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _Width = Value
            End Set
        End Property

        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal Value As Integer)
                _Left = Value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _Top = Value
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

        Private _column1Width As Integer
        Public Property Column1Width() As Integer
            Get
                Return _column1Width
            End Get
            Set(ByVal Value As Integer)
                _column1Width = Value
            End Set
        End Property

        Private _column2Width As Integer
        Public Property Column2Width() As Integer
            Get
                Return _column2Width
            End Get
            Set(ByVal Value As Integer)
                _column2Width = Value
            End Set
        End Property

        Private _column3Width As Integer
        Public Property Column3Width() As Integer
            Get
                Return _column3Width
            End Get
            Set(ByVal Value As Integer)
                _column3Width = Value
            End Set
        End Property

        Private _column4Width As Integer
        Public Property Column4Width() As Integer
            Get
                Return _column4Width
            End Get
            Set(ByVal Value As Integer)
                _column4Width = Value
            End Set
        End Property

        ' Cells ----------------------------------------------------
        Private _cells As New MyCollections.TCollection(Of Cell)
        Public Property Cells() As MyCollections.TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal Value As MyCollections.TCollection(Of Cell))
                _cells = Value
            End Set
        End Property

        ''' <summary>
        ''' Cells are placed from left to right, each one starting where the previous cell's width
        ''' ends.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            Dim myLeft As Integer = left

            ' Children ----------------------------------------------------
            For Each myCell As Cell In Cells
                myCell.SetLocationLeft(myLeft)
                myLeft += myCell.Width
            Next
        End Sub

        ''' <summary>
        ''' All cells share the row's top edge, so a row is one line of cells.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            ' Children 
            For Each myCell As Cell In Cells
                myCell.SetLocationTop(Me.Top)
            Next
        End Sub

        ''' <summary>
        ''' Shifts the row and all of its cells by the same amount, so spacing between cells is
        ''' kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Table ----------------------------------------------------
            Me.Left = Me.Left + leftAdjustment

            ' Children ----------------------------------------------------
            For Each myCell As Cell In Cells
                myCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            ' Table ----------------------------------------------------
            Me.Top = Me.Top + topAdjustment

            ' Children ----------------------------------------------------
            For Each myCell As Cell In Cells
                myCell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ' Draw ----------------------------------------------------
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                        ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                        ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            For Each myCell As Cell In Cells
                myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub

        ''' <summary>
        ''' Cells are cloned one by one, so the copy can be moved or recoloured without changing the
        ''' original row.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim myClone As Row = DirectCast(Me.MemberwiseClone(), Row)

            ' Cell Clone ----------------------------------------------------
            Dim myMeanMedianModeCellClone As Cell
            Dim myMeanMedianModeCells As New MyCollections.TCollection(Of Cell)

            For Each myMeanMedianModeCell As Cell In Cells
                myMeanMedianModeCellClone = DirectCast(myMeanMedianModeCell.Clone, Cell)
                myMeanMedianModeCells.Add(myMeanMedianModeCellClone)
            Next
            myClone.Cells = myMeanMedianModeCells

            Return myClone
        End Function
    End Class

    ''' <summary>
    ''' Holds its text, size and position, plus the font and colours captured at Refresh for later
    ''' use by Draw. IsAnswer marks cells whose text is hidden unless a key is drawn.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        ' Property ----------------------------------------------------
        Private _index As Integer
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal Value As Integer)
                _Index = Value
            End Set
        End Property

        Private _text As String = String.Empty
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                _Text = Value
            End Set
        End Property

        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _Width = Value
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
                _Left = Value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _Top = Value
            End Set
        End Property

        Private _font As Font
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal Value As Font)
                _Font = Value
            End Set
        End Property

        Private _color As Color
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal Value As Color)
                _Color = Value
            End Set
        End Property

        Private _keyColor As Color
        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal Value As Color)
                _keyColor = Value
            End Set
        End Property

        Private _isAnswer As Boolean
        Public Property IsAnswer() As Boolean
            Get
                Return _isAnswer
            End Get
            Set(ByVal Value As Boolean)
                _isAnswer = Value
            End Set
        End Property

        Private _answerLineVisible As Boolean
        Public Property AnswerLineVisible() As Boolean
            Get
                Return _answerLineVisible
            End Get
            Set(ByVal Value As Boolean)
                _answerLineVisible = Value
            End Set
        End Property

        ''' <summary>
        ''' Stays Near unless changed. Draw copies it into its own StringFormat.
        ''' </summary>
        Private _alignment As StringAlignment = StringAlignment.Near
        Public Property Alignment() As StringAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal Value As StringAlignment)
                _Alignment = Value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Joins the values with ", " using each decimal's default string form in the current
        ''' culture. For example, 1.5, 2 and 7 give "1.5, 2, 7" where the decimal mark is a dot, and
        ''' an empty collection leaves the text empty.
        ''' </summary>
        Public Sub New(ByVal values As MyCollections.TCollection(Of Decimal))
            Dim text As String = String.Empty

            For index As Integer = 0 To values.Count - 1
                text += CType(values(index), String)
                If index < values.Count - 1 Then
                    text += ", "
                End If
            Next

            Me.Text = text
        End Sub

        ' Refresh ----------------------------------------------------
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal myWidth As Integer)
            ' Font and colours are kept for Draw, which builds its own font from the Font stored
            ' here.
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor

            Me.Width = myWidth
            ' Height is the wrapped text height at this width plus 4 pixels of padding.
            Me.Height = Utilities.GetStringHeight(Me.Text, Me.Font, Me.Width) + 4
        End Sub

        ''' <summary>
        ''' The natural width of the text, never less than 50, so empty or short cells still get a
        ''' usable column.
        ''' </summary>
        Public Function TestWidth(ByVal font As Font) As Integer
            Dim myWidth As Integer = Utilities.GetStringWidth(Me.Text, font)
            If myWidth < 50 Then
                myWidth = 50
            End If

            Return myWidth
        End Function

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
        End Sub

        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        Public Sub ApplyFontColorChange(ByVal color As Color)
            Me.Color = color
        End Sub


        ' Draw ----------------------------------------------------
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                        ByVal zoom As Single, ByVal myStringFormat As StringFormat, _
                        ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            ' Brushes, pen, font and format are created on each call and disposed at the end.
            Dim brush As New SolidBrush(Me.Color)
            Dim keyBrush As New SolidBrush(Me.KeyColor)
            ' Font size is scaled by zoom so the text grows with the layout.
            Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

            ' Interior Rectangle  
            Dim interiorRectangle As RectangleF
            ' Positions are scaled by zoom before the offset is subtracted, so offsets are in
            ' zoomed units. For example, Left 100 at zoom 2 with offset 50 draws at x 150.
            Dim x As Single = Me.Left * zoom - offsetLeft
            Dim y As Single = Me.Top * zoom - offsetTop
            Dim width As Single = Me.Width * zoom
            Dim height As Single = Me.Height * zoom

            interiorRectangle = New RectangleF(x, y, width, height)


            ' The answer underline runs along the cell's bottom edge, from 2 units in on the left
            ' to 6 units short of the right edge.
            Dim horizontalX1 As Single = (Me.Left + 2) * zoom - offsetLeft
            Dim horizontalX2 As Single = (Me.Left + Me.Width - 6) * zoom - offsetLeft
            Dim horizontalY1 As Single = (Me.Top + Me.Height) * zoom - offsetTop
            Dim horizontalY2 As Single = (Me.Top + Me.Height) * zoom - offsetTop

            ' Line thickness scales with zoom.
            Dim thickness As Single = 1 * zoom
            Dim blackPen As New Pen(Color.Black, thickness)

            ' Works on a copy so that setting the alignment does not change the caller's format.
            Dim stringFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
            stringFormat.Alignment = Me.Alignment
            stringFormat.LineAlignment = StringAlignment.Near

            ' Answer cells show their underline when it is enabled, but show their text only when
            ' drawKey is set, and then in the key colour. Other cells always show their text in
            ' the font colour.
            If Me.IsAnswer Then
                If Me.AnswerLineVisible = True Then
                    graphics.DrawLine(blackPen, horizontalX1, horizontalY1, horizontalX2, horizontalY2)
                End If

                If drawKey Then
                    graphics.DrawString(Me.Text, font, keyBrush, x, y, stringFormat)
                End If
            Else

                ' Cell
                graphics.DrawString(Me.Text, font, brush, x, y, stringFormat)
            End If

            brush.Dispose()
            keyBrush.Dispose()
            font.Dispose()
            blackPen.Dispose()
            stringFormat.Dispose()
        End Sub

        ''' <summary>
        ''' A shallow copy, so the clone shares the same Font object as the original cell.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

End Class
