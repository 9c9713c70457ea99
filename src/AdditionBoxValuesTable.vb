' Holds the numbers of an addition-box grid and the totals worked out from them. Build lays out a
' square grid of cell objects, and each cell is shared by the flat Cells list, one Row and one
' Column. It also creates separate answer cells for each column total, each row total and the two
' diagonals. ApplyValues fills the grid with random values and marks a share of cells as Answer,
' and CalculateAnswers sums the grid into the answer cells, so the calls run Build, then
' ApplyValues, then CalculateAnswers. Clone and ReadXml rely on each cell's Index matching its
' position in Cells, which Build sets.
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.Xml
Imports System.Globalization

Public Class AdditionBoxValuesTable
    Implements ICloneable, IDisposable
    ''' <summary>
    ''' One entry per grid column, holding the same cell objects that appear in Rows and Cells
    ''' rather than copies.
    ''' </summary>
    Public Columns As TCollection(Of Column)
    Public Rows As TCollection(Of Row)
    ''' <summary>
    ''' Flat list of every grid cell in row-major order; after Build a cell's position here equals
    ''' its Index.
    ''' </summary>
    Public Cells As TCollection(Of Cell)
    ''' <summary>
    ''' One cell per grid row; CalculateAnswers puts that row's sum in it.
    ''' </summary>
    Public AnswerColumn As Column
    ''' <summary>
    ''' One cell per grid column; CalculateAnswers puts that column's sum in it.
    ''' </summary>
    Public AnswerRow As Row
    ''' <summary>
    ''' Sum of the diagonal from top-left to bottom-right.
    ''' </summary>
    Public AnswerDiagonalDown As Cell
    ''' <summary>
    ''' Sum of the diagonal from bottom-left to top-right.
    ''' </summary>
    Public AnswerDiagonalUp As Cell

    Public Class Column
        Implements ICloneable, IDisposable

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
            _cells = New TCollection(Of Cell)
        End Sub

        ''' <summary>
        ''' Deep copy: each cell is cloned, so the copy shares no cell with the original and also
        ''' loses any link to a table's Rows or Cells; the table's Clone rebuilds that link itself.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj As Column
            Dim cloneObj As Cell
            obj = CType(Me.MemberwiseClone, Column)
            'reinstantiate members
            Dim clones As New TCollection(Of Cell)
            For Each cloneObj In Cells
                clones.Add(CType(cloneObj.Clone, Cell))
            Next
            obj.Cells = clones
            Return obj
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes repeat calls harmless, and the cell collection is disposed only on an
            ' explicit Dispose.
            If Not Me.disposedValue Then
                If disposing Then
                    _cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    Public Class Row
        Implements ICloneable, IDisposable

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
            _cells = New TCollection(Of Cell)
        End Sub

        ''' <summary>
        ''' Same deep copy as Column.Clone: the copy gets its own cloned cells.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj As Row
            Dim cloneObj As Cell
            obj = CType(Me.MemberwiseClone, Row)
            'reinstantiate members
            Dim clones As New TCollection(Of Cell)
            For Each cloneObj In Cells
                clones.Add(CType(cloneObj.Clone, Cell))
            Next
            obj.Cells = clones
            Return obj
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    Public Sub New()
        Columns = New TCollection(Of Column)
        Rows = New TCollection(Of Row)
        Cells = New TCollection(Of Cell)
        AnswerColumn = New Column
        AnswerRow = New Row
        AnswerDiagonalDown = New Cell
        AnswerDiagonalUp = New Cell
    End Sub

    ''' <summary>
    ''' Clearing first lets the same table be rebuilt for a new size.
    ''' </summary>
    Public Sub Build(ByVal boxSize As Integer)
        Columns.Clear()
        Rows.Clear()
        Cells.Clear()
        AnswerRow.Cells.Clear()
        AnswerColumn.Cells.Clear()
        Dim column As Column
        Dim row As Row
        Dim cell As Cell
        Dim cellIndex As Integer
        ' The loops run from 0 to boxSize + 1, so the grid has boxSize + 2 columns and rows;
        ' boxSize 3 gives a 5 by 5 grid of 25 cells.
        For count As Integer = 0 To boxSize + 1
            column = New Column
            Columns.Add(column)
        Next
        For count As Integer = 0 To boxSize + 1
            row = New Row
            Rows.Add(row)
        Next
        ' Index counts row-major, so in a 5 by 5 grid the cell at row 2, column 3 gets Index 2 * 5
        ' + 3 = 13.
        For rowIndex As Integer = 0 To Rows.Count - 1
            For columnIndex As Integer = 0 To Columns.Count - 1
                cell = New Cell
                cell.RowIndex = rowIndex
                ' The same cell object goes into its row, its column and Cells, so a value set
                ' through one list is seen through the others.
                Rows(rowIndex).Cells.Add(cell)
                cell.ColumnIndex = columnIndex
                Columns(columnIndex).Cells.Add(cell)
                cell.Index = cellIndex
                cellIndex += 1
                Cells.Add(cell)
            Next
        Next
        ' Answer cells are new objects outside Cells; AnswerRow gets one per column and
        ' AnswerColumn one per row, and only the matching index is set on each.
        For columnIndex As Integer = 0 To Columns.Count - 1
            cell = New Cell
            cell.ColumnIndex = columnIndex
            AnswerRow.Cells.Add(cell)
        Next
        For rowIndex As Integer = 0 To Rows.Count - 1
            cell = New Cell
            cell.RowIndex = rowIndex
            AnswerColumn.Cells.Add(cell)
        Next

    End Sub

    'apply values, optionally randomize
    Public Sub ApplyValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal hiddenPercent As Integer,
                           ByVal myRandom As Random, ByVal myDistribution As DistributionEnumeration, ByVal myDecimals As String)
        Dim val As Decimal
        Dim dec As Decimal
        Dim digits As Integer
        ' A 100-entry table of multipliers built from myDecimals; a random index into it is chosen
        ' for each cell below.
        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(myDecimals, 100)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLow, rangeHigh)
        For Each cell As Cell In Cells
            ' The integer part is drawn between rangeLow and rangeHigh under myDistribution, using
            ' the digit ranges prepared once above.
            val = Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, myDistribution, ranges)
            dec = decimalMultipliers(Utilities.GetRandomCounter100) 'pick a multiplier from the distributed decimal multipliers
            digits = Utilities.GetNumberOfDecimalPlaces(dec) 'number of decimal places of the multiplier
            ' The picked multiplier scales the integer, so a multiplier of 0.1 turns 7 into 0.7;
            ' Decimal.Multiply keeps the exact decimal result.
            cell.Value = System.Decimal.Multiply(val, dec)
        Next
        ' Equals Cells.Count after Build, so each cell has one scrambled number.
        Dim totalScrambleCount As Integer = Columns.Count * Rows.Count
        Dim scrambles As TCollection(Of Integer) = Utilities.GetScrambledIntegers(totalScrambleCount)
        'randomly and evenly select from scrambles (at least 10% hidden)
        Dim percentHidden As Single
        ' hiddenPercent is a level from 0 to 7 giving 10% to 80%; any other value leaves
        ' percentHidden at 0, which makes the threshold below -1.
        Select Case hiddenPercent
            Case 0
                percentHidden = 0.1
            Case 1
                percentHidden = 0.2
            Case 2
                percentHidden = 0.3
            Case 3
                percentHidden = 0.4
            Case 4
                percentHidden = 0.5
            Case 5
                percentHidden = 0.6
            Case 6
                percentHidden = 0.7
            Case 7
                percentHidden = 0.8
        End Select
        For count As Integer = 0 To Cells.Count - 1
            ' A cell is marked when its scrambled number is below total * percent - 1; for 25
            ' cells at level 3 (0.4) the threshold is 9, and at level 0 it is 1.5. Cells that are
            ' not marked keep their earlier Answer setting.
            If scrambles(count) < (((totalScrambleCount * percentHidden) - 1)) Then
                Cells(count).Answer = True
            End If
        Next
    End Sub

    'calculate answers
    Public Sub CalculateAnswers()
        Dim runningTotal As Decimal
        Dim upperDiag As Integer
        ' Adds each column down all its rows, so AnswerRow.Cells(c) ends up as the total of column
        ' c.
        For columnIndex As Integer = 0 To Columns.Count - 1
            runningTotal = 0
            For rowIndex As Integer = 0 To Rows.Count - 1
                runningTotal = System.Decimal.Add(runningTotal, Rows(rowIndex).Cells(columnIndex).Value)
            Next
            AnswerRow.Cells(columnIndex).Value = runningTotal
        Next
        ' Adds each row across all its columns, so AnswerColumn.Cells(r) ends up as the total of
        ' row r.
        For rowIndex As Integer = 0 To Rows.Count - 1
            runningTotal = 0
            For columnIndex As Integer = 0 To Columns.Count - 1
                runningTotal = System.Decimal.Add(runningTotal, Columns(columnIndex).Cells(rowIndex).Value)
            Next
            AnswerColumn.Cells(rowIndex).Value = runningTotal
        Next
        'diagonals
        runningTotal = 0
        ' Visits (0,0), (1,1) and so on; using count for both the row and the column relies on the
        ' grid being square, as Build makes it.
        For count As Integer = 0 To Columns.Count - 1
            runningTotal = System.Decimal.Add(runningTotal, Rows(count).Cells(count).Value)
        Next
        AnswerDiagonalDown.Value = runningTotal

        runningTotal = 0
        ' Starts at the bottom row and climbs one row per column; in a 5 by 5 grid it visits
        ' (4,0), (3,1), (2,2), (1,3) and (0,4).
        upperDiag = Rows.Count - 1
        For count As Integer = 0 To Columns.Count - 1
            runningTotal = System.Decimal.Add(runningTotal, Rows(upperDiag).Cells(count).Value)
            upperDiag -= 1
        Next
        AnswerDiagonalUp.Value = runningTotal
    End Sub

