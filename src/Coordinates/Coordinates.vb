' Keeps a set of rectangular coordinates with two axis maxima, gives each coordinate a solution
' and a letter label, and writes the set to XML or reads it back. RectangularCoordinatesTable then
' lays those labels and solutions out as rows of cells: Refresh rebuilds every row from a value
' set and measures text to size the columns and rows, SetLocationLeft and SetLocationTop place the
' rows and cells, and Draw paints them scaled by a zoom factor. The value set's CalculateSolution
' must run before the table's Refresh, because rows copy each coordinate's Label and Solution at
' build time. Refresh must also come before placement and drawing, because it discards and
' rebuilds Rows.
Option Explicit On

Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace Coordinates


    ''' <summary>
    ''' A value set is the data side: its coordinates supply the text that
    ''' RectangularCoordinatesTable lays out and draws.
    ''' </summary>
    Public Class RectangularCoordinatesValueSet

        Implements ICloneable, IWriteRead

        ''' <summary>
        ''' The two axis maxima are written as the first two XML attributes, x first, and ReadXml
        ''' reads them back by position, not by name.
        ''' </summary>
        Private _yAxisMaxValue As Integer
        Private _xAxisMaxValue As Integer

        ''' <summary>
        ''' Clone copies this reference, so a cloned value set shares this collection with the
        ''' original.
        ''' </summary>
        Private _coordinates As New TCollection(Of RectangularCoordinate)

        Public Property YAxisMaxValue() As Integer
            Get
                Return _yAxisMaxValue
            End Get
            Set(ByVal value As Integer)
                _yAxisMaxValue = value
            End Set
        End Property

        Public Property XAxisMaxValue() As Integer
            Get
                Return _xAxisMaxValue
            End Get
            Set(ByVal value As Integer)
                _xAxisMaxValue = value
            End Set
        End Property

        Public Property Coordinates() As TCollection(Of RectangularCoordinate)
            Get
                Return _coordinates
            End Get
            Set(ByVal value As TCollection(Of RectangularCoordinate))
                _coordinates = value
            End Set
        End Property

        ''' <summary>
        ''' Each coordinate works out its own solution, and then its label comes from its one-based
        ''' position. The first coordinate gets GetLetterForNumber(1), the second
        ''' GetLetterForNumber(2), and so on. If the collection is reordered, the labels change on
        ''' the next call. An empty collection does nothing.
        ''' </summary>
        Public Sub CalculateSolution()
            For countCoordinates As Integer = 0 To Coordinates.Count - 1
                Coordinates(countCoordinates).CalculateSolution()

                Coordinates(countCoordinates).Label = GetLetterForNumber(
                       countCoordinates + 1)
            Next
        End Sub

        ''' <summary>
        ''' Writes &lt;valueSet xAxisMaxValue=".."
        ''' yAxisMaxValue=".."&gt;&lt;coordinates&gt;…&lt;/coordinates&gt;&lt;/valueSet&gt;, with
        ''' one element per coordinate supplied by the coordinate itself. A Nothing writer is
        ''' returned as is and nothing is written.
        ''' </summary>
        Public Function WriteXml(
           ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml

            If writer Is Nothing Then
                Return writer
            End If

            ' valueSet
            writer.WriteStartElement("valueSet")

            ' valueSet's attributes
            writer.WriteAttributeString("xAxisMaxValue", XAxisMaxValue)
            ' This attribute must stay second: ReadXml takes the first attribute as the x maximum
            ' and the next one as the y maximum.
            writer.WriteAttributeString("yAxisMaxValue", YAxisMaxValue)

            ' coordinates
            writer.WriteStartElement("coordinates")

            For countValues As Integer = 0 To Coordinates.Count - 1
                ' Each coordinate appends its own element inside <coordinates> and hands the
                ' writer back, so the elements come out in collection order.
                writer = Coordinates(countValues).WriteXml(writer)
            Next

            ' coordinates
            writer.WriteEndElement()
            ' valueSet
            writer.WriteEndElement()

            Return writer

        End Function


        ''' <summary>
        ''' The iterator must be positioned on the valueSet element, and its next selected node must
        ''' be the element whose element children are the coordinates. Read coordinates are
        ''' appended, so reading into a set that is not empty keeps the old entries ahead of the new
        ''' ones.
        ''' </summary>
        Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator Is Nothing Then
                Return
            End If

            ' The attributes are read by position, matching the order WriteXml uses. Renaming them
            ' does not matter, but swapping their order swaps the two maxima. CInt throws if the
            ' text is not numeric.
            iterator.Current.MoveToFirstAttribute()
            XAxisMaxValue = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            YAxisMaxValue = CInt(iterator.Current.Value)

            ' The navigator returns from the attribute to the valueSet element. MoveNext then
            ' advances the iterator to its next selected node, and the coordinates are read from
            ' there.
            iterator.Current.MoveToParent()
            iterator.MoveNext()

            'get the child nodes of the values
            Dim iteratorCoordinates As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            ' Each element child is handed to a fresh RectangularCoordinate, which reads its own
            ' content from the child iterator's current node.
            While iteratorCoordinates.MoveNext()
                'read each child node
                Dim newCoordinate As New RectangularCoordinate
                newCoordinate.ReadXml(iteratorCoordinates)

                Coordinates.Add(newCoordinate)

                'get back to coordinates element
                iteratorCoordinates.Current.MoveToParent()
            End While
        End Sub

        ''' <summary>
        ''' This is a shallow copy: the clone and the original share one Coordinates collection, so
        ''' adding or changing a coordinate in either one shows in both.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()

        End Function

    End Class


    ''' <summary>
    ''' Arranges a value set's labels and solutions into rows of columnsPerRow entries. Each entry
    ''' is a label cell followed by an answer cell, and every row and cell keeps its own position in
    ''' unzoomed units.
    ''' </summary>
    Public Class RectangularCoordinatesTable

        Implements ICloneable

        '   
        ' Inner Classes
        '   
        Private Class Row

            Implements ICloneable

            '   
            ' General constants
            '   
            Private m_columnSpacing As Integer

            '   
            ' General properties
            '   
            Private _index As Integer

            Public Property Index() As Integer
                Get
                    Return _index
                End Get
                Set(ByVal value As Integer)
                    _index = value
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

            Private _height As Integer

            Public Property Height() As Integer
                Get
                    Return _height
                End Get
                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

            Private _column1Width As Integer

            Public Property Column1Width() As Integer
                Get
                    Return _column1Width
                End Get
                Set(ByVal value As Integer)
                    _column1Width = value
                End Set
            End Property

            Private _column2Width As Integer

            Public Property Column2Width() As Integer
                Get
                    Return _column2Width
                End Get
                Set(ByVal value As Integer)
                    _column2Width = value
                End Set
            End Property

            Private _column3Width As Integer

            Public Property Column3Width() As Integer
                Get
                    Return _column3Width
                End Get
                Set(ByVal value As Integer)
                    _column3Width = value
                End Set
            End Property

            Private _column4Width As Integer

            Public Property Column4Width() As Integer
                Get
                    Return _column4Width
                End Get
                Set(ByVal value As Integer)
                    _column4Width = value
                End Set
            End Property

            ''' <summary>
            ''' Cells alternate: label, answer, label, answer. SetLocationLeft relies on this
            ''' pairing to know where one column ends.
            ''' </summary>
            Private _cells As New TCollection(Of Cell)

            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

            '   
            ' Public routines
            '   
            Public Sub New(ByVal coordinates As TCollection(Of RectangularCoordinate),
                           ByVal startCoordinate As Integer,
                           ByVal endCoordinate As Integer,
                           ByVal myWidth As Integer,
                           ByVal numberingWidth As Integer,
                           ByVal valueWidth As Integer,
                           ByVal columnSpacing As Integer)

                ' The constructor builds two cells for each coordinate from startCoordinate up to
                ' but not including endCoordinate. The first holds "Label =" at numberingWidth.
                ' The second holds Solution at valueWidth and is marked as the answer cell. The
                ' coordinates must already have their labels and solutions.
                Width = myWidth
                ' The column width given by the table. SetLocationLeft uses it to step to the next
                ' column after each answer cell.
                m_columnSpacing = columnSpacing

                Dim cell As Cell = Nothing

                'make sure the answer extension is always enough to reach the right edge of the column.
                Dim answerLineExtension As Integer =
                   columnSpacing - numberingWidth - 6

                ' Cell.Draw ends the answer line at the answer cell's Left plus this extension.
                ' The answer cell starts numberingWidth after the column start, so the line ends 6
                ' units before the next column. Example: with columnSpacing 150 and numberingWidth
                ' 30 the extension is 114; an answer cell at column start + 30 has its line end at
                ' column start + 144.
                For countCoordinates As Integer = startCoordinate To endCoordinate - 1
                    cell = New Cell
                    cell.Text = coordinates(countCoordinates).Label & " ="
                    cell.Width = numberingWidth
                    cell.Alignment = StringAlignment.Near
                    Cells.Add(cell)

                    cell = New Cell
                    cell.Text = coordinates(countCoordinates).Solution
                    cell.Width = valueWidth
                    cell.Alignment = StringAlignment.Near
                    ' IsAnswer decides three things: which cells get an answer line, which cells
                    ' use the key colour, and where a column ends during horizontal placement.
                    cell.IsAnswer = True
                    cell.AnswerLineExtension = answerLineExtension
                    Cells.Add(cell)

                Next

            End Sub

            ''' <summary>
            ''' Every cell takes the font, colours and task. The row height is the tallest cell plus
            ''' rowSpacing, so a row already contains the gap below it. Example: cell heights 18 and
            ''' 20 with rowSpacing 6 give Height 26.
            ''' </summary>
            Public Sub Refresh(
               ByVal font As Font,
               ByVal color As Color,
               ByVal keyColor As Color,
               ByVal task As Integer,
               ByVal rowSpacing As Integer)

                Dim maxCellHeight As Integer

                For countCell As Integer = 0 To Cells.Count - 1
                    Cells(countCell).Refresh(font, color, keyColor, _
                                             task)
                    ' Blank cells keep the height they had before, 0 on a new cell, so they never
                    ' make a row taller.
                    If Cells(countCell).Height > maxCellHeight Then
                        maxCellHeight = Cells(countCell).Height
                    End If
                Next

                Me.Height = maxCellHeight + rowSpacing

            End Sub

            Public Sub ApplyKeyColorChange(
               ByVal keyColor As Color)

                For Each cell As Cell In Cells
                    cell.ApplyKeyColorChange(keyColor)
                Next

            End Sub

            Public Sub ApplyFontColorChange(
                   ByVal color As Color)

                For Each cell As Cell In Cells
                    cell.ApplyFontColorChange(color)
                Next

            End Sub

            Public Sub SetAnswerLineOptions(
               ByVal answerLineOptions As AnswerLineProperties)

                For Each cell As Cell In Me.Cells
                    cell.SetAnswerLineOptions(answerLineOptions)
                Next

            End Sub

            ''' <summary>
            ''' Label cells start at their column's start, and each answer cell follows directly
            ''' after its label. After an answer cell the column start moves by m_columnSpacing,
            ''' whatever the answer cell's width. Example: with left 4, numberingWidth 30 and
            ''' spacing 150, the cells land at 4, 34, 154 and 184. A valueWidth wider than spacing
            ''' minus numberingWidth therefore runs into the next column.
            ''' </summary>
            Public Sub SetLocationLeft(
                    ByVal left As Integer)

                Me.Left = left

                Dim tempLeft As Integer = left

                For Each cell As Cell In Me.Cells
                    cell.SetLocationLeft(tempLeft)
                    tempLeft = tempLeft + cell.Width
                    If cell.IsAnswer = True Then
                        left = left + m_columnSpacing
                        tempLeft = left
                    End If
                Next

            End Sub

            ''' <summary>
            ''' Every cell in a row shares the row's top, so cells of different heights are
            ''' top-aligned.
            ''' </summary>
            Public Sub SetLocationTop(
               ByVal top As Integer)

                Me.Top = top

                For Each cell As Cell In Me.Cells
                    cell.SetLocationTop(top)
                Next

            End Sub

            ''' <summary>
            ''' Moves the row and its cells by the same amount, so the layout made by
            ''' SetLocationLeft stays intact.
            ''' </summary>
            Public Sub AdjustLocationLeft(
               ByVal leftAdjustment As Integer)

                Me.Left += leftAdjustment

                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationLeft(
                       leftAdjustment)
                Next

            End Sub

            ''' <summary>
            ''' Shifts the row and every cell vertically by the same delta, keeping them
            ''' top-aligned.
            ''' </summary>
            Public Sub AdjustLocationTop(
               ByVal topAdjustment As Integer)

                Me.Top += topAdjustment

                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationTop(
                       topAdjustment)
                Next

            End Sub


            ''' <summary>
            ''' Throws on a Nothing graphics before any cell is drawn. Each cell then scales and
            ''' offsets its own stored position.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics,
                            ByVal offsetLeft As Integer,
                            ByVal offsetTop As Integer,
                            ByVal zoom As Single,
                            ByVal myStringFormat As StringFormat,
                            ByVal drawKey As Boolean,
                            toPrinter As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                For Each cell As Cell In Cells
                    cell.Draw(graphics,
                       offsetLeft,
                       offsetTop,
                       zoom,
                       myStringFormat,
                       drawKey,
                       toPrinter)
                Next

            End Sub

            ''' <summary>
            ''' The cells are cloned one by one, so moving or recolouring the copied row leaves the
            ''' original alone. Each cell clone is shallow, so Font and AnswerLine objects are still
            ''' shared.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Dim newRow As Row =
                   CType(MemberwiseClone(), Row)

                Dim newCells As New TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    newCells.Add(CType(cell.Clone(), Cell))
                Next
                newRow.Cells = newCells

                Return newRow
            End Function

        End Class

        ''' <summary>
        ''' Emptied and rebuilt on every Refresh. Rows are created only there.
        ''' </summary>
        Private Rows As New TCollection(Of Row)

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

        '   
        ' Public routines
        '   
        Public Sub Refresh(
           ByVal valueSet As RectangularCoordinatesValueSet,
           ByVal font As Font,
           ByVal color As Color,
           ByVal keyColor As Color,
           ByVal gridSize As Integer,
           ByVal task As Integer,
           ByVal rowSpacing As Integer,
           ByVal columnsPerRow As Integer)

            ' Rebuilds the layout from scratch. It measures a label width and an answer width
            ' shared by all cells, splits the table width into equal columns, and builds and
            ' refreshes each row in turn to add up the total height. columnsPerRow must be
            ' positive: Width \ columnsPerRow throws DivideByZeroException for zero.
            MyColor = color
            ' A gridSize of 0 means no width was given, and the table falls back to 300.
            If gridSize = 0 Then
                Width = 300
            Else
                Width = gridSize
            End If

            Dim newRow As Row = Nothing
            Rows.Clear()

            ' Every label cell gets the width of the sample text "M = ", not the width of its own
            ' label, so all label columns line up.
            Dim numberingWidth As Integer = CInt(GetBufferedStringWidth("M = ", font))
            Dim coordinateString As String = String.Empty
            Dim coordinatePixelWidth As Integer

            'find the longest coordinate
            Dim maxCoordinatePixelWidth As Integer

            'find the width of each coordinate string
            For countCoordinates As Integer = 0 To valueSet.Coordinates.Count - 1
                ' The widest "(x, y)" rendering over all coordinates becomes the width of every
                ' answer cell, even though answer cells display Solution rather than this string.
                coordinateString = "(" & valueSet.Coordinates(countCoordinates).CoordinateX &
                                   ", " &
                                   valueSet.Coordinates(countCoordinates).CoordinateY &
                                   ")"
                coordinatePixelWidth = CInt(GetBufferedStringWidth(coordinateString,
                                                               font))


                If coordinatePixelWidth > maxCoordinatePixelWidth Then
                    maxCoordinatePixelWidth = coordinatePixelWidth

                End If

            Next

            Dim valueWidth As Integer = maxCoordinatePixelWidth

            Dim coordinateCount As Integer = valueSet.Coordinates.Count
            Dim rowCount As Integer =
               CInt(RoundToNextWholeNumber(coordinateCount / columnsPerRow))
            ' Integer division, so any remainder is dropped. Example: a width of 300 with 4
            ' columns gives 75 per column.
            Dim columnWidth As Integer = Width \ columnsPerRow
            Dim curCoordinate As Integer = 0
            Dim curHeight As Integer = 0

            For count As Integer = 0 To rowCount - 1
                'the last row takes only the remaining values
                If curCoordinate + columnsPerRow > coordinateCount - 1 Then
                    ' This branch runs once a full row would reach or pass the last index. Its end
                    ' value simplifies to coordinateCount, so the row takes every remaining
                    ' coordinate. Example: with 7 coordinates and 3 per row, the rows cover 0–2,
                    ' 3–5 and 6. With 6 coordinates the second row also comes here and takes 3–5.
                    newRow = New Row(valueSet.Coordinates,
                                     curCoordinate,
                                     curCoordinate + (coordinateCount - curCoordinate),
                                     Me.Width,
                                     numberingWidth,
                                     valueWidth,
                                     columnWidth)

                Else
                    newRow = New Row(valueSet.Coordinates,
                       curCoordinate,
                       curCoordinate + columnsPerRow,
                       Me.Width,
                       numberingWidth,
                       valueWidth,
                       columnWidth)

                End If

                ' Each row is refreshed as soon as it is built, because its height is needed for
                ' the running total.
                newRow.Refresh(font, color, keyColor, task, rowSpacing)
                curHeight += newRow.Height
                Rows.Add(newRow)
                ' The next row starts one full row further on, regardless of which branch built
                ' this one.
                curCoordinate += columnsPerRow
            Next

            ' Every row height includes the spacing below it, and the last row's spacing is not
            ' part of the table. Example: 3 rows of 20-unit text with spacing 10 add up to 90, so
            ' Height is 80.
            Height = curHeight - rowSpacing

        End Sub

        ''' <summary>
        ''' Only each cell's key colour changes; the layout is untouched, and the new colour shows
        ''' on the next Draw.
        ''' </summary>
        Public Sub ApplyKeyColorChange(
            ByVal keyColor As Color)

            For Each row As Row In Rows
                row.ApplyKeyColorChange(keyColor)
            Next

        End Sub

        ''' <summary>
        ''' Only each cell's font colour changes; positions and sizes stay as they are.
        ''' </summary>
        Public Sub ApplyFontColorChange(
             ByVal color As Color)

            For Each row As Row In Rows
                row.ApplyFontColorChange(color)
            Next

        End Sub

        ''' <summary>
        ''' Each answer cell stores its own clone of the options, so later changes to the passed
        ''' object do not reach the cells. With task 0, Draw reads these options from answer cells,
        ''' so this must run after Refresh and before drawing.
        ''' </summary>
        Public Sub SetAnswerLineOptions(
            ByVal answerLineOptions As AnswerLineProperties)

            For Each row As Row In Me.Rows
                row.SetAnswerLineOptions(answerLineOptions)
            Next

        End Sub

        Public Sub SetLocationLeft(
           ByVal left As Integer)

            ' A fixed inset of 4 units is added before placement, and every row starts at the same
            ' inset left edge.
            Dim leftAdjustment As Integer = 4

            Me.Left = left + leftAdjustment

            For Each row As Row In Me.Rows
                row.SetLocationLeft(
                   Me.Left)
            Next

        End Sub

        ''' <summary>
        ''' Rows are stacked one below another. Each row's height includes its spacing, so the gap
        ''' comes for free. The row heights come from Refresh, so Refresh must run first.
        ''' </summary>
        Public Sub SetLocationTop(
           ByVal top As Integer)

            Me.Top = top

            For Each row As Row In Me.Rows
                row.SetLocationTop(top)
                top += row.Height
            Next

        End Sub

        ''' <summary>
        ''' Moves the table, its rows and their cells by the same horizontal delta without laying
        ''' them out again.
        ''' </summary>
        Public Sub AdjustLocationLeft(
            ByVal leftAdjustment As Integer)

            Me.Left += leftAdjustment

            For Each row As Row In Me.Rows
                row.AdjustLocationLeft(
                leftAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' Moves the table, its rows and their cells by the same vertical delta, so the row gaps
        ''' are kept.
        ''' </summary>
        Public Sub AdjustLocationTop(
            ByVal topAdjustment As Integer)

            Me.Top += topAdjustment

            For Each row As Row In Me.Rows
                row.AdjustLocationTop(
                topAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' Delegates to each row. When there are no rows nothing is drawn, and graphics is not
        ''' checked.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics,
                        ByVal offsetLeft As Integer,
                        ByVal offsetTop As Integer,
                        ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat,
                        ByVal drawKey As Boolean,
                        toPrinter As Boolean)

            For Each row As Row In Rows
                row.Draw(graphics,
                   offsetLeft,
                   offsetTop,
                   zoom,
                   myStringFormat,
                   drawKey,
                   toPrinter)
            Next

        End Sub


        ''' <summary>
        ''' Rows, and the cells inside them, are cloned, so moving the copy leaves the original
        ''' table in place.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim newTable As RectangularCoordinatesTable =
                CType(MemberwiseClone(), RectangularCoordinatesTable)

            Dim newRows As New TCollection(Of Row)
            For Each row As Row In Me.Rows
                newRows.Add(CType(row.Clone(), Row))
            Next
            newTable.Rows = newRows

            Return newTable

        End Function


        ''' <summary>
        ''' One piece of text with its own position, size, colours and an optional answer line. It
        ''' draws itself scaled by zoom and shifted by the drawing offsets.
        ''' </summary>
        Private Class Cell

            Implements ICloneable

            ''' <summary>
            ''' Set by Refresh. In Draw, a value of 0 turns on answer-line and key handling; any
            ''' other value draws every cell's text in the font colour.
            ''' </summary>
            Private m_task As Integer

            '   
            ' Content properties
            '   
            Private _index As Integer

            Public Property Index() As Integer
                Get
                    Return _index
                End Get
                Set(ByVal value As Integer)
                    _index = value
                End Set
            End Property

            ''' <summary>
            ''' Starts empty so that Refresh can call Trim on a cell whose text was never set.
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

            '   
            ' Appearance-oriented properties
            '   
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

            Private _isAnswer As Boolean

            Public Property IsAnswer() As Boolean
                Get
                    Return _isAnswer
                End Get
                Set(ByVal value As Boolean)
                    _isAnswer = value
                End Set
            End Property

            Private _alignment As StringAlignment = StringAlignment.Near

            Public Property Alignment() As StringAlignment
                Get
                    Return _alignment
                End Get
                Set(ByVal value As StringAlignment)
                    _alignment = value
                End Set
            End Property

            ''' <summary>
            ''' Stays Nothing on label cells, because SetAnswerLineOptions copies the options only
            ''' into answer cells.
            ''' </summary>
            Private _answerLine As AnswerLineProperties

            Public Property AnswerLine() As AnswerLineProperties
                Get
                    Return _answerLine
                End Get
                Set(ByVal value As AnswerLineProperties)
                    _answerLine = value
                End Set
            End Property

            ''' <summary>
            ''' The distance from the cell's Left to the right end of its answer line, in unzoomed
            ''' units.
            ''' </summary>
            Private _answerLineExtension As Integer

            Public Property AnswerLineExtension() As Integer
                Get
                    Return _answerLineExtension
                End Get
                Set(ByVal value As Integer)
                    _answerLineExtension = value
                End Set
            End Property

            '   
            ' Public routines
            '   

            Public Sub New()
                'intentionally left blank
            End Sub

            Public Sub Refresh(
               ByVal font As Font,
               ByVal color As Color,
               ByVal keyColor As Color,
               ByVal task As Integer)

                '   
                ' Set the cell's font and color
                '   
                Me.Font = font
                ' The font and colours are only stored here; Draw builds its own zoomed font from
                ' them each time.
                Me.Color = color
                Me.KeyColor = keyColor
                Me.m_task = task

                ' Blank text leaves Height unchanged, so a blank cell does not make its row
                ' taller.
                If Text.Trim() <> String.Empty Then
                    Me.Height = GetSingleLineStringHeight(Text, Me.Font)
                End If

            End Sub

            Public Sub SetLocationLeft(
               ByVal left As Integer)

                Me.Left = left

            End Sub

            Public Sub SetLocationTop(
               ByVal top As Integer)

                Me.Top = top

            End Sub

            Public Sub AdjustLocationLeft(
               ByVal leftAdjustment As Integer)

                Me.Left += leftAdjustment

            End Sub

            Public Sub AdjustLocationTop(
               ByVal topAdjustment As Integer)

                Me.Top += topAdjustment

            End Sub

            Public Sub ApplyKeyColorChange(
                ByVal keyColor As Color)

                Me.KeyColor = keyColor

            End Sub

            Public Sub ApplyFontColorChange(
                ByVal color As Color)

                Me.Color = color

            End Sub

            Public Sub SetAnswerLineOptions(
               ByVal answerLineOptions As AnswerLineProperties)

                ' The options are cloned so each answer cell owns its copy. Label cells ignore the
                ' call.
                If Me.IsAnswer = True Then
                    Me.AnswerLine = CType(answerLineOptions.Clone(), AnswerLineProperties)
                End If

            End Sub

            ''' <summary>
            ''' Positions are scaled by zoom and then shifted by the offsets. Example: Left 100 with
            ''' zoom 1.5 and offsetLeft 20 draws at x 130. A Nothing graphics or string format
            ''' throws before anything is drawn.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics,
                            ByVal offsetLeft As Integer,
                            ByVal offsetTop As Integer,
                            ByVal zoom As Single,
                            ByVal myStringFormat As StringFormat,
                            ByVal drawKey As Boolean,
                            ByVal toPrinter As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                ' The brushes and the zoomed font are created on every call and disposed at the
                ' end of this method.
                Dim cellBrush As New SolidBrush(Me.Color)
                Dim keyBrush As New SolidBrush(Me.KeyColor)
                Dim cellFont As Font =
                   New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                Dim zoomedLeft As Single = Me.Left * zoom - offsetLeft
                Dim zoomedTop As Single = Me.Top * zoom - offsetTop
                Dim zoomedWidth As Single = Me.Width * zoom
                Dim zoomedHeight As Single = Me.Height * zoom
                Dim zoomedAnswerLeft, zoomedAnswerExtension, zoomedAnswerTop,
                   zoomedAnswerBottom As Single
                Dim pen As Pen = Nothing

                '   
                ' Get the zoomed answer line dimensions
                '   
                If Not (Me.AnswerLine Is Nothing) Then
                    ' The answer line starts 2 units inside the cell and lies along the cell's
                    ' bottom edge; its top and bottom are equal, so it is horizontal. Example:
                    ' Left 40, Top 10, Height 20 and extension 114 at zoom 1 with no offsets give
                    ' a line from (42, 30) to (154, 30).
                    zoomedAnswerLeft = (Me.Left + 2) * zoom - offsetLeft
                    zoomedAnswerExtension = (Me.Left + Me.AnswerLineExtension) * zoom -
                                            offsetLeft
                    zoomedAnswerTop = (Me.Top + Me.Height) * zoom - offsetTop
                    zoomedAnswerBottom = (Me.Top + Me.Height) * zoom - offsetTop

                    ' The pen width is scaled with zoom so the line keeps its weight relative to
                    ' the text. The pen exists only when AnswerLine is set.
                    pen = New Pen(Me.AnswerLine.MyAnswerLineColor,
                                  Me.AnswerLine.MyAnswerLineWidth * zoom)
                    pen.DashStyle = Me.AnswerLine.MyAnswerLineDashStyle
                End If

                '   
                ' Create the modified string format for the current cell
                '   
                Dim cellStringFormat As StringFormat = CType(myStringFormat.Clone(), StringFormat)
                ' The caller's format is cloned so that setting this cell's alignment does not
                ' change it for other cells.
                cellStringFormat.Alignment = Me.Alignment

                cellStringFormat.LineAlignment = StringAlignment.Near

                ' With task 0, an answer cell gets its answer line if the line is visible. Its
                ' text is drawn, in the key colour, only when drawKey is set. In this branch
                ' AnswerLine must not be Nothing on answer cells.
                If m_task = 0 Then
                    If Me.IsAnswer = True Then
                        If Me.AnswerLine.MyAnswerLineVisibility = True Then
                            graphics.DrawLine(pen,
                                    zoomedAnswerLeft,
                                    zoomedAnswerTop,
                                    zoomedAnswerExtension,
                                    zoomedAnswerBottom)
                        End If

                        If drawKey = True Then
                            graphics.DrawString(Me.Text,
                                    cellFont,
                                    keyBrush,
                                    zoomedLeft,
                                    zoomedTop,
                                    cellStringFormat)
                        End If

                    Else
                        ' Label cells are always drawn in the font colour.
                        graphics.DrawString(Me.Text,
                               cellFont,
                               cellBrush,
                               zoomedLeft,
                               zoomedTop,
                               cellStringFormat)
                    End If
                Else
                    ' For any task other than 0, answer cells too are drawn as plain text in the
                    ' font colour, with no answer line, whatever drawKey says.
                    graphics.DrawString(Me.Text,
                           cellFont,
                           cellBrush,
                           zoomedLeft,
                           zoomedTop,
                           cellStringFormat)
                End If

                ' Frees the GDI objects made in this call. The Nothing checks are there because
                ' the pen is created only for cells that have an answer line.
                If Not (cellBrush Is Nothing) Then
                    cellBrush.Dispose()

                End If
                If Not (keyBrush Is Nothing) Then
                    keyBrush.Dispose()
                End If
                If Not (cellFont Is Nothing) Then
                    cellFont.Dispose()
                End If
                If Not (pen Is Nothing) Then
                    pen.Dispose()
                End If
                cellStringFormat.Dispose()

            End Sub

            ''' <summary>
            ''' This is a shallow copy: the clone shares its Font and AnswerLine objects with the
            ''' original, while its position and size fields are copied.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return MemberwiseClone()
            End Function

        End Class

    End Class


End Namespace
