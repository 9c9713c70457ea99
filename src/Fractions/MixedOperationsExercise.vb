' Lays out and draws one horizontal fraction exercise: a fraction, an operator sign, a second
' fraction, an equals sign, the solution, then an answer line that runs to the right edge of the
' column. A value set supplies the two operand fractions, the solution and the operation name.
' UpdateValues copies these into three fraction labels, and RefreshStructureFormat chooses the
' operator symbol from the operation name. The calls must come in order: CreateStructure adds the
' "operand" and "equals" labels and the "answerLine" line, which every later step looks up by key;
' CalculateDimensions sets the widths and heights that SetLocationLeft and SetLocationTop then
' read; the Adjust methods shift everything already placed. Draw shows the solution only when the
' key is requested, but it draws the operators and lines every time.
Namespace Fractions
Public Class MixedOperationsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Labels are looked up by the keys "operand" and "equals", so they can be used only after
    ''' CreateStructure has added them.
    ''' </summary>
    Private _labels As Components.XLabelCollection = New Components.XLabelCollection
    Private _lines As Components.XLineCollection = New Components.XLineCollection
    ''' <summary>
    ''' Three labels, one per fraction of the value set; the solution label gets the key color and
    ''' is drawn only with the key.
    ''' </summary>
    Private Fraction1Display As New Components.XFractionLabel, Fraction2Display As New Components.XFractionLabel, SolutionDisplay As New Components.XFractionLabel
    ''' <summary>
    ''' Starts as a new value set, but the constructor replaces it with the one passed in, and Clone
    ''' copies it.
    ''' </summary>
    Friend Property ValueSet As New MixedOperationsValueSet

    Public Sub New(ByVal valueSet As MixedOperationsValueSet)
        Me.ValueSet = valueSet
        ' Fills the fraction labels at once, so they hold the current values before any formatting
        ' or layout runs.
        UpdateValues(valueSet)
    End Sub

    Public Sub UpdateValues(ByVal valueSet As MixedOperationsValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        Dim numerator As Integer, denominator As Integer, cardinalNumber As Integer

        ' Each fraction hands over the same three parts (numerator, denominator, cardinal number)
        ' to its matching label.
        numerator = valueSet.Fraction1.Numerator
        denominator = valueSet.Fraction1.Denominator
        cardinalNumber = valueSet.Fraction1.CardinalNumber
        Fraction1Display.SetValues(numerator, denominator, cardinalNumber)

        numerator = valueSet.Fraction2.Numerator
        denominator = valueSet.Fraction2.Denominator
        cardinalNumber = valueSet.Fraction2.CardinalNumber
        Fraction2Display.SetValues(numerator, denominator, cardinalNumber)

        numerator = valueSet.Solution.Numerator
        denominator = valueSet.Solution.Denominator
        cardinalNumber = valueSet.Solution.CardinalNumber
        SolutionDisplay.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    Public Overrides Sub CreateStructure()
        'Clear any existing structures
        _lines.Clear()
        ' Clearing first means a second call rebuilds the label and line sets instead of adding
        ' more entries.
        _labels.Clear()

        Dim myLabel As Components.XLabel

        'Create the labels (including the plus/minus/times/divide sign)
        myLabel = New Components.XLabel
        ' The text, font and color are set later, in RefreshStructureFormat.
        _labels.Add(myLabel, "operand")

        myLabel = New Components.XLabel
        _labels.Add(myLabel, "equals")

        'create the answerline
        Dim newLine As New Components.XLine
        ' Its coordinates are set later, in SetLocationLeft and SetLocationTop.
        _lines.Add(newLine, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Fraction1Display.Update(font, reducedFont, color, keyColor)
        Fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The solution gets keyColor for both color arguments, so the answer appears entirely in
        ' the key color.
        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        'Format the + - = chars
        Select Case ValueSet.Operation
            ' Matching uses exact lowercase strings; any other operation name leaves the operand
            ' text as it was, while font, alignment and color are still applied below.
            Case "addition"
                _labels("operand").Text = My.Resources.SymbolAddition
            Case "subtraction"
                _labels("operand").Text = My.Resources.SymbolSubtraction
            Case "multiplication"
                _labels("operand").Text = My.Resources.SymbolMultiplication
            Case "division"
                _labels("operand").Text = MyMath.Utilities.GetHorizontalDivisionFormat()
        End Select
        _labels("operand").Font = font
        _labels("operand").Alignment = StringAlignment.Center
        _labels("operand").Color = color

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        'Format the answerline
        For Each myLine In _lines
            ' This colors every line, the answer line included; SetAnswerLineOptions can later set
            ' a different answer-line color.
            myLine.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Each part must know its own size before the total width below is summed from those
        ' sizes.
        Fraction1Display.CalculateDimensions()
        Fraction2Display.CalculateDimensions()
        SolutionDisplay.CalculateDimensions()

        For Each myLabel In _labels
            myLabel.CalculateDimensions()
        Next

        'calculate structure size
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim tempWidth As Integer
        tempWidth = 0

        '2 for space , fraction1display , 2 for space , operand , 2 for space , fraction2Display, equals , solution
        tempWidth += 2
        ' Example: fraction widths of 30 each, operand 10, equals 10 and solution 30 give
        ' 2+30+2+10+2+30+10+30 = 116, and OuterWidth adds the numbering area to that.
        tempWidth += Fraction1Display.Width
        tempWidth += 2
        tempWidth += _labels("operand").Width
        tempWidth += 2
        tempWidth += Fraction2Display.Width
        tempWidth += _labels("equals").Width
        tempWidth += SolutionDisplay.Width

        InnerWidth = tempWidth
        OuterWidth = tempWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the first fraction's height counts; the second fraction, the solution and the
        ' symbols are not considered.
        InnerHeight = Fraction1Display.Height
    End Sub

    ''' <summary>
    ''' The left positions repeat the order and the 2-unit gaps of CalculateInnerWidthHorizontal, so
    ''' the parts line up with the width computed there.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim nextLeft As Integer
        nextLeft = left
        nextLeft += ExerciseNumberingAreaWidth 'space for exercisenumber

        'Set controls
        '- fraction1 due to space
        nextLeft += 2
        Fraction1Display.SetHorizontalLeft(nextLeft)

        '- operand
        nextLeft += Fraction1Display.Width + 2
        _labels("operand").Left = nextLeft

        '- fraction2
        nextLeft += _labels("operand").Width + 2
        Fraction2Display.SetHorizontalLeft(nextLeft)

        '- equals
        nextLeft += Fraction2Display.Width
        _labels("equals").Left = nextLeft

        '- answer
        nextLeft += _labels("equals").Width
        SolutionDisplay.SetHorizontalLeft(nextLeft)

        '- answerline
        _lines("answerLine").X1 = nextLeft
        ' The answer line starts at the solution's left edge and runs to left + columnWidth, the
        ' right edge of the column, not just under the solution.
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Fraction1Display.SetLocationTop(top)
        Fraction2Display.SetLocationTop(top)
        SolutionDisplay.SetLocationTop(top)

        '- symbols
        Dim nextTop As Integer
        ' Centers the symbols on the first fraction. Example: top 100, fraction height 40, equals
        ' height 16 gives 100 + 20 - 8 = 112. The operand uses the same top, sized by the equals
        ' label.
        nextTop = top + Fraction1Display.Height \ 2 - _labels("equals").Height \ 2
        _labels("equals").Top = nextTop
        _labels("operand").Top = nextTop

        '- answerline
        _lines("answerLine").Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        ' Both ends share the Y value at the solution's bottom edge, so the line is horizontal and
        ' sits under the answer.
        _lines("answerLine").Y2 = SolutionDisplay.Top + SolutionDisplay.Height
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Fraction2Display.AdjustLocationLeft(leftAdjustment)
        SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        ' Labels and lines hold plain coordinates, so they are shifted directly; the fraction
        ' labels shift themselves.
        For Each myLabel In _labels : myLabel.Left += leftAdjustment : Next
        For Each myLine In _lines : myLine.X1 += leftAdjustment : myLine.X2 += leftAdjustment : Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Fraction1Display.AdjustLocationTop(topAdjustment)
        Fraction2Display.AdjustLocationTop(topAdjustment)
        SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each myLabel In _labels : myLabel.Top += topAdjustment : Next
        For Each myLine In _lines : myLine.Y1 += topAdjustment : myLine.Y2 += topAdjustment : Next
    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        ' Replaces the settings RefreshStructureFormat applied, including the color it set.
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the solution is recolored, since it is the one part drawn in the key color.
        SolutionDisplay.SetColor(keyColor)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        'draw the exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' The solution is drawn only for the key; the operators and answer line are drawn either
        ' way.
        If drawKey Then SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw answerline
        For Each myLine In _lines
            myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        ' Formatting the solution is left entirely to the value set.
        Return ValueSet.AcquireFormattedSolution()
    End Function

    Public Overrides Function Edit() As Boolean
        Dim editor As New MixedOperationsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.Setup(ValueSet.Fraction1, ValueSet.Fraction2)
        Dim myDialogResult As DialogResult = editor.ShowDialog()

        ' On OK, the operands are replaced, the solution is recalculated from them, and the labels
        ' are refreshed; the result tells whether the dialog was confirmed.
        If myDialogResult = DialogResult.OK Then
            ValueSet.Fraction1 = editor.AcquireFraction1()
            ValueSet.Fraction2 = editor.AcquireFraction2()
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet)
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so each part that draws is recreated below. ValueSet
        ' is copied as well, so the clone and the original each keep their own value set.
        Dim myClone As MixedOperationsExercise = CType(MemberwiseClone(), MixedOperationsExercise)

        'recreate all referenced objects
        myClone.Fraction1Display = CType(Fraction1Display.Clone(), Components.XFractionLabel)
        myClone.Fraction2Display = CType(Fraction2Display.Clone(), Components.XFractionLabel)
        myClone.SolutionDisplay = CType(SolutionDisplay.Clone(), Components.XFractionLabel)
        myClone._labels = CType(_labels.Clone(), Components.XLabelCollection)
        myClone._lines = CType(_lines.Clone(), Components.XLineCollection)
        myClone.ValueSet = CType(ValueSet.Clone(), MixedOperationsValueSet)
        myClone.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

        Return myClone
    End Function

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
