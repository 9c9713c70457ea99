Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Coordinates
    '''<summary>
    ''' Defines a PlotLines table with equation solution values
    '''</summary>
    Public Class PlotLinesTable
        Implements ICloneable

        ''' <summary>
        ''' Gets or sets a value inidicating the rows.
        ''' </summary>
        Private Rows As New MyCollections.TCollection(Of Row)

        '''<summary>
        ''' Gets or sets a value indicating whether the table should be printed.
        '''</summary>
        Public Property Visible As Boolean = True

        '''<summary>
        ''' Gets or sets a value indicating the table's width.
        '''</summary>
        Public Property Width As Integer

        '''<summary>
        ''' Gets or sets a value indicating the table's height.
        '''</summary>
        Public Property Height As Integer

        '''<summary>
        ''' Gets or sets a value indicating the table's left position.
        '''</summary>
        Public Property Left As Integer

        '''<summary>
        ''' Gets or sets a value indicating the table's top position.
        '''</summary>
        Public Property Top As Integer

        '''<summary>
        ''' Sets a value indicating the table's color.
        '''</summary>
        Public Property MyColor As System.Drawing.Color

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates the rows and cells
        ''' </summary>
        ''' <param name="valueSet"></param>
        ''' <param name="myFont"></param>
        ''' <param name="myColor"></param>
        ''' <param name="keyColor"></param>
        ''' <param name="gridSize"></param>
        ''' <param name="task"></param>
        ''' <param name="rowSpacing"></param>
        ''' <param name="columnsPerRow"></param>
        Public Sub Refresh(ByVal valueSet As PlotLinesValueSet, _
                           ByVal myFont As System.Drawing.Font, _
                           ByVal myColor As System.Drawing.Color, _
                           ByVal keyColor As System.Drawing.Color, _
                           ByVal gridSize As Integer, _
                           ByVal task As Integer, _
                           ByVal rowSpacing As Integer, _
                           ByVal columnsPerRow As Integer)
            '***
            'Purpose: creates the rows and cells
            '
            '***
            'the last row may hold fewer coordinates than columnsPerRow

            Me.MyColor = myColor
            ' A gridSize of zero falls back to a width of 300.
            If gridSize = 0 Then
                Me.Width = 300
            Else
                Me.Width = gridSize
            End If

            'intialize variables
            Dim row As Row = Nothing
            ' Rows are rebuilt from nothing on every call. Positions, answer line options and
            ' colour changes made earlier are lost and must be applied again afterwards.
            Rows.Clear()

            'determine w/h of row
            Dim numberingWidth As Integer = Convert.ToInt32(StringUtilities.GetBufferedStringWidth("M = ", myFont))
            Dim valueText As String = String.Empty
            Dim valueWidth As Integer
            Dim maxValueWidth As Integer
            ' The widest "(x, y)" text across all coordinates becomes the answer cell width in
            ' every row, so columns line up from row to row. With no coordinates it stays 0.
            For i As Integer = 0 To valueSet.Coordinates.Count - 1
                valueText = "(" & valueSet.Coordinates(i).CoordinateX & ", " & valueSet.Coordinates(i).CoordinateY & ")"
                valueWidth = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(valueText, myFont))
                If valueWidth > maxValueWidth Then maxValueWidth = valueWidth
            Next

            'set the width for each column
            Dim columnSpacingWidth As Integer = maxValueWidth

            'determine total number rows
            Dim totalCoordinates As Integer = valueSet.Coordinates.Count
            ' columnsPerRow must be positive. The / operator gives a fraction, for example 10 / 4
            ' = 2.5, which has to become 3 rows so the short last row is not dropped.
            Dim totalRows As Integer = Convert.ToInt32(MyMath.Utilities.RoundToNextWholeNumber(New Decimal(totalCoordinates / columnsPerRow)))

            'determine column width
            Dim columnWidth As Integer = Me.Width \ columnsPerRow

            'intialize starting point and total height
            Dim startCoordinate As Integer = 0
            ' Each row's Height includes rowSpacing, and the table Height drops the gap after the
            ' last row. Example: three rows of 18 with spacing 6 add up to 72, giving 66. With no
            ' coordinates there are no rows, and Height comes out as minus rowSpacing.
            Dim totalHeight As Integer = 0

            'loop through and determine number per row and add
            For i As Integer = 0 To totalRows - 1

                'determine number per row
                If startCoordinate + columnsPerRow > totalCoordinates - 1 Then
                    ' For whole numbers this test is the same as startCoordinate + columnsPerRow
                    ' >= totalCoordinates, so this row takes whatever remains. Example: 10
                    ' coordinates at 4 per row give rows over 0 to 3, 4 to 7 and 8 to 9.
                    row = New Row(valueSet.Coordinates, startCoordinate, startCoordinate + (totalCoordinates - startCoordinate), _
                                    Me.Width, numberingWidth, columnSpacingWidth, columnWidth)
                Else
                    ' columnWidth is Width \ columnsPerRow, for example 300 \ 4 = 75. It is passed
                    ' as the row's column spacing, and the widest value width is passed as the
                    ' answer cell width.
                    row = New Row(valueSet.Coordinates, startCoordinate, startCoordinate + columnsPerRow, _
                                    Me.Width, numberingWidth, columnSpacingWidth, columnWidth)
                End If

                ' The row must be refreshed before its Height is added below, because only
                ' Row.Refresh sets it.
                row.Refresh(myFont, myColor, keyColor, task, rowSpacing)

                'add to total height and add row to collection
                totalHeight += row.Height
                Rows.Add(row)

                'increase pointers by maxnumber row
                startCoordinate += columnsPerRow
            Next

            'set height after accumulating
            Me.Height = totalHeight - rowSpacing

        End Sub

        '''<summary>
        ''' Applies a change of key color to the table's rows.
        '''</summary>
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            '***
            'Purpose: applies key color change
            '
            '***
            For Each row As Row In Me.Rows
                row.ApplyKeyColorChange(keyColor)
            Next
        End Sub

        '''<summary>
        ''' Applies a change of font color to the table's rows.
        '''</summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            '***
            'Purpose: applies font color change
            '
            '***
            For Each row As Row In Me.Rows
                row.ApplyFontColorChange(color)
            Next
        End Sub
        ''' <summary>
        ''' Sets user preferences for answer lines
        ''' </summary>
        ''' <param name="answerLineOptions"></param>
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            '***
            'Purpose: sets the answer line properties
            '
            '***
            For Each row As Row In Me.Rows
                row.SetAnswerLineOptions(answerLineOptions)
            Next
        End Sub

        '''<summary>
        ''' Sets the table's left location.
        '''</summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            '***
            'Purpose: sets the location left
            '
            '***
            Dim padding As Integer = 4
            ' Four pixels of padding are added before the rows are placed, so Left ends up 4 more
            ' than the value passed in.
            Me.Left = left + padding
            For Each row As Row In Me.Rows
                row.SetLocationLeft(Me.Left)
            Next
        End Sub
        '''<summary>
        ''' Sets the table's top location.
        '''</summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            '***
            'Purpose: sets the location top
            '
            '***
            Me.Top = top
            ' Rows are stacked by their Height, so this must run after Refresh has set the
            ' heights.
            Dim rowTop As Integer = Me.Top

            For Each row As Row In Me.Rows
                row.SetLocationTop(rowTop)
                rowTop += row.Height
            Next
        End Sub

        '''<summary>
        ''' Adjusts the table's left location.
        '''</summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            '***
            'Purpose: adjusts the left location
            '
            '***
            Me.Left += leftAdjustment
            ' The already placed rows and cells are shifted by the same amount; the layout is not
            ' worked out again.
            For Each row As Row In Me.Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub
        '''<summary>
        ''' Adjusts the table's top location.
        '''</summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            '***
            'Purpose: adjusts the top location
            '
            '***
            Me.Top += topAdjustment
            For Each row As Row In Me.Rows
                row.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        '''<summary>
        ''' Draws the table.
        '''</summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                        ByVal offsetLeft As Integer, _
                        ByVal offsetTop As Integer, _
                        ByVal zoom As Single, _
                        ByVal myStringFormat As System.Drawing.StringFormat, _
                        ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            '***
            'Purpose: draws the table
            '
            '***
            For Each row As Row In Me.Rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End Sub

        ''' <summary>
        ''' Copies the table.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            '***
            'Purpose: copies the table
            '
            '***
            Dim table As PlotLinesTable = CType(MyBase.MemberwiseClone, PlotLinesTable)
            ' MemberwiseClone leaves Rows shared with the original, so a new collection of row
            ' copies replaces it. Without this, moving or recolouring the clone would change the
            ' original.
            Dim rows As New MyCollections.TCollection(Of Row)
            For Each row As Row In Me.Rows
                rows.Add(CType(row.Clone, Row))
            Next
            table.Rows = rows
            Return table
        End Function

