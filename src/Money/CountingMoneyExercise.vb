' Lays out and draws one counting-money exercise. The currency units run left to right and wrap
' into rows. An equals sign and the answer text sit at the right edge of the column, with an
' answer line under the answer and an optional short line under each unit. CreateStructure builds
' the labels and lines, RefreshStructureFormat styles them, CalculateDimensions and
' ReCalculateDimensions measure, and SetLocationLeft then SetLocationTop position everything. Each
' stage reads values the stage before it stored. Unit lines are stored first, in the same order as
' ValueSet.CurrencyUnits, so m_lines(i) belongs to unit i.
Imports System.Drawing
Imports System.Xml
Imports System.Xml.xpath
Imports ZallaLor.MathResourceStudio6.Components

Namespace Money

    Public Class CountingMoneyExercise
        Inherits Items.Exercise

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(valueSet As CountingMoneyValueSet)
            MyBase.New()
            Me.ValueSet = valueSet
        End Sub

        ''' <summary>
        ''' After CreateStructure this holds two labels keyed "equals" and "answer", and the other
        ''' methods look them up by those keys.
        ''' </summary>
        Private m_labels As New ZallaLor.MathResourceStudio6.Components.XLabelCollection
        ''' <summary>
        ''' Holds one "unit" line per currency unit, in unit order, followed by the "answer" line.
        ''' </summary>
        Private m_lines As New ZallaLor.MathResourceStudio6.Components.XLineCollection

        ' Measurements
        Private m_showUnitLines As Boolean
        ''' <summary>
        ''' Height of the tallest unit, set by CalculateInnerHeight and used as the row height by
        ''' ReCalculateHeight and SetLocationTop, so all units in a row share one baseline.
        ''' </summary>
        Private m_maxCurrencyUnitHeight As Integer
        ''' <summary>
        ''' Right boundary for wrapping in SetLocationLeft: a unit whose right edge would pass it
        ''' starts a new row.
        ''' </summary>
        Private m_maxCurrencyUnitsLeft As Integer
        ''' <summary>
        ''' X position at which every wrapped row restarts, just right of the numbering area.
        ''' </summary>
        Private m_currencyUnitsLeftAlign As Integer

        ''' <summary>
        ''' Starts as an empty set, so an exercise made with the parameterless constructor has no
        ''' units until one is assigned.
        ''' </summary>
        Private _valueSet As New CountingMoneyValueSet
        Friend Property ValueSet() As CountingMoneyValueSet
            Get
                Return _valueSet
            End Get
            Set(ByVal value As CountingMoneyValueSet)
                _valueSet = value
            End Set
        End Property

        ''' <summary>
        ''' Width given to the units. CalculateInnerWidth sets it to the natural one-row width, and
        ''' ReCalculateDimensions may narrow it to force wrapping.
        ''' </summary>
        Private _currencyUnitsWidth As Integer
        Public Property CurrencyUnitsWidth As Integer
            Get
                Return _currencyUnitsWidth
            End Get
            Set(value As Integer)
                _currencyUnitsWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Width kept at the right of the column for the equals sign and the answer, including the
        ''' two 2-pixel gaps.
        ''' </summary>
        Private _solutionWidth As Integer
        Public Property SolutionWidth As Integer
            Get
                Return _solutionWidth
            End Get
            Set(value As Integer)
                _solutionWidth = value
            End Set
        End Property

