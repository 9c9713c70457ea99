Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MyMath
    ''' <summary>
    ''' The numbers of one table drill or counting table, cell by cell and row by row: Cells(row *
    ''' Columns + column). In a drill, row 0 and column 0 hold the header numbers, the corner
    ''' cell shows the operation sign and every other cell is worked out from its column header
    ''' and its row header.
    ''' </summary>
    Public Class ValuesTable
        Implements ICloneable

        ''' <summary>
        ''' One cell: its value and, in division drills, the remainder.
        ''' </summary>
        Public Class Cell
            Implements ICloneable

            Private _value As Integer
            Private _remainder As Integer

            Public Property Value() As Integer
                Get
                    Return _value
                End Get
                Set(ByVal value As Integer)
                    _value = value
                End Set
            End Property

            Public Property Remainder() As Integer
                Get
                    Return _remainder
                End Get
                Set(ByVal value As Integer)
                    _remainder = value
                End Set
            End Property

            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
        End Class

        Private _columns As Integer
        Private _rows As Integer
        Private _cells As New TCollection(Of Cell)
        Private _countFrom As Integer
        Private _countBy As Integer
        Private _instructions As String = String.Empty

#Region "Properties"

        ''' <summary>
        ''' Setting Columns or Rows gives the table Columns * Rows cells, keeping the values of the
        ''' cells it already has.
        ''' </summary>
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal value As Integer)
                _columns = value
                SizeCells()
            End Set
        End Property

        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal value As Integer)
                _rows = value
                SizeCells()
            End Set
        End Property

        Public ReadOnly Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
        End Property

        Public ReadOnly Property CountFrom() As Integer
            Get
                Return _countFrom
            End Get
        End Property

        Public ReadOnly Property CountBy() As Integer
            Get
                Return _countBy
            End Get
        End Property

        Public ReadOnly Property Instructions() As String
            Get
                Return _instructions
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Each body cell gets its column header plus its row header.
        ''' </summary>
        Public Sub AddValues()
            FillBody(Function(top, side) top + side)
        End Sub

        ''' <summary>
        ''' Each body cell gets its column header minus its row header: 9 over 4 gives 5.
        ''' </summary>
        Public Sub SubtractValues()
            FillBody(Function(top, side) top - side)
        End Sub

        Public Sub MultiplyValues()
            FillBody(Function(top, side) top * side)
        End Sub

        ''' <summary>
        ''' Each body cell gets its column header divided by its row header, whole number and
        ''' remainder: 17 over 5 gives 3 r2. A zero row header leaves the cell unchanged.
        ''' </summary>
        Public Sub DivideValues()
            For row As Integer = 1 To _rows - 1
                Dim side As Integer = _cells(row * _columns).Value
                If side <> 0 Then
                    For column As Integer = 1 To _columns - 1
                        Dim top As Integer = _cells(column).Value
                        _cells(row * _columns + column).Value = top \ side
                        _cells(row * _columns + column).Remainder = top Mod side
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' A counting table: the cells count from countFrom in steps of countBy, row by row.
        ''' </summary>
        Public Sub SetCountingValues(ByVal countFrom As Integer, ByVal countBy As Integer, ByVal instructions As String)
            _countFrom = countFrom
            _countBy = countBy
            _instructions = instructions
            For i As Integer = 0 To _cells.Count - 1
                _cells(i).Value = countFrom + i * countBy
            Next
        End Sub

        ''' <summary>
        ''' Writes the table as one ValuesTable element with a Cell element per cell, numbers in
        ''' the invariant culture.
        ''' </summary>
        Public Function WriteDataToXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("ValuesTable")
            writer.WriteAttributeString("columns", _columns.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("rows", _rows.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("countFrom", _countFrom.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("countBy", _countBy.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("instructions", _instructions)
            For Each tableCell As Cell In _cells
                writer.WriteStartElement("Cell")
                writer.WriteAttributeString("value", tableCell.Value.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("remainder", tableCell.Remainder.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' The copy has its own cells.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As ValuesTable = CType(Me.MemberwiseClone(), ValuesTable)
            copy._cells = CType(_cells.Clone(), TCollection(Of Cell))
            Return copy
        End Function

        Private Sub FillBody(ByVal operation As Func(Of Integer, Integer, Integer))
            For row As Integer = 1 To _rows - 1
                For column As Integer = 1 To _columns - 1
                    _cells(row * _columns + column).Value = operation(_cells(column).Value, _cells(row * _columns).Value)
                Next
            Next
        End Sub

        Private Sub SizeCells()
            Do While _cells.Count < _columns * _rows
                _cells.Add(New Cell)
            Loop
            Do While _cells.Count > _columns * _rows
                _cells.RemoveAt(_cells.Count - 1)
            Loop
        End Sub

#End Region
    End Class
End Namespace
