''' <summary>
''' Holds the numbers of a square multiplication box and the products that form its answers. Build
''' lays out one Cell object per grid position and shares it among Cells, its Row and its Column.
''' ApplyValues then fills in the values and marks some cells as answers, and CalculateAnswers
''' multiplies along the columns, the rows and both diagonals into the answer cells. Clone copies
''' the grid and keeps that sharing. WriteXml and ReadXml save and restore only each cell's Value
''' and Answer and match cells by position in Cells, so ReadXml needs a table already built to the
''' same size.
''' </summary>
Public Class MultiplicationBoxValuesTable
    Implements ICloneable

    ''' <summary>
    ''' Columns, Rows and Cells hold the same Cell objects, so a value set through one list shows in
    ''' the others. Cells is in row-major order, which matches each cell's Index.
    ''' </summary>
    Public Columns As New MyCollections.TCollection(Of Column)
    Public Rows As New MyCollections.TCollection(Of Row)
    Public Cells As New MyCollections.TCollection(Of Cell)
    ''' <summary>
    ''' AnswerColumn holds one cell per row for that row's product, and AnswerRow holds one cell per
    ''' column for that column's product. Build recreates both lists and CalculateAnswers fills
    ''' them.
    ''' </summary>
    Public AnswerColumn As New Column
    Public AnswerRow As New Row
    ''' <summary>
    ''' These hold the products along the two diagonals. Build does not reset them; only
    ''' CalculateAnswers sets their Value.
    ''' </summary>
    Public AnswerDiagonalDown As New Cell
    Public AnswerDiagonalUp As New Cell

    Public Class Column
        Implements ICloneable

        Public Property Cells As New ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Cell)

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' MemberwiseClone alone would share the Cells list with the original. Swapping in a
            ' list of cloned cells gives the copy fresh cells that belong to no Row.
            Dim c As Column = Me.MemberwiseClone
            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Cells
                newCells.Add(cell.Clone)
            Next
            c.Cells = newCells

            Return c

        End Function

    End Class

    Public Class Row
        Implements ICloneable

        Public Property Cells As New ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of Cell)

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' Copies the same way as Column.Clone: each cell is cloned, so the copy's cells are
            ' detached from the original's column lists.
            Dim r As Row = Me.MemberwiseClone
            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Cells
                newCells.Add(cell.Clone)
            Next
            r.Cells = newCells

            Return r

        End Function

    End Class

    Public Class Cell
        Implements ICloneable

        Public Property Index As Integer
        Public Property ColumnIndex As Integer
        Public Property RowIndex As Integer
        Public Property Value As Decimal
        Public Property Answer As Boolean

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' Every property is a value type (Integer, Decimal, Boolean), so the shallow
            ' MemberwiseClone already yields an independent cell.
            Return Me.MemberwiseClone

        End Function

        ''' <summary>
        ''' Writes an empty cell element whose value and answer attributes are the strings VB
        ''' converts Value and Answer to. Index and the row and column indexes are not saved; they
        ''' come from Build instead. It returns the same writer and does nothing when the writer is
        ''' Nothing.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer IsNot Nothing Then

                writer.WriteStartElement("cell")
                writer.WriteAttributeString("value", Value)
                writer.WriteAttributeString("answer", Answer)
                writer.WriteEndElement()

            End If

            Return writer

        End Function

        ''' <summary>
        ''' Reads the attributes by position, the first as Value and the next as Answer, so it
        ''' relies on WriteXml writing value before answer. The strings are converted implicitly to
        ''' Decimal and Boolean.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator IsNot Nothing Then

                Dim i As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                i.Current.MoveToFirstAttribute()
                Value = i.Current.Value

                i.Current.MoveToNextAttribute()
                Answer = i.Current.Value

                ' Moves the navigator from the attribute back to the cell element.
                i.Current.MoveToParent()

            End If

        End Sub

    End Class

    ''' <summary>
    ''' Makes a grid of (boxSize + 2) by (boxSize + 2) cells; for a boxSize of 3 that is 5 columns,
    ''' 5 rows and 25 cells. Each call starts from cleared lists, so cells from an earlier call are
    ''' dropped.
    ''' </summary>
    Public Sub Build(ByVal boxSize As Integer)

        Columns.Clear()
        Rows.Clear()
        Cells.Clear()
        AnswerRow.Cells.Clear()
        AnswerColumn.Cells.Clear()

        Dim c As Column
        For i As Integer = 0 To boxSize + 1
            c = New Column
            Columns.Add(c)
        Next

        Dim r As Row
        For i As Integer = 0 To boxSize + 1
            r = New Row
            Rows.Add(r)
        Next

        ' Counting across each row before moving down gives Index = rowCounter * Columns.Count +
        ' columnCounter. For example, row 1, column 2 of a 5-wide grid gets 7, which is also the
        ' cell's position in Cells, and Clone depends on that.
        Dim aCellCounter As Integer
        Dim cell As Cell
        For rowCounter As Integer = 0 To Rows.Count - 1
            For columnCounter As Integer = 0 To Columns.Count - 1

                cell = New Cell

                cell.RowIndex = rowCounter
                Rows(rowCounter).Cells.Add(cell)

                cell.ColumnIndex = columnCounter
                Columns(columnCounter).Cells.Add(cell)

                cell.Index = aCellCounter
                aCellCounter += 1

                Cells.Add(cell)

            Next
        Next

        ' answer block here
        For columnCounter As Integer = 0 To Columns.Count - 1
            ' Adds one answer cell per column, keyed by ColumnIndex, to receive that column's
            ' product.
            cell = New Cell
            cell.ColumnIndex = columnCounter
            AnswerRow.Cells.Add(cell)
        Next

        For i As Integer = 0 To Rows.Count - 1
            ' Adds one answer cell per row, keyed by RowIndex, to receive that row's product.
            cell = New Cell
            cell.RowIndex = i
            AnswerColumn.Cells.Add(cell)

        Next

    End Sub

    ''' <summary>
    ''' Gives every cell a random value, then marks a share of the cells as answers. hiddenPercent
    ''' picks that share, with 0 through 7 standing for 10% through 80%. Cells already marked are
    ''' never set back to False here.
    ''' </summary>
    Public Sub ApplyValues(ByVal rangeLow As Integer, rangeHigh As Integer, ByVal hiddenPercent As Integer, myRandom As Random, myDistribution As Enumerations.DistributionEnumeration, ByVal myDecimals As String)

        Dim digit As Decimal
        Dim decimal_point_spots As Integer
        Dim decimal_Multiplier As Decimal
        Dim decimalMultipliers() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(myDecimals, 100)
        Dim myRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(rangeLow, rangeHigh)
        For Each tableCell As MultiplicationBoxValuesTable.Cell In Cells
            ' Each value is a random integer from the range times a multiplier picked from
            ' decimalMultipliers by GetRandomCounter100, so myDecimals shapes which values can
            ' occur.
            digit = MyMath.Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, myDistribution, myRanges)
            decimal_Multiplier = decimalMultipliers(MyMath.Utilities.GetRandomCounter100())
            decimal_point_spots = MyMath.Utilities.GetNumberOfDecimalPlaces(decimal_Multiplier)

            tableCell.Value = digit * decimal_Multiplier

        Next
        ' Provides one scrambled integer per cell, used to choose which cells become answers.
        Dim maxValue As Integer = Columns.Count * Rows.Count
        Dim scrambled As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(maxValue)

        Dim percentThreshold As Single
        ' A hiddenPercent outside 0 to 7 leaves the threshold at 0, so the cut-off below becomes
        ' -1.
        Select Case hiddenPercent
            Case 0 : percentThreshold = 0.1
            Case 1 : percentThreshold = 0.2
            Case 2 : percentThreshold = 0.3
            Case 3 : percentThreshold = 0.4
            Case 4 : percentThreshold = 0.5
            Case 5 : percentThreshold = 0.6
            Case 6 : percentThreshold = 0.7
            Case 7 : percentThreshold = 0.8
        End Select

        For x As Integer = 0 To Cells.Count - 1

            ' A cell is marked when its scrambled number is below maxValue * threshold - 1. For 25
            ' cells and a hiddenPercent of 2, the cut-off is 25 * 0.3 - 1 = 6.5.
            If scrambled(x) < (maxValue * percentThreshold) - 1 Then
                Cells(x).Answer = True
            End If

        Next

    End Sub

    ''' <summary>
    ''' Multiplies every cell, whether marked as an answer or not, along each column, each row and
    ''' both diagonals. The diagonal loops assume as many rows as columns, which Build gives.
    ''' </summary>
    Public Sub CalculateAnswers()

        Dim product As Decimal
        ' goes through columns

        For i As Integer = 0 To Columns.Count - 1
            ' Starting at 1 makes an empty line give a product of 1.
            product = 1

            For j As Integer = 0 To Rows.Count - 1

                ' Rows(j).Cells(i) walks down column i, so AnswerRow gets the column products.
                product *= Rows(j).Cells(i).Value

            Next
            AnswerRow.Cells(i).Value = product
        Next

        ' goes through rows

        For i As Integer = 0 To Rows.Count - 1
            product = 1

            For j As Integer = 0 To Columns.Count - 1

                ' Columns(j).Cells(i) walks across row i, so AnswerColumn gets the row products.
                product *= Columns(j).Cells(i).Value

            Next
            AnswerColumn.Cells(i).Value = product
        Next

        ' diagonals 

        product = 1

        ' upper left going down
        For i As Integer = 0 To Columns.Count - 1

            ' Rows(i).Cells(i) runs from the top left to the bottom right.
            product *= Rows(i).Cells(i).Value

        Next
        AnswerDiagonalDown.Value = product

        'bottom left going up
        product = 1
        ' e counts up from the bottom row while i moves right; in a 5-by-5 grid it visits rows 4,
        ' 3, 2, 1 and 0 in columns 0 to 4.
        Dim e As Integer = Rows.Count - 1
        For i As Integer = 0 To Columns.Count - 1

            product *= Rows(e).Cells(i).Value
            e -= 1

        Next
        AnswerDiagonalUp.Value = product

    End Sub

    ''' <summary>
    ''' The copy gets its own Cell objects, each shared by its row, its column and Cells as in
    ''' Build, so a change made through one list shows in the others.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' MemberwiseClone still shares every list and answer object with the original, so each one
        ' is replaced below.
        Dim newTable As MultiplicationBoxValuesTable = Me.MemberwiseClone

        Dim newCells As MyCollections.TCollection(Of Cell) = CType(Cells.Clone, MyCollections.TCollection(Of Cell))
        newTable.Cells = newCells

        ' Build numbers the cells in the order of Cells, so Index finds each cell's copy.
        Dim newColumns As New MyCollections.TCollection(Of Column)
        For Each column As Column In Columns
            Dim newColumn As New Column
            For Each cell As Cell In column.Cells
                ' Looks up the copied cell by Index instead of cloning again, so the new column
                ' holds the same objects as newCells.
                newColumn.Cells.Add(newCells(cell.Index))
            Next
            newColumns.Add(newColumn)
        Next
        newTable.Columns = newColumns

        Dim newRows As New MyCollections.TCollection(Of Row)
        For Each row As Row In Rows
            Dim newRow As New Row
            For Each cell As Cell In row.Cells
                newRow.Cells.Add(newCells(cell.Index))
            Next
            newRows.Add(newRow)
        Next
        newTable.Rows = newRows

        ' Column.Clone and Row.Clone deep-copy the answer lists and Cell.Clone copies the diagonal
        ' cells, so the copy's answers are independent.
        newTable.AnswerColumn = AnswerColumn.Clone
        newTable.AnswerRow = AnswerRow.Clone
        newTable.AnswerDiagonalDown = AnswerDiagonalDown.Clone
        newTable.AnswerDiagonalUp = AnswerDiagonalUp.Clone

        Return newTable

    End Function

    ''' <summary>
    ''' Writes a valuesTable element with one cell element per entry of Cells, in Cells order.
    ''' Answer cells are not written, so CalculateAnswers has to run after reading to restore them.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("valuesTable")

            For Each cell As Cell In Cells
                cell.WriteXml(writer)
            Next

            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Walks the child elements of the current node and hands each to the cell at the same
    ''' position. The table must already hold at least that many cells, for example from Build with
    ''' the same box size.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            Dim i As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If i.Count > 0 Then

                Dim z As Integer
                Do While i.MoveNext
                    ' Passes the children iterator itself, whose Current is the cell element being
                    ' read.
                    Cells(z).ReadXml(i)
                    z += 1
                Loop

            End If

        End If

    End Sub

End Class
