' Lays out and paints a six-row input/output table: a header row, four data rows and a final row
' that shows the operation. Build creates the rows, ApplyItems fills in their text, and Refresh
' sets fonts, colors, sizes and answer flags. SetLocationLeft and SetLocationTop then place the
' rows and cells, and Draw paints them with the grid lines. Every position is kept in unscaled
' units and is only multiplied by zoom and shifted by the offsets while drawing. The table passes
' each call on to every row, and each row passes it on to every cell.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.Drawing.Text

Public Class InputOutputTable
    Implements System.ICloneable

    ''' <summary>
    ''' A horizontal band of the table holding its cells; its Left, Top, Width and Height are
    ''' unscaled and are passed down to the cells by the Refresh and location methods.
    ''' </summary>
    Private Class Row
        Implements System.ICloneable

        Public Property Index As Integer

        Public Property Width As Integer

        Public Property Left As Integer

        Public Property Top As Integer

        Public Property Height As Integer

        Public Property Cells() As TCollection(Of Cell)

        Public Sub New(numberOfCells As Integer)

            Cells = New TCollection(Of Cell)

            ' The loop bound is inclusive, so numberOfCells + 1 cells are created, indexed from 0:
            ' Row(2) gives three cells, Row(1) gives two.
            For count As Integer = 0 To numberOfCells
                Dim myCell = New Cell() With {.Index = count}
                Cells.Add(myCell)
            Next
        End Sub



        Public Sub Refresh(font As Font, color As Color, keyColor As Color)

            For Each myCell In Cells
                myCell.Height = Height

                ' Row 5 is the operation row: its cells span the full width and are all flagged as
                ' answers, so their text shows only when the key is drawn. Other rows halve the
                ' width with integer division, so width 201 gives 100-wide cells.
                If Index = 5 Then
                    myCell.Width = Width
                    myCell.Answer = True
                    myCell.Refresh(font, color, keyColor)
                Else
                    myCell.Width = Width \ 2
                    myCell.Refresh(font, color, keyColor)
                End If

            Next

        End Sub

        Public Sub RefreshKeyColor(keyColor As Color)

            For Each myCell In Cells
                myCell.RefreshKeyColor(keyColor)
            Next

        End Sub

        Public Sub ApplyTextColorChange(newColor As Color)

            For Each myCell In Cells
                myCell.TextColor = newColor
            Next

        End Sub

        ''' <summary>
        ''' Cell 0 starts at the row's left edge and every other cell starts at the midpoint, so
        ''' Width must already have been set by Refresh.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)

            Me.Left = left
            For Each myCell In Cells
                If myCell.Index = 0 Then
                    myCell.SetLocationLeft(left)
                Else
                    myCell.SetLocationLeft(left + Me.Width \ 2)
                End If
            Next
        End Sub

        Public Sub SetLocationTop(top As Integer)
            Me.Top = top

            For Each myCell In Cells
                myCell.SetLocationTop(top)
            Next
        End Sub

        ''' <summary>
        ''' Shifts by a delta rather than setting an absolute position, so the row and its cells
        ''' move together.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)

            Left = Left + leftAdjustment

            For Each myCell In Cells
                myCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)

            Top = Top + topAdjustment

            For Each myCell In Cells
                myCell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Paints the cells first, then a black line along the row's top edge, which rules every
        ''' row boundary including the table's top; the line thickness scales with zoom.
        ''' </summary>
        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            For Each myCell In Cells
                myCell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            Dim borderWeight As Single = 1 * zoom
            Dim myPen = New Pen(Color.Black, borderWeight)
            Dim startX As Single = Left * zoom - offsetLeft
            Dim endX As Single = (Left + Width) * zoom - offsetLeft
            Dim startY As Single = Top * zoom - offsetTop
            Dim endY As Single = Top * zoom - offsetTop
            graphics.DrawLine(myPen, startX, startY, endX, endY)

            myPen.Dispose()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies only the collection reference, so the cells are rebuilt from
            ' clones to keep the copy's text and positions independent.
            Dim myRow As Row = CType(MemberwiseClone(), Row)
            Dim newCollection As New TCollection(Of Cell)

            For Each myCell In Cells
                newCollection.Add(CType(myCell.Clone(), Cell))
            Next

            myRow.Cells = newCollection

            Return myRow
        End Function
    End Class

    ''' <summary>
    ''' One text box of the table; colors default to black text, a red key and a white background
    ''' until Refresh or the table overrides them.
    ''' </summary>
    Private Class Cell
        Implements System.ICloneable

        Public Sub New()
            _text = String.Empty
            _textColor = Color.Black
            _keyColor = Color.Red
            _backgroundColor = Color.White
        End Sub

        Public Property Index As Integer

        Public Property Width As Integer

        Public Property Height As Integer

        Public Property Left As Integer

        Public Property Top As Integer

        Public Property Text As String

        Public Property Font As Font

        Public Property TextColor As Color

        Public Property KeyColor As Color

        Public Property BackgroundColor As Color

        Public Property Answer As Boolean

        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Left = Left + leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Top = Top + topAdjustment
        End Sub

        Public Sub Refresh(font As Font, color As Color, keyColor As Color)
            Me.Font = font
            Me.TextColor = color
            Me.KeyColor = keyColor
        End Sub

        Public Sub RefreshKeyColor(keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            Dim mySolidBrush As SolidBrush = Nothing
            ' Font must have been set by Refresh; its size is scaled by zoom, so 10 points at zoom
            ' 1.5 draws at 15.
            Dim drawFont = New Font(Font.Name, CSng(Font.Size * zoom), Font.Style)
            Dim cellRectangle As New RectangleF(Left * zoom - offsetLeft, Top * zoom - offsetTop, Width * zoom, Height * zoom)

            ' White counts as no background, so only non-white cells, such as the header cells,
            ' are filled.
            If BackgroundColor <> Color.White Then
                mySolidBrush = New SolidBrush(BackgroundColor)
                graphics.FillRectangle(mySolidBrush, cellRectangle)
                mySolidBrush.Dispose()
            End If

            ' The caller's StringFormat is cloned so that forcing center alignment here leaves it
            ' unchanged for other callers.
            Dim format = CType(myStringFormat.Clone(), StringFormat)
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center

            ' Answer cells are skipped unless drawKey is set, and are then drawn in KeyColor
            ' instead of TextColor.
            If Answer Then
                If drawKey Then
                    mySolidBrush = New SolidBrush(KeyColor)
                    graphics.DrawString(Text, drawFont, mySolidBrush, cellRectangle, format)
                End If
            Else
                mySolidBrush = New SolidBrush(TextColor)
                graphics.DrawString(Text, drawFont, mySolidBrush, cellRectangle, format)
            End If

            If mySolidBrush IsNot Nothing Then mySolidBrush.Dispose()
            If drawFont IsNot Nothing Then drawFont.Dispose()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Shallow copy: the clone shares the same Font object, while the value fields are
            ' copied.
            Return MemberwiseClone()
        End Function

    End Class

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Settings for the optional line under the table; it stays hidden until SetAnswerLineOptions
    ''' is called.
    ''' </summary>
    Private m_answerLineVisible As Boolean
    Private m_answerLineColor As Color
    Private m_answerLineDashStyle As DashStyle
    Private m_answerLineWidth As Single

    ''' <summary>
    ''' After Build, row 0 is the header, rows 1 to 4 are the data rows and row 5 is the operation
    ''' row.
    ''' </summary>
    Private Rows As TCollection(Of Row) = New TCollection(Of Row)

    Public Property Visible As Boolean = True

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    Public Property MyColor As Color

    ''' <summary>
    ''' Clears and recreates the six rows. The other methods index Rows(0) to Rows(5) directly, so
    ''' this must run first.
    ''' </summary>
    Public Sub Build()

        Dim myRow As Row = Nothing
        Rows.Clear()

        Dim count = 0

        While count <= 5

            Select Case count
                Case 0 To 4
                    myRow = New Row(2)
                Case 5
                    myRow = New Row(1)
            End Select

            myRow.Index = count
            Rows.Add(myRow)
            count += 1
        End While

    End Sub

    ''' <summary>
    ''' Each value goes into the row after the header, so value 0 fills row 1 and value 3 fills row
    ''' 4.
    ''' </summary>
    Public Sub ApplyItems(values As TCollection(Of InputOutputValue))

        Dim operation As String = String.Empty

        For count = 0 To values.Count - 1

            Rows(count + 1).Cells(0).Text = MyMath.Utilities.NumberToCurrentCultureFormat(values(count).Input1)
            Rows(count + 1).Cells(1).Text = MyMath.Utilities.NumberToCurrentCultureFormat(values(count).Output)

            Select Case values(count).Operation
                Case InputOutputOperationEnumeration.Addition
                    operation = "Add " & values(count).Input2
                Case InputOutputOperationEnumeration.Division
                    operation = "Divide by " & values(count).Input2
                Case InputOutputOperationEnumeration.Multiplication
                    operation = "Multiply by " & values(count).Input2
                Case InputOutputOperationEnumeration.Subtraction
                    operation = "Subtract " & values(count).Input2
            End Select

            ' This is reassigned on every pass, so the operation row shows the last value's
            ' operation; an operation matching no case keeps the previous text.
            Rows(5).Cells(0).Text = operation
        Next

    End Sub

    ''' <summary>
    ''' Must follow Build; it sets the sizes, colors and answer flags that the location methods and
    ''' Draw rely on.
    ''' </summary>
    Public Sub Refresh(font As Font, color As Color, keyColor As Color, tableCompletion As Boolean, tableWidth As Integer, headerColor As Color)

        Dim input As String = "Input"
        Dim output As String = "Output"

        MyColor = color
        Width = tableWidth

        ' Row height is 2.4 times the font size, rounded by CInt: a 10-point font gives 24, so six
        ' rows make Height 144.
        Dim rowHeight As Integer = CInt(font.Size * 2.4)

        Height = Rows.Count * rowHeight
        Rows(0).Cells(0).Text = input
        Rows(0).Cells(1).Text = output

        Rows(0).Cells(0).BackgroundColor = headerColor
        Rows(0).Cells(1).BackgroundColor = headerColor

        ' With tableCompletion, the outputs of rows 3 and 4 become answers that appear only with
        ' the key; otherwise they are reset and draw normally.
        If tableCompletion Then
            Rows(3).Cells(1).Answer = True
            Rows(4).Cells(1).Answer = True
        Else
            Rows(3).Cells(1).Answer = False
            Rows(4).Cells(1).Answer = False
        End If

        ' Height and Width are set on each row before its Refresh, because the row derives its
        ' cell sizes from them.
        For Each myRow In Rows
            myRow.Height = rowHeight
            myRow.Width = Width
            myRow.Refresh(font, color, keyColor)
        Next
    End Sub

    Public Sub RefreshKeyColor(keyColor As Color)
        For Each myRow In Rows
            myRow.RefreshKeyColor(keyColor)
        Next
    End Sub

    Public Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLineVisible = answerLineOptions.MyAnswerLineVisibility
        m_answerLineColor = answerLineOptions.MyAnswerLineColor
        m_answerLineDashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLineWidth = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Sub SetLocationLeft(left As Integer)
        ' The table sits 4 units to the right of the requested left, and the rows and cells take
        ' that shifted value.
        Const margin As Integer = 4

        Me.Left = left + margin
        For Each myRow In Rows
            myRow.SetLocationLeft(Me.Left)
        Next

    End Sub

    Public Sub SetLocationTop(top As Integer)
        Me.Top = top

        Dim rowHeight As Integer

        ' Before Build the collection is empty and the division throws; the exception is caught,
        ' rowHeight stays 0 and the loop has no rows to place.
        Try
            rowHeight = Me.Height \ Rows.Count
        Catch ex As DivideByZeroException
        End Try

        ' Rows are stacked downward: with Height 144 and six rows, the tops are top, top+24, and
        ' so on up to top+120.
        For Each myRow In Rows
            myRow.SetLocationTop(top)
            top += rowHeight
        Next
    End Sub

    Public Sub AdjustLocationLeft(leftAdjustment As Integer)

        Left = Left + leftAdjustment

        For Each myRow In Rows
            myRow.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)

        Top = Top + topAdjustment

        For Each myRow In Rows
            myRow.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    Public Sub ApplyTextColorChange(newColor As Color)
        MyColor = newColor

        For Each myRow In Rows
            myRow.ApplyTextColorChange(newColor)
        Next
    End Sub

    ''' <summary>
    ''' Rows are drawn before the grid lines, so the lines paint over the cell backgrounds.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        For Each myRow In Rows
            myRow.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        DrawLines(graphics, offsetLeft, offsetTop, zoom)

    End Sub


    ''' <summary>
    ''' Draws the left, middle and right vertical rules from the table top down to the top of row 5,
    ''' which leaves the operation row without a center divider. It needs the six rows from Build.
    ''' </summary>
    Public Sub DrawLines(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim borderWeight As Single = 1 * zoom
        Dim myPen = New Pen(Color.Black, borderWeight)
        Dim startX As Single = Left * zoom - offsetLeft
        Dim endX As Single = Left * zoom - offsetLeft
        Dim startY As Single = Top * zoom - offsetTop
        Dim endY As Single = Rows(5).Top * zoom - offsetTop
        graphics.DrawLine(myPen, startX, startY, endX, endY)

        startX = (Left + Width \ 2) * zoom - offsetLeft
        endX = (Left + Width \ 2) * zoom - offsetLeft
        startY = Top * zoom - offsetTop
        endY = Rows(5).Top * zoom - offsetTop
        graphics.DrawLine(myPen, startX, startY, endX, endY)

        startX = (Left + Width) * zoom - offsetLeft
        endX = (Left + Width) * zoom - offsetLeft
        startY = Top * zoom - offsetTop
        endY = Rows(5).Top * zoom - offsetTop
        graphics.DrawLine(myPen, startX, startY, endX, endY)


        ' The answer line runs along the table's bottom edge; unlike the grid pen, its width is
        ' taken from the options without zoom scaling.
        If m_answerLineVisible Then
            ' The grid pen is disposed before it is replaced, and the final Dispose releases
            ' whichever pen is current.
            myPen.Dispose()
            myPen = New Pen(m_answerLineColor, m_answerLineWidth)
            myPen.DashStyle = m_answerLineDashStyle

            startX = Left * zoom - offsetLeft
            endX = (Left + Width) * zoom - offsetLeft
            startY = (Top + Height) * zoom - offsetTop
            endY = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(myPen, startX, startY, endX, endY)

        End If

        myPen.Dispose()
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy plus a rebuilt row collection, so the clone can be moved and refreshed
        ' without affecting this table.
        Dim table As InputOutputTable = CType(MemberwiseClone(), InputOutputTable)
        Dim newCollection As New TCollection(Of Row)

        For Each myRow In Rows
            newCollection.Add(CType(myRow.Clone(), Row))
        Next

        table.Rows = newCollection

        Return table
    End Function
End Class
