Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace BasicNumberOperations
''' <summary>
''' The table of one fact family. Row 0 shows the family's three numbers; rows 1 to 4 hold its
''' four facts as number, sign, number, "=", number. The numbers of the facts are answers: the
''' sheet shows a blank line for each, the key shows the number. Build, ApplyItems and Refresh
''' must run before any layout call.
''' </summary>
Public Class FactFamiliesTable
    Implements System.ICloneable

    ''' <summary>
    ''' One text box of the table, in unzoomed units.
    ''' </summary>
    Private Class Cell
        Implements System.ICloneable

        Public Property Row As Integer
        Public Property Column As Integer
        Public Property Width As Integer
        ''' <summary>Distance of the cell from the table's left edge.</summary>
        Public Property Offset As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Text As String = String.Empty
        Public Property Font As Font
        Public Property TextColor As Color = Color.Black
        Public Property KeyColor As Color = Color.Red
        Public Property Answer As Boolean

        ''' <summary>
        ''' An answer cell is drawn in KeyColor only with the key; without it, a line to write on.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean)
            Dim drawFont As New Font(Font.Name, Font.Size * zoom, Font.Style)
            Dim cellRectangle As New RectangleF(Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
            Dim format As StringFormat = CType(myStringFormat.Clone(), StringFormat)
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap

            If Answer Then
                Using linePen As New Pen(TextColor, 1 * zoom)
                    Dim lineY As Single = (Top + Height - Height \ 5) * zoom - offsetTop
                    graphics.DrawLine(linePen, (Left + Width \ 8) * zoom - offsetLeft, lineY, (Left + Width - Width \ 8) * zoom - offsetLeft, lineY)
                End Using
                If drawKey Then
                    Using keyBrush As New SolidBrush(KeyColor)
                        graphics.DrawString(Text, drawFont, keyBrush, cellRectangle, format)
                    End Using
                End If
            Else
                Using textBrush As New SolidBrush(TextColor)
                    graphics.DrawString(Text, drawFont, textBrush, cellRectangle, format)
                End Using
            End If

            format.Dispose()
            drawFont.Dispose()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

#Region "Constants"
    ''' <summary>Rows: the family's numbers, then four facts.</summary>
    Private Const RowCount As Integer = 5
    ''' <summary>Cells of a fact row: number, sign, number, "=", number.</summary>
    Private Const FactCells As Integer = 5
#End Region

    Private _cells As New TCollection(Of Cell)

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer

    ''' <summary>
    ''' Discards any earlier cells: three family cells in row 0, five cells in each fact row.
    ''' </summary>
    Public Sub Build()
        _cells.Clear()
        For column As Integer = 0 To 2
            _cells.Add(New Cell With {.Row = 0, .Column = column})
        Next
        For row As Integer = 1 To RowCount - 1
            For column As Integer = 0 To FactCells - 1
                ' Columns 0, 2 and 4 are the numbers the student writes.
                _cells.Add(New Cell With {.Row = row, .Column = column, .Answer = (column Mod 2 = 0)})
            Next
        Next
    End Sub

    ''' <summary>
    ''' Type 0: a + b = c, b + a = c, c − a = b, c − b = a. Type 1: the same with × and ÷.
    ''' </summary>
    Public Sub ApplyItems(valueSet As FactFamiliesValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Dim a As String = MyMath.Utilities.NumberToCurrentCultureFormat(valueSet.Value1)
        Dim b As String = MyMath.Utilities.NumberToCurrentCultureFormat(valueSet.Value2)
        Dim c As String = MyMath.Utilities.NumberToCurrentCultureFormat(valueSet.ValueResult)
        Dim joinSign As String = "+"
        Dim undoSign As String = "−"
        If valueSet.FactFamilyType = 1 Then
            joinSign = "×"
            undoSign = "÷"
        End If

        Dim texts As String()() = {
            New String() {a, b, c},
            New String() {a, joinSign, b, "=", c},
            New String() {b, joinSign, a, "=", c},
            New String() {c, undoSign, a, "=", b},
            New String() {c, undoSign, b, "=", a}}
        For Each myCell As Cell In _cells
            myCell.Text = texts(myCell.Row)(myCell.Column)
        Next
    End Sub

    ''' <summary>
    ''' Sizes the table from the font: each row is 2.4 font sizes high; a number column is 4 font
    ''' sizes wide, room for 9,801, and a sign column 1.6.
    ''' </summary>
    Public Sub Refresh(font As Font, color As Color, keyColor As Color)
        If font Is Nothing Then Throw New ArgumentNullException("font")

        Dim rowHeight As Integer = CInt(font.Size * 2.4)
        Dim numberWidth As Integer = CInt(font.Size * 4)
        Dim signWidth As Integer = CInt(font.Size * 1.6)
        Width = numberWidth * 3 + signWidth * 2
        Height = rowHeight * RowCount
        For Each myCell As Cell In _cells
            myCell.Font = font
            myCell.TextColor = color
            myCell.KeyColor = keyColor
            myCell.Height = rowHeight
            If myCell.Row = 0 Then
                myCell.Width = Width \ 3
                myCell.Offset = myCell.Column * (Width \ 3)
            Else
                myCell.Width = If(myCell.Column Mod 2 = 0, numberWidth, signWidth)
                myCell.Offset = (myCell.Column \ 2) * (numberWidth + signWidth) + (myCell.Column Mod 2) * numberWidth
            End If
        Next
        SetLocationLeft(Left)
        SetLocationTop(Top)
    End Sub

    Public Sub RefreshKeyColor(keyColor As Color)
        For Each myCell As Cell In _cells
            myCell.KeyColor = keyColor
        Next
    End Sub

    Public Sub SetLocationLeft(left As Integer)
        Me.Left = left
        For Each myCell As Cell In _cells
            myCell.Left = left + myCell.Offset
        Next
    End Sub

    Public Sub SetLocationTop(top As Integer)
        Me.Top = top
        For Each myCell As Cell In _cells
            myCell.Top = top + myCell.Row * myCell.Height
        Next
    End Sub

    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        SetLocationLeft(Left + leftAdjustment)
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)
        SetLocationTop(Top + topAdjustment)
    End Sub

    ''' <summary>
    ''' Draws the cells, a border round the table and a line under the family's numbers.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("myStringFormat")

        For Each myCell As Cell In _cells
            myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey)
        Next

        Using borderPen As New Pen(Color.Black, 1 * zoom)
            graphics.DrawRectangle(borderPen, Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)
            Dim headerBottom As Single = (Top + Height \ RowCount) * zoom - offsetTop
            graphics.DrawLine(borderPen, Left * zoom - offsetLeft, headerBottom, (Left + Width) * zoom - offsetLeft, headerBottom)
        End Using
    End Sub

    ''' <summary>
    ''' The cells are copied, so the clone lays out on its own.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim table As FactFamiliesTable = CType(MemberwiseClone(), FactFamiliesTable)
        table._cells = New TCollection(Of Cell)
        For Each myCell As Cell In _cells
            table._cells.Add(CType(myCell.Clone(), Cell))
        Next
        Return table
    End Function

End Class
End Namespace