#Region "Cell Class"
    ''' <summary>
    ''' One grid or answer position: where it sits, its number, and whether ApplyValues marked it as
    ''' an answer.
    ''' </summary>
    Public Class Cell
        Implements ICloneable, IDisposable
        Private _index As Integer
        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _value As Decimal
        Private _answer As Boolean
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property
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
        Public Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal value As Decimal)
                _value = value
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

        ''' <summary>
        ''' MemberwiseClone gives a full copy here because every field is a value type.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return CType(Me.MemberwiseClone, Cell)
        End Function

        ''' <summary>
        ''' Writes one cell element with the value attribute first and the answer attribute second.
        ''' ReadXml reads them back by position, so this order must stay. Answer goes through CStr,
        ''' giving True or False. Index and position are not written; they come from the element
        ''' order against an already built table.
        ''' </summary>
        Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("cell")
                ' The value is written with the invariant culture, so any culture can read it back.
                writer.WriteAttributeString("value", Me.Value.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("answer", CStr(Me.Answer))
                writer.WriteEndElement() 'cell
            End If
            Return writer
        End Function
        Public Sub ReadXml(iterator As XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                Dim workIterator As XPath.XPathNodeIterator
                workIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                workIterator.Current.MoveToFirstAttribute()
                Dim parsedValue As Decimal
                ' Parsing with the invariant culture first matches how WriteXml writes; the CType
                ' fallback converts with the current culture and throws if that also fails.
                If Decimal.TryParse(workIterator.Current.Value, NumberStyles.Float, CultureInfo.InvariantCulture, parsedValue) Then
                    Me.Value = parsedValue
                Else
                    Me.Value = CType(workIterator.Current.Value, Decimal)
                End If
                workIterator.Current.MoveToNextAttribute()
                ' Converts the written True or False text back to a Boolean and throws on other
                ' text.
                Me.Answer = CType(workIterator.Current.Value, Boolean)
                workIterator.Current.MoveToParent()
            End If
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' A cell has nothing to release; only the flag is set.
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim obj As AdditionBoxValuesTable
        obj = CType(Me.MemberwiseClone, AdditionBoxValuesTable)
        'reinstantiate members
        Dim cloneCell As Cell
        ' Cells are copied first so the rows and columns below can be rebuilt from these copies.
        Dim cellClones As New TCollection(Of Cell)
        For Each cloneCell In Cells
            cellClones.Add(CType(cloneCell.Clone, Cell))
        Next
        obj.Cells = cellClones
        Dim cloneColumn As Column
        Dim columnCopy As Column
        Dim columnClones As New TCollection(Of Column)
        For Each cloneColumn In Columns
            columnCopy = New Column
            For Each cloneCell In cloneColumn.Cells
                ' Looks up each copy by Index, so one copied cell is again shared by its row, its
                ' column and Cells; this needs Index to equal the cell's position in Cells.
                columnCopy.Cells.Add(cellClones(cloneCell.Index))
            Next
            columnClones.Add(columnCopy)
        Next
        obj.Columns = columnClones
        Dim cloneRow As Row
        Dim rowCopy As Row
        Dim rowClones As New TCollection(Of Row)
        For Each cloneRow In Rows
            rowCopy = New Row
            For Each cloneCell In cloneRow.Cells
                rowCopy.Cells.Add(cellClones(cloneCell.Index))
            Next
            rowClones.Add(rowCopy)
        Next
        obj.Rows = rowClones
        ' Answer cells are not in Cells, so they are deep-cloned separately through Column.Clone,
        ' Row.Clone and Cell.Clone.
        obj.AnswerColumn = CType(AnswerColumn.Clone, Column)
        obj.AnswerRow = CType(AnswerRow.Clone, Row)
        obj.AnswerDiagonalDown = CType(AnswerDiagonalDown.Clone, Cell)
        obj.AnswerDiagonalUp = CType(AnswerDiagonalUp.Clone, Cell)
        Return obj
    End Function

    ''' <summary>
    ''' Writes only the grid cells, in Cells order; the answer cells are not saved.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valuesTable")
            Dim cloneCell As Cell
            For Each cloneCell In Cells
                cloneCell.WriteXml(writer)
            Next
            writer.WriteEndElement() 'valuesTable
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Gives the nth child element to Cells(n), so Build must already have made at least as many
    ''' cells as the XML holds, and the element order from WriteXml must be kept.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            Dim workIterator As XPath.XPathNodeIterator
            Dim counter As Integer
            workIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If workIterator.Count > 0 Then
                Do While workIterator.MoveNext
                    Me.Cells.Item(counter).ReadXml(workIterator)
                    counter += 1
                Loop
            End If
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the three collections and the four answer holders once, and only on an explicit
        ' Dispose.
        If Not Me.disposedValue Then
            If disposing Then
                Cells.Dispose()
                Columns.Dispose()
                Rows.Dispose()
                AnswerColumn.Dispose()
                AnswerRow.Dispose()
                AnswerDiagonalDown.Dispose()
                AnswerDiagonalUp.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