#Region "Create, Initialize"
        ''' <summary>
        ''' The number of unit lines is fixed here from the current unit count. The index lookups in
        ''' SetLocationLeft and SetLocationTop expect one line per unit, so this must run again if
        ''' the units change.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            ' Clear the current structure so that it can be re-populated.
            m_labels.Clear()
            m_lines.Clear()

            ' Labels
            Dim myLabel As New XLabel
            myLabel.Alignment = StringAlignment.Far
            m_labels.Add(myLabel, "equals")
            myLabel = New XLabel
            myLabel.Alignment = StringAlignment.Far
            m_labels.Add(myLabel, "answer")

            ' Unit lines
            Dim xLine As XLine
            For i As Integer = 0 To ValueSet.CurrencyUnits.Count - 1
                xLine = New XLine
                m_lines.Add(xLine, "unit")
            Next i

            ' Answer Line
            xLine = New XLine
            m_lines.Add(xLine, "answer")

        End Sub

        ''' <summary>
        ''' Refreshes the structure property settings when changes occur to the text format settings.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal moneySize As Integer, showUnitLines As Boolean)

            ' Falls back to a 12-point sans-serif font so the labels can still be measured.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

            m_showUnitLines = showUnitLines
            ' Units are sized here because CalculateInnerWidth and CalculateInnerHeight read their
            ' widths and heights.
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                unit.SetDimensions(moneySize)
            Next

            'Labels
            m_labels("equals").Text = My.Resources.SymbolEquivalent
            m_labels("equals").Font = font
            m_labels("equals").Color = color
            m_labels("equals").CalculateDimensions()
            ' Uses the stored solution text as it is, so CalculateSolution or ReadXml must already
            ' have filled it.
            m_labels("answer").Text = ValueSet.Solution
            m_labels("answer").Font = font
            m_labels("answer").Color = keyColor
            m_labels("answer").CalculateDimensions()
            ' For example, an equals label 10 wide and an answer 40 wide give 2 + 10 + 2 + 40 =
            ' 54.
            SolutionWidth = 2 + m_labels("equals").Width + 2 + m_labels("answer").Width

            'Lines
            ' Write first settings to lines
            For Each line As XLine In m_lines
                ' This also colours the answer line; SetAnswerLineOptions can override that line
                ' later.
                line.Color = color
            Next
        End Sub

        ''' <summary>
        ''' The narrower width is stored so that SetLocationLeft wraps at the same points
        ''' ReCalculateHeight counts. The height uses m_maxCurrencyUnitHeight, so
        ''' CalculateDimensions must have run first.
        ''' </summary>
        Public Overrides Sub ReCalculateDimensions(newCurrencyUnitsWidth As Integer)
            CurrencyUnitsWidth = newCurrencyUnitsWidth
            ReCalculateHeight(newCurrencyUnitsWidth)
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        ''' <summary>
        ''' Each unit and each label adds its width plus a 2-pixel gap. For example, units 40 and 50
        ''' give 94 and labels 10 and 30 give 44, so InnerWidth is 138.
        ''' </summary>
        Private Sub CalculateInnerWidth()
            Dim totalWidth As Integer
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                totalWidth += unit.Width
                totalWidth += 2
            Next
            CurrencyUnitsWidth = totalWidth

            Dim labelsWidth As Integer
            For i As Integer = 0 To m_labels.Count - 1
                labelsWidth += m_labels(i).Width
                labelsWidth += 2
            Next
            InnerWidth = totalWidth + labelsWidth
            ' The outer width adds the exercise numbering area to the left of the content.
            OuterWidth = totalWidth + labelsWidth + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Measures a single row. When unit lines are shown, one answer-label height is added below
        ''' the units to make room for them.
        ''' </summary>
        Private Sub CalculateInnerHeight()
            Dim maxHeight As Integer
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                If unit.Height > maxHeight Then maxHeight = unit.Height
            Next
            m_maxCurrencyUnitHeight = maxHeight
            If m_showUnitLines Then maxHeight += m_labels("answer").Height
            InnerHeight = maxHeight
        End Sub

        ''' <summary>
        ''' Counts rows with the same break rule as SetLocationLeft. Each row adds the tallest unit
        ''' height, the label height when unit lines are shown, and 10. For example, with a limit of
        ''' 100, three units 40 wide and a height of 50, the third unit breaks at 84 + 40 &gt; 100,
        ''' giving two rows and 120.
        ''' </summary>
        Private Sub ReCalculateHeight(newCurrencyUnitsWidth As Integer)
            Dim totalHeight As Integer
            Dim totalWidth As Integer
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                If totalWidth + unit.Width > newCurrencyUnitsWidth Then
                    totalHeight += m_maxCurrencyUnitHeight
                    If m_showUnitLines Then totalHeight += m_labels("answer").Height
                    totalHeight += 10
                    totalWidth = 0
                End If
                totalWidth += unit.Width
                totalWidth += 2
            Next
            totalHeight += m_maxCurrencyUnitHeight
            If m_showUnitLines Then totalHeight += m_labels("answer").Height
            totalHeight += 10
            InnerHeight = totalHeight
        End Sub

#End Region

#Region "Location"
        ''' <summary>
        ''' Places the units in rows, wrapping back to the left edge when the next unit would pass
        ''' the single-row width. It then spans each unit's line under it and right-aligns the
        ''' equals sign and answer in the column.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim x As Integer = left + ExerciseNumberingAreaWidth
            m_maxCurrencyUnitsLeft = left + ExerciseNumberingAreaWidth + CurrencyUnitsWidth
            m_currencyUnitsLeftAlign = left + ExerciseNumberingAreaWidth
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                If x + unit.Width > m_maxCurrencyUnitsLeft Then
                    x = m_currencyUnitsLeftAlign
                End If
                unit.SetLocationLeft(x)
                x += unit.Width
                x += 2
            Next
            'move money unit lines left
            Dim pos As Integer
            For i As Integer = 0 To ValueSet.CurrencyUnits.Count - 1
                ' Each unit line covers the middle 60% of its unit. A unit at 100 with width 50
                ' gets X1 = 110 and X2 = 140.
                pos = ValueSet.CurrencyUnits(i).Left + CInt(ValueSet.CurrencyUnits(i).Width * 0.2)
                m_lines(i).X1 = pos
                pos = ValueSet.CurrencyUnits(i).Left + CInt(ValueSet.CurrencyUnits(i).Width * 0.8)
                m_lines(i).X2 = pos
            Next
            'move equals to left
            m_labels("equals").Left = left + columnWidth - SolutionWidth
            m_labels("answer").Left = m_labels("equals").Left + m_labels("equals").Width + 2
            m_lines("answer").X1 = m_labels("answer").Left
            m_lines("answer").X2 = left + columnWidth

        End Sub

        ''' <summary>
        ''' Detects a new row when a unit's Left is not greater than the previous unit's Left. This
        ''' needs the positions set by SetLocationLeft, and each row moves down by the same amounts
        ''' ReCalculateHeight adds.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            Dim currentTop As Integer = top
            Dim previousLeft As Integer
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                If unit.Left <= previousLeft Then
                    currentTop += (m_maxCurrencyUnitHeight + 10)
                    If m_showUnitLines Then
                        currentTop += m_labels("answer").Height
                    End If
                End If
                ' Bottom-aligns units in their row. With a row top of 100, a row height of 60 and
                ' a unit 40 tall, the unit's top is 120 and its bottom is 160.
                Dim heightCorrection As Integer = currentTop + m_maxCurrencyUnitHeight - unit.Height
                unit.SetLocationTop(heightCorrection)
                previousLeft = unit.Left
            Next
            'move money unit lines down
            For i As Integer = 0 To ValueSet.CurrencyUnits.Count - 1
                ' Puts each unit line one answer-label height below its unit's bottom, inside the
                ' space that CalculateInnerHeight and ReCalculateHeight keep when unit lines are
                ' shown.
                m_lines(i).Y1 = ValueSet.CurrencyUnits(i).Top + ValueSet.CurrencyUnits(i).Height + m_labels("answer").Height
                m_lines(i).Y2 = ValueSet.CurrencyUnits(i).Top + ValueSet.CurrencyUnits(i).Height + m_labels("answer").Height
            Next
            'move equals to top
            For Each label As XLabel In m_labels
                ' Centres each label vertically on the first row of units; integer division rounds
                ' both halves down.
                label.Top = top + (m_maxCurrencyUnitHeight \ 2) - (label.Height \ 2)
            Next
            'move answer line to top
            m_lines("answer").Y1 = m_labels("answer").Top + m_labels("answer").Height
            m_lines("answer").Y2 = m_labels("answer").Top + m_labels("answer").Height
        End Sub

        ''' <summary>
        ''' Only the colour changes, so no remeasuring or repositioning is needed.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            m_labels("answer").Color = keyColor
        End Sub


#End Region

#Region "Edit"
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()

            Return False
        End Function


#End Region

#Region "Links"

        ''' <summary>
        ''' Returns the stored solution text without recalculating it.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Return ValueSet.Solution
        End Function

#End Region

#Region "Properties"

        ''' <summary>
        ''' Applies only to the answer line; the unit lines keep the colour set in
        ''' RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)

            m_lines("answer").Visible = answerLineOptions.MyAnswerLineVisibility
            m_lines("answer").Color = answerLineOptions.MyAnswerLineColor
            m_lines("answer").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_lines("answer").Width = answerLineOptions.MyAnswerLineWidth

        End Sub

        ''' <summary>
        ''' Changes visibility only. Spacing for the unit lines comes from the m_showUnitLines flag
        ''' passed to RefreshStructureFormat, which is set separately.
        ''' </summary>
        Public Sub SetUnitLineVisibility(visible As Boolean)
            For Each line As XLine In m_lines
                If line.Key = "unit" Then
                    line.Visible = visible
                End If
            Next
        End Sub


