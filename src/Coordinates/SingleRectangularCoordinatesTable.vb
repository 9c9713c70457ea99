' Lays out and paints a table of labelled rectangular coordinates, where each coordinate is shown
' as a label cell followed by an answer cell holding its "(x, y)" pair, with several pairs per
' row. Refresh rebuilds every Row and Cell from a value set and measures heights, so location,
' answer-line and color settings applied earlier are discarded and must be applied again. The
' expected order is Refresh, then SetLocationLeft and SetLocationTop (or the Adjust methods), then
' SetAnswerLineOptions, then Draw. Each table-level call forwards to every Row, which forwards to
' every Cell. SingleRectangularCoordinate supplies the label and solution text and saves only its
' X and Y values to XML.
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml.XPath
Imports System.Xml

Namespace Coordinates
    Public Class SingleRectangularCoordinatesTable
        Implements ICloneable

#Region "Private Class Row"
        ''' <summary>
        ''' One horizontal band of the table holding a label cell and an answer cell for each
        ''' coordinate in its range. It places the pairs at fixed column steps and reports the
        ''' height of its tallest cell plus the row spacing.
        ''' </summary>
        Private Class Row
            Implements ICloneable
            ''' <summary>
            ''' The extra spacing between equations separated by a column.
            ''' </summary>
            ''' <remarks></remarks>
            Private m_columnSpacing As Integer = 0

            Public Property Index As Integer
            Public Property Width As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property Height As Integer

            Public Property Column1Width As Integer
            Public Property Column2Width As Integer
            Public Property Column3Width As Integer
            Public Property Column4Width As Integer

            Public Property Cells As New TCollection(Of Cell)

            ''' <summary>
            ''' Adds two cells for each coordinate from startCoordinate up to but not including
            ''' endCoordinate: a left-aligned label cell of numberingWidth and an answer cell of
            ''' valueWidth. The answer cell holds the Solution text, which stays empty unless
            ''' CalculateSolution was called on the coordinate.
            ''' </summary>
            Public Sub New( _
                ByVal coordinates As TCollection(Of Coordinates.SingleRectangularCoordinate), _
                ByVal startCoordinate As Integer, _
                ByVal endCoordinate As Integer, _
                ByVal myWidth As Integer, _
                ByVal numberingWidth As Integer, ByVal valueWidth As Integer, _
                ByVal columnSpacing As Integer)
                Me.Width = myWidth
                Me.m_columnSpacing = columnSpacing
                Dim cell As Cell = Nothing
                ' The answer line's length is measured from the answer cell's left edge, and that
                ' edge sits numberingWidth into its column, so the line ends 6 units before the
                ' next column starts. For example, columnSpacing 100 and numberingWidth 30 give
                ' 64, and the line runs to column start plus 94.
                Dim difference As Integer = columnSpacing - numberingWidth - 6
                For index As Integer = startCoordinate To endCoordinate - 1
                    cell = New Cell
                    cell.Text = coordinates(index).Label + " ="
                    cell.Width = numberingWidth
                    cell.Alignment = StringAlignment.Near
                    Me.Cells.Add(cell)
                    cell = New Cell
                    cell.Text = coordinates(index).Solution
                    cell.Width = valueWidth
                    cell.Alignment = StringAlignment.Near

                    cell.IsAnswer = True
                    cell.AnswerLineExtension = difference

                    Me.Cells.Add(cell)
                Next
            End Sub
            ''' <summary>
            ''' Refreshes every cell with the shared font and colors, then sets the row height to
            ''' the tallest cell plus rowSpacing, so the spacing sits below each row. With no cells
            ''' the height is just rowSpacing.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal task As Integer, ByVal rowSpacing As Integer)
                Dim maxHeight As Integer
                For index As Integer = 0 To Me.Cells.Count - 1
                    Me.Cells(index).Refresh(font, color, keyColor, task)
                    If Me.Cells(index).Height > maxHeight Then maxHeight = Me.Cells(index).Height
                Next
                Me.Height = maxHeight + rowSpacing
            End Sub
            Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
                For Each cell As Cell In Me.Cells
                    cell.ApplyKeyColorChange(keyColor)
                Next
            End Sub
            Public Sub ApplyFontColorChange(ByVal color As Color)
                For Each cell As Cell In Me.Cells
                    cell.ApplyFontColorChange(color)
                Next
            End Sub
            Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
                For Each cell As Cell In Me.Cells
                    cell.SetAnswerLineOptions(answerLineOptions)
                Next
            End Sub

            ''' <summary>
            ''' Each label/answer pair starts a whole columnSpacing further right than the previous
            ''' one; cellLeft tracks the pair starts and leftResetPoint the next cell's left. With
            ''' left 10, columnSpacing 100 and numberingWidth 30, the cells land at 10, 40, 110, 140
            ''' and so on.
            ''' </summary>
            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
                Dim cellLeft As Integer = left
                Dim leftResetPoint As Integer = left
                For Each cell As Cell In Me.Cells
                    cell.SetLocationLeft(leftResetPoint)
                    leftResetPoint += cell.Width
                    If cell.IsAnswer Then
                        cellLeft += Me.m_columnSpacing
                        leftResetPoint = cellLeft
                    End If
                Next
            End Sub
            ''' <summary>
            ''' Every cell in the row shares the same top; the table stacks rows by calling this
            ''' with a running total.
            ''' </summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
                For Each cell As Cell In Me.Cells
                    cell.SetLocationTop(top)
                Next
            End Sub
            ''' <summary>
            ''' Shifts the row and its cells by a delta, keeping the relative spacing that
            ''' SetLocationLeft set up.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                For Each cell As Cell In Me.Cells
                    cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
            End Sub
            ''' <summary>
            ''' Returns a row whose Cells collection is new and filled with cell clones, so moving
            ''' the copy leaves the original row untouched. The scalar layout fields are copied by
            ''' MemberwiseClone.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim r As Row = DirectCast(Me.MemberwiseClone(), Row)

                ' Clone the Cells
                Dim cellsClone As New TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    cellsClone.Add(DirectCast(cell.Clone, Cell))
                Next
                r.Cells = cellsClone

                Return r
            End Function
        End Class