#Region "Row"

        ''' <summary>
        ''' One printed line of the table, made of label and answer cell pairs laid out in columns.
        ''' </summary>
        Private Class Row
            Implements ICloneable

            ' holds the space between
            Private m_columnSpacing As Integer

            '''<summary>
            ''' Gets or sets a value indicating the row's index.
            '''</summary>
            Public Property Index As Integer

            '''<summary>
            ''' Gets or sets a value indicating the row's width.
            '''</summary>
            Public Property Width As Integer

            '''<summary>
            ''' Gets or sets a value indicating the row's left location.
            '''</summary>
            Public Property Left As Integer

            '''<summary>
            ''' Gets or sets a value indicating the row's top location.
            '''</summary>
            Public Property Top As Integer

            '''<summary>
            ''' Gets or sets a value indicating the row's height.
            '''</summary>
            Public Property Height As Integer

            '''<summary>
            ''' Gets or sets the width of the row's first column.
            '''</summary>
            Public Property Column1Width As Integer

            '''<summary>
            ''' Gets or sets the width of the row's second column.
            '''</summary>
            Public Property Column2Width As Integer

            '''<summary>
            ''' Gets or sets the width of the row's third column.
            '''</summary>
            Public Property Column3Width As Integer

            '''<summary>
            ''' Gets or sets the width of the row's fourth column.
            '''</summary>
            Public Property Column4Width As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cells
            '''</summary>
            Public Property Cells As New MyCollections.TCollection(Of Cell)

            ''' <summary>
            ''' Defines the row
            ''' </summary>
            ''' <param name="coordinates"></param>
            ''' <param name="startCoordinate"></param>
            ''' <param name="endCoordinate"></param>
            ''' <param name="myWidth"></param>
            ''' <param name="numberingWidth"></param>
            ''' <param name="valueWidth"></param>
            ''' <param name="columnSpacing"></param>
            Public Sub New(ByVal coordinates As MyCollections.TCollection(Of PlotLinesCoordinate), _
                           ByVal startCoordinate As Integer, _
                           ByVal endCoordinate As Integer, _
                           ByVal myWidth As Integer, _
                           ByVal numberingWidth As Integer, _
                           ByVal valueWidth As Integer, _
                           ByVal columnSpacing As Integer)

                Me.Width = myWidth
                'hold for the SetLocationLeft method
                Me.m_columnSpacing = columnSpacing
                Dim cell As Cell = Nothing
                ' The answer line is measured from the answer cell's left, which sits
                ' numberingWidth past the column start, so the line ends 6 short of the next
                ' column. Example: columnSpacing 75 and numberingWidth 25 give 44, so the line
                ' ends at column start + 69.
                Dim answerWidthExtension As Integer = columnSpacing - numberingWidth - 6

                ' endCoordinate is exclusive. Each coordinate adds a label cell and then an answer
                ' cell, and SetLocationLeft relies on this pairing to start a new column after
                ' every answer cell.
                For coordinate As Integer = startCoordinate To endCoordinate - 1

                    ' label cell
                    cell = New Cell
                    cell.Text = coordinates(coordinate).Label + " ="
                    cell.Width = numberingWidth
                    cell.Alignment = StringAlignment.Near
                    Me.Cells.Add(cell)

                    ' answer cell
                    cell = New Cell
                    cell.Text = coordinates(coordinate).Solution
                    ' All answer cells share the widest "(x, y)" width measured by the table,
                    ' although the text they draw is Solution.
                    cell.Width = valueWidth
                    cell.Alignment = StringAlignment.Near
                    cell.IsAnswer = True
                    cell.AnswerLineExtension = answerWidthExtension
                    Me.Cells.Add(cell)
                Next
            End Sub

            '''<summary>
            ''' Refreshes the row's cells and sets the row's height.
            '''</summary>
            Public Sub Refresh(ByVal font As System.Drawing.Font, _
                                ByVal color As System.Drawing.Color, _
                                ByVal keyColor As System.Drawing.Color, _
                                ByVal task As Integer, ByVal rowSpacing As Integer)
                '***
                'Purpose: sets cell attributes and return row/table height
                '
                '***
                Dim rowHeight As Integer
                For j As Integer = 0 To Me.Cells.Count - 1
                    Me.Cells(j).Refresh(font, color, keyColor, task)
                    If Me.Cells(j).Height > rowHeight Then rowHeight = Me.Cells(j).Height
                Next
                ' The row's Height includes rowSpacing, so stacking rows by Height leaves the gap
                ' below each row. Example: a tallest cell of 18 with rowSpacing 6 gives 24.
                Me.Height = rowHeight + rowSpacing
            End Sub

            '''<summary>
            ''' Applies a change of key color to the row's cells.
            '''</summary>
            Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
                '***
                'Purpose: applies key color change
                '
                '***
                For Each cell As Cell In Me.Cells
                    cell.ApplyKeyColorChange(keyColor)
                Next
            End Sub

            '''<summary>
            ''' Applies a change of font color to the row's cells.
            '''</summary>
            Public Sub ApplyFontColorChange(ByVal color As Color)
                '***
                'Purpose: applies font color change
                '
                '***
                For Each cell As Cell In Me.Cells
                    cell.ApplyFontColorChange(color)
                Next
            End Sub
            ''' <summary>
            ''' Sets user preferences for answer lines
            ''' </summary>
            ''' <param name="answerLineOptions"></param>
            Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
                '***
                'Purpose: sets the answer line properties
                '
                '***
                For Each cell As Cell In Me.Cells
                    cell.SetAnswerLineOptions(answerLineOptions)
                Next
            End Sub

            '''<summary>
            ''' Sets the row's left location.
            '''</summary>
            Public Sub SetLocationLeft(ByVal left As Integer)
                '***
                'Purpose: sets the location left
                '
                '***
                Me.Left = left
                Dim rowLeft As Integer = left
                Dim cellLeft As Integer = left
                For Each cell As Cell In Me.Cells
                    cell.SetLocationLeft(cellLeft)
                    cellLeft += cell.Width
                    ' After each answer cell the cursor jumps to the next column start, one column
                    ' spacing further on, whatever the cells' own widths are. Example: left 10,
                    ' spacing 75 and label width 25 put labels at 10, 85, 160 and answers at 35,
                    ' 110, 185.
                    If cell.IsAnswer Then
                        rowLeft += Me.m_columnSpacing
                        cellLeft = rowLeft
                    End If
                Next
            End Sub
            '''<summary>
            ''' Sets the row's top location.
            '''</summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                '***
                'Purpose: sets the location top
                '
                '***
                Me.Top = top
                For Each cell As Cell In Me.Cells
                    cell.SetLocationTop(top)
                Next
            End Sub

            '''<summary>
            ''' Adjusts the row's left location.
            '''</summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                '***
                'Purpose: adjusts the left location
                '
                '***
                Me.Left += leftAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationLeft(leftAdjustment)
                Next
            End Sub
            '''<summary>
            ''' Adjusts the row's top location.
            '''</summary>
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                '***
                'Purpose: adjusts the top location
                '
                '***
                Me.Top += topAdjustment
                For Each cell As Cell In Me.Cells
                    cell.AdjustLocationTop(topAdjustment)
                Next
            End Sub

            '''<summary>
            ''' Draws the row.
            '''</summary>
            Public Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                            ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                            ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, _
                            ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
                '***
                'Purpose: draws the row
                '
                '***
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                For Each cell As Cell In Me.Cells
                    cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next

            End Sub

            ''' <summary>
            ''' Copies the row.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                '***
                'Purpose: copies the row
                '
                '***
                Dim row As Row = CType(MyBase.MemberwiseClone, Row)
                ' The cells are copied for the same reason, so that the clone's cell positions and
                ' colours stay separate from the original's.
                Dim cells As New MyCollections.TCollection(Of Cell)
                For Each cell As Cell In Me.Cells
                    cells.Add(CType(cell.Clone, Cell))
                Next
                row.Cells = cells
                Return row
            End Function

        End Class

#End Region

#Region "Cell"

        ''' <summary>
        ''' A single label or answer text with its position, colours and, for answers, an optional
        ''' answer line.
        ''' </summary>
        Private Class Cell
            Implements ICloneable


            ''' <summary>
            ''' The task mode stored by Refresh. Draw uses it to decide whether answers are hidden
            ''' behind answer lines.
            ''' </summary>
            Private m_task As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cell's index.
            '''</summary>
            Public Property Index As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cell's text.
            '''</summary>
            Public Property Text As String = String.Empty

            '''<summary>
            ''' Gets or sets a value indicating the cell's width.
            '''</summary>
            Public Property Width As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cell's height.
            '''</summary>
            Public Property Height As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cell's left position.
            '''</summary>
            Public Property Left As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cell's top position.
            '''</summary>
            Public Property Top As Integer

            '''<summary>
            ''' Gets or sets a value indicating the cell's font.
            '''</summary>
            Public Property Font As System.Drawing.Font

            '''<summary>
            ''' Gets or sets a value indicating the cell's color.
            '''</summary>
            Public Property Color As System.Drawing.Color

            '''<summary>
            ''' Gets or sets a value indicating the cell's key color.
            '''</summary>
            Public Property KeyColor As System.Drawing.Color

            '''<summary>
            ''' Gets or sets a value indicating whether the cell is the answer
            '''</summary>
            Public Property IsAnswer As Boolean

            '''<summary>
            ''' Gets or sets a value indicating the cell's alignment.
            '''</summary>
            Public Property Alignment As System.Drawing.StringAlignment = StringAlignment.Near

            '''<summary>
            ''' Gets or sets a value indicating the cell's answer line property.
            '''</summary>
            Public Property AnswerLine As Properties.Common.AnswerLineProperties

            ''' <summary>
            ''' The length of the answer line from the cell's left edge, in unzoomed units. The row
            ''' sets it from the column spacing.
            ''' </summary>
            Public Property AnswerLineExtension As Integer

            '''<summary>
            ''' Refreshes the cell.
            '''</summary>
            Public Sub Refresh(ByVal font As System.Drawing.Font, _
                                ByVal color As System.Drawing.Color, _
                                ByVal keyColor As System.Drawing.Color, _
                                ByVal task As Integer)
                '***
                'Purpose: refreshes the cell
                '
                '***
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
                Me.m_task = task
                ' Blank text leaves Height unchanged, which is 0 for a new cell, so a blank answer
                ' does not raise the row height.
                If Me.Text.Trim <> String.Empty Then
                    Me.Height = Utilities.GetSingleLineStringHeight(Me.Text, Me.Font)
                End If
            End Sub

            '''<summary>
            ''' Sets the cell's left location.
            '''</summary>
            Public Sub SetLocationLeft(ByVal left As Integer)
                '***
                'Purpose: sets the location left
                '
                '***
                Me.Left = left
            End Sub
            '''<summary>
            ''' Sets the cell's top location.
            '''</summary>
            Public Sub SetLocationTop(ByVal top As Integer)
                '***
                'Purpose: sets the location top
                '
                '***
                Me.Top = top
            End Sub

            '''<summary>
            ''' Adjusts the cell's left location.
            '''</summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                '***
                'Purpose: adjusts the left location
                '
                '***
                Me.Left += leftAdjustment
            End Sub
            '''<summary>
            ''' Adjusts the cell's top location.
            '''</summary>
            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                '***
                'Purpose: adjusts the top location
                '
                '***
                Me.Top += topAdjustment
            End Sub

            '''<summary>
            ''' Applies a change of key color to the cell.
            '''</summary>
            Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
                '***
                'Purpose: applies key color change
                '
                '***
                Me.KeyColor = keyColor
            End Sub
            '''<summary>
            ''' Applies a change of font color to the cell.
            '''</summary>
            Public Sub ApplyFontColorChange(ByVal color As Color)
                '***
                'Purpose: applies font color change
                '
                '***
                Me.Color = color
            End Sub
            ''' <summary>
            ''' Sets user preferences for answer lines
            ''' </summary>
            ''' <param name="answerLineOptions"></param>
            Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
                '***
                'Purpose: sets the answer line properties
                '
                '***
                If Me.IsAnswer = True Then
                    ' Each answer cell keeps its own copy of the options, so later edits to the
                    ' passed object do not reach cells that were already set. Label cells are
                    ' skipped and keep no options.
                    Me.AnswerLine = CType(answerLineOptions.Clone, Properties.Common.AnswerLineProperties)
                End If
            End Sub

            '''<summary>
            ''' Draws the cell.
            '''</summary>
            Public Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                            ByVal offsetLeft As Integer, _
                            ByVal offsetTop As Integer, _
                            ByVal zoom As Single, _
                            ByVal myStringFormat As System.Drawing.StringFormat, _
                            ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
                '***
                'Purpose: draws the cell
                '
                '***
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

                Dim brush As New System.Drawing.SolidBrush(Me.Color)
                Dim keyBrush As New System.Drawing.SolidBrush(Me.KeyColor)
                ' A font at the zoomed size is built for each draw and disposed at the end, so the
                ' stored Font keeps its unzoomed size.
                Dim font As New Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                ' Positions are scaled by zoom first and the offsets are subtracted afterwards, so
                ' offsetLeft and offsetTop are in zoomed pixels. Example: Left 100, zoom 1.5 and
                ' offsetLeft 20 give 130.
                Dim left As Single = ((Me.Left) * zoom) - offsetLeft
                Dim top As Single = ((Me.Top) * zoom) - offsetTop
                Dim width As Single = (Me.Width * zoom)
                Dim height As Single = (Me.Height * zoom)

                Dim answerLineLeft As Single
                Dim answerLineExtension As Single
                Dim answerLineTop As Single
                Dim answerLineHeight As Single
                Dim answerLine As Pen = Nothing
                ' The pen and line points exist only once answer options have been set. Label
                ' cells never receive options, so they never get a pen.
                If Not Me.AnswerLine Is Nothing Then
                    answerLineLeft = ((Me.Left + 2) * zoom) - offsetLeft
                    answerLineExtension = ((Me.Left + Me.AnswerLineExtension) * zoom) - offsetLeft
                    ' Both ends use Top + Height, so the answer line runs level along the cell's
                    ' bottom edge. It starts 2 past the cell's left and ends at Left +
                    ' AnswerLineExtension.
                    answerLineTop = ((Me.Top + Me.Height) * zoom) - offsetTop
                    answerLineHeight = ((Me.Top + Me.Height) * zoom) - offsetTop
                    ' The pen width is scaled by zoom as well, so lines keep their thickness
                    ' relative to the text.
                    answerLine = New Pen(Me.AnswerLine.MyAnswerLineColor, _
                                             Me.AnswerLine.MyAnswerLineWidth * zoom)
                    answerLine.DashStyle = Me.AnswerLine.MyAnswerLineDashStyle
                End If

                ' A copy is changed so that the per-cell alignment does not alter the caller's
                ' StringFormat.
                Dim stringFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
                stringFormat.Alignment = Me.Alignment
                stringFormat.LineAlignment = StringAlignment.Near

                'draw the text
                If Me.m_task = PlotLinesTaskEnumeration.IdentifyPoints Then
                    ' In the Identify Points task an answer cell shows only its line, plus the
                    ' answer in the key colour when drawKey is set. Label cells, and every cell in
                    ' the other task, draw in the normal colour without a line.
                    If Me.IsAnswer = True Then
                        'draw the answer line
                        If (Me.AnswerLine.MyAnswerLineVisibility = True) Then
                            graphics.DrawLine(answerLine, answerLineLeft, answerLineTop, _
                                              answerLineExtension, answerLineHeight)
                        End If
                        'draw the answer in the key color only when drawing the key
                        If (drawKey = True) Then
                            graphics.DrawString(Me.Text, font, keyBrush, left, top, stringFormat)
                        End If
                    Else
                        graphics.DrawString(Me.Text, font, brush, left, top, stringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, font, brush, left, top, stringFormat)
                End If

                'dispose of resources
                If Not brush Is Nothing Then brush.Dispose()
                If Not keyBrush Is Nothing Then keyBrush.Dispose()
                If Not font Is Nothing Then font.Dispose()
                If Not answerLine Is Nothing Then answerLine.Dispose()
                If Not stringFormat Is Nothing Then stringFormat.Dispose()

            End Sub

            ''' <summary>
            ''' Copies the cell.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                '***
                'Purpose: copies the cell
                '
                '***
                ' This copy is shallow: the clone uses the same Font object as the original.
                Return MyBase.MemberwiseClone
            End Function

        End Class

#End Region

    End Class

End Namespace