#End Region

#Region "Adjust"
        ''' <summary>
        ''' Shifts every unit, label and line by the same amount, so the layout inside the exercise
        ''' keeps its shape without being recalculated.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                unit.AdjustLocationLeft(leftAdjustment)
            Next

            For Each xlabel As XLabel In m_labels
                xlabel.Left += leftAdjustment
            Next

            For Each xline As XLine In m_lines
                xline.X1 += leftAdjustment
                xline.X2 += leftAdjustment
            Next

        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                unit.AdjustLocationTop(topAdjustment)
            Next

            For Each xlabel As XLabel In m_labels
                xlabel.Top += topAdjustment
            Next

            For Each xline As XLine In m_lines
                xline.Y1 += topAdjustment
                xline.Y2 += topAdjustment
            Next

        End Sub


#End Region

        ''' <summary>
        ''' MemberwiseClone copies the references. The value set, both collections and the exercise
        ''' number are then replaced with the results of their own Clone methods, so the copy does
        ''' not hold the same objects as the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'shallow copy
            Dim copy As CountingMoneyExercise = DirectCast(Me.MemberwiseClone(), CountingMoneyExercise)
            'deep copy
            copy.ValueSet = DirectCast(Me.ValueSet.Clone(), CountingMoneyValueSet)
            copy.m_labels = DirectCast(Me.m_labels.Clone(), XLabelCollection)
            copy.m_lines = DirectCast(Me.m_lines.Clone(), XLineCollection)
            copy.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
            Return copy
        End Function

#Region "Draw"
        ''' <summary>
        ''' The answer text is drawn only when drawKey is set. Lines are drawn whenever they are
        ''' visible, so a copy without the key still shows an empty answer line.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                                  ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, _
                                  ByVal toPrinter As Boolean)
            'draw exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each unit As CurrencyUnit In ValueSet.CurrencyUnits
                unit.Draw(graphics, zoom, offsetLeft, offsetTop)
            Next
            m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then
                m_labels("answer").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            For Each line As XLine In m_lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub

#End Region

#Region "XmlReader"
        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