#End Region

#Region "Private Member Class Cell"
        ''' <summary>
        ''' A single text box within a row. Answer cells can also draw an underline and are painted
        ''' in the key color only when the key is requested.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

            ''' <summary>
            ''' Task mode captured by Refresh; Draw treats 0 as the mode that underlines answers and
            ''' hides their text unless drawKey is set.
            ''' </summary>
            Private m_task As Integer

            Public Sub New()
                Text = String.Empty
                Alignment = StringAlignment.Near
            End Sub

            Public Property Index As Integer
            Public Property Text As String = String.Empty
            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Left As Integer
            Public Property Top As Integer
            Public Property Font As Font
            Public Property Color As Color
            Public Property KeyColor As Color
            Public Property IsAnswer As Boolean
            Public Property Alignment As StringAlignment = StringAlignment.Near
            Public Property AnswerLine As Common.AnswerLineProperties
            Public Property AnswerLineExtension As Integer

            ''' <summary>
            ''' Stores the drawing settings and measures the single-line text height. Blank or
            ''' whitespace text leaves Height unchanged, which is 0 for a new cell.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal task As Integer)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
                Me.m_task = task
                If Me.Text.Trim <> String.Empty Then
                    Me.Height = ZallaLor.MathResourceStudio6.MyMath.Utilities.GetSingleLineStringHeight(Me.Text, Me.Font)
                End If
            End Sub
            Public Sub SetLocationLeft(ByVal left As Integer)
                Me.Left = left
            End Sub
            Public Sub SetLocationTop(ByVal top As Integer)
                Me.Top = top
            End Sub
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub
            Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub
            Public Sub ApplyFontColorChange(ByVal color As Color)
                Me.Color = color
            End Sub
            ''' <summary>
            ''' Only answer cells receive a copy of the options, so later edits to the caller's
            ''' object don't reach the cells. Label cells keep AnswerLine as Nothing.
            ''' </summary>
            Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
                If Me.IsAnswer Then
                    Me.AnswerLine = DirectCast(answerLineOptions.Clone, Common.AnswerLineProperties)
                End If
            End Sub
            ''' <summary>
            ''' Converts layout units to device units by multiplying by zoom and then subtracting
            ''' the offsets, so the offsets are already in zoomed units. The font size and the pen
            ''' width are scaled by zoom in the same way.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If
                Dim myBrush As New SolidBrush(Me.Color)
                Dim keyBrush As New SolidBrush(Me.KeyColor)
                Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                Dim x As Single = Me.Left * zoom - offsetLeft
                Dim y As Single = Me.Top * zoom - offsetTop
                Dim widthScaled As Single = Me.Width * zoom
                Dim heightScaled As Single = Me.Height * zoom

                ' For an answer
                Dim lineLeft As Single
                Dim line2Left As Single
                Dim lineTop As Single
                Dim line2Top As Single
                Dim penLine As Pen = Nothing
                ' The underline runs horizontally along the cell's bottom edge, from 2 units
                ' inside the left edge to AnswerLineExtension units from it. For example, Left 40,
                ' Top 40, Height 20 and extension 64 at zoom 1 with zero offsets give a line from
                ' (42, 60) to (104, 60).
                If Me.AnswerLine IsNot Nothing Then
                    lineLeft = (Me.Left + 2) * zoom - offsetLeft
                    line2Left = (Me.Left + Me.AnswerLineExtension) * zoom - offsetLeft
                    lineTop = (Me.Top + Me.Height) * zoom - offsetTop
                    line2Top = (Me.Top + Me.Height) * zoom - offsetTop
                    penLine = New Pen(Me.AnswerLine.MyAnswerLineColor, Me.AnswerLine.MyAnswerLineWidth * zoom)
                    penLine.DashStyle = Me.AnswerLine.MyAnswerLineDashStyle
                End If
                ' Works on a copy so that setting this cell's alignment never alters the format
                ' the caller shares with other cells; the copy is disposed at the end.
                Dim myThisStringFormat = DirectCast(myStringFormat.Clone, StringFormat)
                myThisStringFormat.Alignment = Me.Alignment
                myThisStringFormat.LineAlignment = StringAlignment.Near

                ' In task 0, answer cells need AnswerLine set through SetAnswerLineOptions,
                ' because its visibility is read here, and their text is drawn only with drawKey,
                ' in the key color. In any other task every cell, answers included, is drawn in
                ' the normal color with no underline.
                If Me.m_task = 0 Then
                    If Me.IsAnswer Then
                        If Me.AnswerLine.MyAnswerLineVisibility Then
                            graphics.DrawLine(penLine, lineLeft, lineTop, line2Left, line2Top)
                        End If
                        If drawKey Then
                            graphics.DrawString(Me.Text, myFont, keyBrush, x, y, myThisStringFormat)
                        End If
                    Else
                        graphics.DrawString(Me.Text, myFont, myBrush, x, y, myThisStringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, myFont, myBrush, x, y, myThisStringFormat)
                End If
                ' The brushes, font, pen and format copy are created on every call and released
                ' here after drawing.
                If myBrush IsNot Nothing Then myBrush.Dispose()
                If keyBrush IsNot Nothing Then keyBrush.Dispose()
                If myFont IsNot Nothing Then myFont.Dispose()
                If penLine IsNot Nothing Then penLine.Dispose()
                myThisStringFormat.Dispose()
            End Sub
            ''' <summary>
            ''' Shallow copy: the clone refers to the same Font and AnswerLine objects as the
            ''' original, while its value-type layout fields are independent.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
        End Class
#End Region

#Region "Member Variables"
        ''' <summary>
        ''' Rows in top-to-bottom order, rebuilt from scratch by every Refresh.
        ''' </summary>
        Private Rows As New TCollection(Of Row)
