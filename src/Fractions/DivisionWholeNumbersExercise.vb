' Lays out and draws one worksheet exercise of the form operand ÷ operand = solution in a single
' row, with an answer line under the solution, taking its numbers from a
' DivisionWholeNumbersValueSet. UpdateValues copies the value set into three fraction displays.
' CreateStructure builds the keyed labels and line that RefreshStructureFormat,
' CalculateDimensions, positioning and Draw look up by name, so it has to run first. Widths come
' from CalculateDimensions and are read by SetLocationLeft, so dimensions must be calculated
' before placement. Edit round-trips the values through DivisionWholeNumbersEditor, swapping
' operands when the task is RemoveWholePart, then recomputes the solution.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Fractions

    Public Class DivisionWholeNumbersExercise : Inherits Exercise

#Region "Components"

        Private _labels As XLabelCollection = New XLabelCollection
        Private _lines As XLineCollection = New XLineCollection
        Private _fraction1Display As XFractionLabel = New XFractionLabel
        Private _fraction2Display As XFractionLabel = New XFractionLabel
        Private _solutionDisplay As XFractionLabel = New XFractionLabel

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Replaced by the constructor's argument, so this initial instance is not kept.
        ''' </summary>
        Private _valueSet As DivisionWholeNumbersValueSet = New DivisionWholeNumbersValueSet
        Public Sub New(ByVal valueSet As DivisionWholeNumbersValueSet)
            _valueSet = valueSet
            UpdateValues(valueSet)
        End Sub

        ''' <summary>
        ''' Only copies the numerator, denominator and whole part of each value-set fraction into
        ''' its display; sizes and positions are not recalculated here.
        ''' </summary>
        Public Sub UpdateValues(ByVal valueSet As DivisionWholeNumbersValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

            Dim numerator As Integer = valueSet.Fraction1.Numerator
            Dim denominator As Integer = valueSet.Fraction1.Denominator
            Dim wholeNumber As Integer = valueSet.Fraction1.CardinalNumber
            _fraction1Display.SetValues(numerator, denominator, wholeNumber)

            numerator = valueSet.Fraction2.Numerator
            denominator = valueSet.Fraction2.Denominator
            wholeNumber = valueSet.Fraction2.CardinalNumber
            _fraction2Display.SetValues(numerator, denominator, wholeNumber)

            numerator = valueSet.Solution.Numerator
            denominator = valueSet.Solution.Denominator
            wholeNumber = valueSet.Solution.CardinalNumber
            _solutionDisplay.SetValues(numerator, denominator, wholeNumber)
        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub CreateStructure()
            ' Clearing first lets a repeated call rebuild the structure instead of adding to it.
            _lines.Clear()
            _labels.Clear()
            'LABELS
            Dim newLabel As XLabel = Nothing
            ' Later methods look these parts up by the keys operand, equals and answerLine, so the
            ' keys added here must match those lookups.
            newLabel = New XLabel : _labels.Add(newLabel, "operand")
            newLabel = New XLabel : _labels.Add(newLabel, "equals")
            'LINES
            Dim newLine As XLine = Nothing
            newLine = New XLine : _lines.Add(newLine, "answerLine")
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal reducedFont As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
            _fraction1Display.Update(font, reducedFont, color, keyColor)
            _fraction2Display.Update(font, reducedFont, color, keyColor)
            ' The solution passes keyColor for both colour arguments, so the whole answer is drawn
            ' in the key colour.
            _solutionDisplay.Update(font, reducedFont, keyColor, keyColor)

            'OPERATION
            _labels("operand").Text = Utilities.GetHorizontalDivisionFormat()
            _labels("operand").Font = font
            _labels("operand").Alignment = StringAlignment.Center
            _labels("operand").Color = color
            'EQUAL SIGN
            _labels("equals").Text = My.Resources.SymbolEquivalent
            _labels("equals").Font = font
            _labels("equals").Alignment = StringAlignment.Center
            _labels("equals").Color = color

            'Colors for lines
            For Each line As XLine In _lines
                ' Every line takes the text colour here, which overrides any answer-line colour
                ' set earlier by SetAnswerLineOptions; call that method after this one to keep its
                ' colour.
                line.Color = color
            Next
        End Sub

        Public Overrides Sub CalculateDimensions()
            _fraction1Display.CalculateDimensions()
            _fraction2Display.CalculateDimensions()
            _solutionDisplay.CalculateDimensions()
            For Each label As XLabel In _labels
                label.CalculateDimensions()
            Next
            ' Child dimensions are calculated first because the width and height sums read them.
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

#Region "Horizontal"

        Private Sub CalculateInnerWidthHorizontal()
            Dim totalWidth As Integer = Nothing
            ' Sums gaps and widths in the same order SetLocationLeft places them: 2 before the
            ' first operand, 2 after it and 2 after the operator, with none around the equals
            ' sign. With widths 40, 12, 30, 12 and 40, the inner width is 2+40+2+12+2+30+12+40 =
            ' 140, and the outer width adds the numbering area.
            totalWidth += 2
            totalWidth += _fraction1Display.Width
            totalWidth += 2 'padding
            totalWidth += _labels("operand").Width
            totalWidth += 2 'padding
            totalWidth += _fraction2Display.Width
            totalWidth += _labels("equals").Width
            totalWidth += _solutionDisplay.Width

            Me.InnerWidth = totalWidth
            Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' Only the first operand's display height is used for the row.
            Me.InnerHeight = _fraction1Display.Height
        End Sub

#End Region

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            ' Example: left 100 and numbering width 20 put the first operand at 122; with a
            ' 40-wide operand, the operator starts at 164.
            Dim pos As Integer = left

            pos += Me.ExerciseNumberingAreaWidth
            pos += 2 'space before display
            _fraction1Display.SetHorizontalLeft(pos)

            'space before operand
            pos += _fraction1Display.Width + 2
            _labels("operand").Left = pos

            'space before fraction 2
            pos += _labels("operand").Width + 2

            _fraction2Display.SetHorizontalLeft(pos)
            'space before equal
            pos += _fraction2Display.Width
            _labels("equals").Left = pos

            pos += _labels("equals").Width
            _solutionDisplay.SetHorizontalLeft(pos)


            ' The answer line runs from the solution's left edge to the right edge of the column,
            ' so it stretches over whatever space remains.
            _lines("answerLine").X1 = pos
            _lines("answerLine").X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            _fraction1Display.SetLocationTop(top)
            _fraction2Display.SetLocationTop(top)
            _solutionDisplay.SetLocationTop(top)

            ' Centres both labels on the first operand using the equals label's height. With top
            ' 50, display height 40 and label height 16, this gives 50 + 20 - 8 = 62, and integer
            ' division drops halves.
            Dim mid As Integer = top + (_fraction1Display.Height \ 2) - (_labels("equals").Height \ 2)
            _labels("equals").Top = mid
            _labels("operand").Top = mid


            ' Both ends share one Y, so the line lies flat along the bottom of the solution
            ' display.
            _lines("answerLine").Y1 = _solutionDisplay.Top + _solutionDisplay.Height
            _lines("answerLine").Y2 = _solutionDisplay.Top + _solutionDisplay.Height
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            ' Shifts every part by the same amount so the spacing set by SetLocationLeft is kept,
            ' and lines move both endpoints.
            _fraction1Display.AdjustLocationLeft(leftAdjustment)
            _fraction2Display.AdjustLocationLeft(leftAdjustment)
            _solutionDisplay.AdjustLocationLeft(leftAdjustment)
            For Each label As XLabel In _labels
                label.Left += leftAdjustment
            Next
            For Each line As XLine In _lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            ' Same as the horizontal shift, applied to tops and line Y coordinates.
            _fraction1Display.AdjustLocationTop(topAdjustment)
            _fraction2Display.AdjustLocationTop(topAdjustment)
            _solutionDisplay.AdjustLocationTop(topAdjustment)
            For Each label As XLabel In _labels
                label.Top += topAdjustment
            Next
            For Each line As XLine In _lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
            _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)
            ' Only the solution uses the key colour, so it is the only display recoloured.
            _solutionDisplay.SetColor(keyColor)
        End Sub

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The solution appears only when drawing the key; the operator, equals sign and answer
            ' line are drawn either way, leaving a blank to fill.
            If drawKey Then _solutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each line As XLine In _lines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

        Public Overrides Function AcquireFormattedSolution() As String
            ' Delegates formatting to the value set, so the text reflects the values stored there
            ' rather than the displays.
            Return _valueSet.AcquireFormattedSolution()
        End Function

        Public Overrides Function Edit() As Boolean
            Dim editor As DivisionWholeNumbersEditor = New DivisionWholeNumbersEditor
            editor.GroupBox1.Text = Me.ExerciseNumber.Text
            'Setup
            If _valueSet.Task = DivisionWholeNumbersValueSet.Tasks.RemoveWholePart Then
                ' For RemoveWholePart, the first operand is the whole number and the second is the
                ' fraction. The editor always takes the fraction first and the whole number
                ' second, so the arguments are swapped.
                editor.Setup(_valueSet.Fraction2, _valueSet.Fraction1.CardinalNumber)
            Else
                editor.Setup(_valueSet.Fraction1, _valueSet.Fraction2.CardinalNumber)
            End If
            'Run Dialog
            Dim answer As DialogResult = editor.ShowDialog
            'Interpret Results
            If answer = Windows.Forms.DialogResult.OK Then
                If _valueSet.Task = DivisionWholeNumbersValueSet.Tasks.RemoveWholePart Then
                    ' The swap is undone on the way back: the whole-only result from
                    ' AcquireFraction2 goes into Fraction1.
                    _valueSet.Fraction1 = editor.AcquireFraction2()
                    _valueSet.Fraction2 = editor.AcquireFraction1()
                Else
                    _valueSet.Fraction1 = editor.AcquireFraction1()
                    _valueSet.Fraction2 = editor.AcquireFraction2()
                End If
                ' The solution is recomputed from the new operands before the displays are
                ' refreshed from the value set.
                _valueSet.CalculateSolution()
                UpdateValues(_valueSet)
                Return True
            Else
                ' Any result other than OK leaves the value set untouched.
                Return False
            End If
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares references, so every drawable part is replaced to let the
            ' copy be positioned on its own, and _valueSet is cloned so that editing the copy
            ' leaves the original's values alone.
            Dim clonedExercise As DivisionWholeNumbersExercise = CType(Me.MemberwiseClone, DivisionWholeNumbersExercise)

            clonedExercise._valueSet = CType(_valueSet.Clone, DivisionWholeNumbersValueSet)

            clonedExercise._fraction1Display = CType(_fraction1Display.Clone, XFractionLabel)
            clonedExercise._fraction2Display = CType(_fraction2Display.Clone, XFractionLabel)
            clonedExercise._solutionDisplay = CType(_solutionDisplay.Clone, XFractionLabel)

            clonedExercise._labels = CType(_labels.Clone, XLabelCollection)

            clonedExercise._lines = CType(_lines.Clone, XLineCollection)

            clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
            Return clonedExercise
        End Function

        Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function
#End Region

    End Class
End Namespace