#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A gridSize of 0 selects a default width of 300. The label column width comes from
        ''' measuring the sample text "M = " with the font, so all labels share one width whatever
        ''' their actual length.
        ''' </summary>
        Public Overloads Sub Refresh(ByVal valueSet As SingleRectangularCoordinatesValueSet, _
                                     ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, _
                                     ByVal task As Integer, ByVal rowSpacing As Integer, ByVal columnsPerRow As Integer)
            Me.MyColor = color
            If gridSize = 0 Then
                Me.Width = 300
            Else
                Me.Width = gridSize
            End If

            Dim row As Row = Nothing
            Me.Rows.Clear()

            Dim numberingWidth As Integer = Convert.ToInt32(StringUtilities.GetBufferedStringWidth("M = ", font))
            Dim coordinate As String = String.Empty
            Dim coordinateWidth As Integer
            Dim coordinateLongestWidth As Integer
            ' Measures the same "(x, y)" format that CalculateSolution produces, so the answer
            ' column is as wide as the longest solution text.
            For index = 0 To valueSet.Coordinates.Count - 1
                ' Build the coordinate
                coordinate = "(" + valueSet.Coordinates(index).CoordinateX.ToString + ", " + valueSet.Coordinates(index).CoordinateY.ToString + ")"
                coordinateWidth = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(coordinate, font))
                If coordinateWidth > coordinateLongestWidth Then coordinateLongestWidth = coordinateWidth
            Next
            Dim valueWidth As Integer = coordinateLongestWidth
            Dim totalCoordinates As Integer = valueSet.Coordinates.Count

            Dim numberOfRows As Integer = MyMath.Utilities.RoundToNextWholeNumber(totalCoordinates / columnsPerRow)
            ' Splits the table width evenly among the pairs with integer division; for example,
            ' 300 and 3 give 100 per label/answer pair.
            Dim columnSpacing As Integer = Me.Width \ columnsPerRow
            Dim startCoordinate As Integer
            Dim totalHeight As Integer
            For rowIndex = 0 To numberOfRows - 1
                ' Clamps the last row's end index to the coordinate count. With 7 coordinates and
                ' 3 per row the ranges are 0-3, 3-6 and 6-7, and the last one comes from this
                ' branch because 6 + 3 exceeds 6.
                If startCoordinate + columnsPerRow > totalCoordinates - 1 Then
                    row = New Row(valueSet.Coordinates, startCoordinate, startCoordinate + (totalCoordinates - startCoordinate), Me.Width, numberingWidth, valueWidth, columnSpacing)
                Else
                    row = New Row(valueSet.Coordinates, startCoordinate, startCoordinate + columnsPerRow, Me.Width, numberingWidth, valueWidth, columnSpacing)
                End If
                ' Each row is refreshed at once so its height is known for the running total and,
                ' later, for SetLocationTop.
                row.Refresh(font, color, keyColor, task, rowSpacing)
                totalHeight += row.Height
                Me.Rows.Add(row)
                startCoordinate += columnsPerRow
            Next

            ' Every row height includes rowSpacing, so one spacing is removed to leave none below
            ' the last row.
            Me.Height = totalHeight - rowSpacing
        End Sub
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            For Each row As Row In Me.Rows
                row.ApplyKeyColorChange(keyColor)
            Next
        End Sub
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each row As Row In Me.Rows
                row.ApplyFontColorChange(color)
            Next
        End Sub
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
            For Each row As Row In Me.Rows
                row.SetAnswerLineOptions(answerLineOptions)
            Next
        End Sub

        ''' <summary>
        ''' Indents the table 4 units past the given left. Every row starts at that same left, so
        ''' the pairs line up in columns across rows.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Dim spacer As Integer = 4
            Me.Left = left + spacer
            For Each row As Row In Me.Rows
                row.SetLocationLeft(Me.Left)
            Next
            Dim columnSpacing As Integer = Me.Left
        End Sub
        ''' <summary>
        ''' Stacks rows downward using each row's height, which already includes rowSpacing; Refresh
        ''' must run first so the heights are known.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            Dim currentY As Integer = Me.Top
            For Each row As Row In Me.Rows
                row.SetLocationTop(currentY)
                currentY += row.Height
            Next
        End Sub
        ''' <summary>
        ''' Moves the whole table by a delta after it has been placed, keeping the row and cell
        ''' positions relative to each other.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            For Each row As Row In Me.Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            For Each row As Row In Me.Rows
                row.AdjustLocationTop(topAdjustment)
            Next
        End Sub
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' Draw the Table into the Current Graphics Context 
            For Each row As Row In Me.Rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub
        ''' <summary>
        ''' Deep-copies the rows and their cells so the copy can be laid out independently. The
        ''' remaining properties are value copies made by MemberwiseClone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim t As SingleRectangularCoordinatesTable = DirectCast(Me.MemberwiseClone(), SingleRectangularCoordinatesTable)

            ' Clone the Rows
            Dim rowsClone As New TCollection(Of Row)
            For Each row As Row In Me.Rows
                rowsClone.Add(DirectCast(row.Clone, Row))
            Next
            t.Rows = rowsClone

            Return t
        End Function

#Region "Properties"
        Public Property Visible As Boolean = True
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property MyColor As Color
#End Region

    End Class
    ''' <summary>
    ''' One labelled point with integer X and Y; Label and Solution feed the label and answer cells
    ''' of the table.
    ''' </summary>
    Public Class SingleRectangularCoordinate
        Implements ICloneable

#Region "Public Method Implementation for ICloneable"
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
#End Region

#Region "Properties"
        Public Property CoordinateX As Integer
        Public Property CoordinateY As Integer
        Public Property Row As Integer
        Public Property Column As Integer
        Public Property Top As Single
        Public Property Left As Single
        Public Property Label As String = String.Empty
        Public Property Solution As String = String.Empty
        Public Property Task As Integer
#End Region

        ''' <summary>
        ''' Formats the pair as "(x, y)"; for example, X 3 and Y -2 give "(3, -2)". The table's
        ''' answer cells show this text, so this must run before the table is refreshed.
        ''' </summary>
        Public Sub CalculateSolution()
            Me.Solution = "(" + Me.CoordinateX.ToString + ", " + Me.CoordinateY.ToString + ")"
        End Sub
        ''' <summary>
        ''' Saves only X and Y, as attributes of a coordinate element; Label, Solution and layout
        ''' values are not written. A Nothing writer is returned as is without writing anything.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("coordinate")
                writer.WriteAttributeString("coordinateX", CStr(Me.CoordinateX))
                writer.WriteAttributeString("coordinateY", CStr(Me.CoordinateY))

                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Reads the attributes by position, not by name: the first becomes X and the second Y,
        ''' matching the order WriteXml writes them. CInt throws if a value is not numeric.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Me.CoordinateX = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.CoordinateY = CInt(iterator.Current.Value)
            End If
        End Sub

    End Class
End Namespace
