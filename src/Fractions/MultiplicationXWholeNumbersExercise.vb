' Lays out and draws one fraction exercise: a first fraction, an operator label, a second
' fraction, an equals label, a solution, and an answer line under the solution. UpdateValues
' copies the value set's numbers into the three fraction displays. CreateStructure builds the
' keyed labels and line that RefreshStructureFormat, the layout methods and Draw look up, so it
' must run before them. Layout runs in stages: CalculateDimensions measures, SetLocationLeft and
' SetLocationTop place items from absolute origins, and the Adjust methods shift everything
' already placed by a delta. Edit round-trips the operands through a dialog and refreshes the
' displays.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Properties


Namespace Fractions
Public Class MultiplicationXWholeNumbersExercise
    Inherits Items.Exercise


    ''' <summary>
    ''' Stores the value set and fills the fraction displays at once, but does not build the labels
    ''' and line; CreateStructure has to be called separately.
    ''' </summary>
    Public Sub New(ByVal valueSet As MultiplicationXWholeNumbersValueSet)
        Me.ValueSet = valueSet
        UpdateValues(valueSet)
    End Sub


    Friend Property ValueSet() As MultiplicationXWholeNumbersValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MultiplicationXWholeNumbersValueSet)
            _valueSet = value
        End Set
    End Property


#Region "Variables"
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection

    Private Fraction1Display As New XFractionLabel
    Private Fraction2Display As New XFractionLabel
    Private SolutionDisplay As New XFractionLabel

    ''' <summary>
    ''' The initial instance is replaced by the constructor, so it only matters if ValueSet is read
    ''' before construction finishes.
    ''' </summary>
    Private _valueSet As New MultiplicationXWholeNumbersValueSet
#End Region


    ''' <summary>
    ''' Each display receives the numerator, denominator and cardinal number of its fraction. Edit
    ''' reuses this after recalculating the solution, so the solution display stays in step with the
    ''' value set.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As MultiplicationXWholeNumbersValueSet)
        If valueSet Is Nothing Then
            Throw New ArgumentNullException("valueSet")
        End If

        Dim n As Integer
        Dim d As Integer
        Dim c As Integer

        n = valueSet.Fraction1.Numerator
        d = valueSet.Fraction1.Denominator
        c = valueSet.Fraction1.CardinalNumber
        Fraction1Display.SetValues(n, d, c)

        n = valueSet.Fraction2.Numerator
        d = valueSet.Fraction2.Denominator
        c = valueSet.Fraction2.CardinalNumber
        Fraction2Display.SetValues(n, d, c)

        n = valueSet.Solution.Numerator
        d = valueSet.Solution.Denominator
        c = valueSet.Solution.CardinalNumber
        SolutionDisplay.SetValues(n, d, c)
    End Sub

    ''' <summary>
    ''' Clearing first lets a repeated call rebuild the structure instead of adding to earlier
    ''' entries. The keys "operand", "equals" and "answerLine" are the ones every other method
    ''' indexes by.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _lines.Clear()
        _labels.Clear()

        Dim label As XLabel

        label = New XLabel
        _labels.Add(label, "operand")

        label = New XLabel
        _labels.Add(label, "equals")

        Dim line As XLine

        line = New XLine
        _lines.Add(line, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Fraction1Display.Update(font, reducedFont, color, keyColor)
        Fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The solution gets keyColor for both colour arguments, so the answer is always shown in
        ' the key colour.
        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        ' Task 0 shows a configurable word from the app settings, falling back to the resource
        ' symbol when that setting is blank or only whitespace. Any other task shows the
        ' multiplication sign.
        If ValueSet.Task = 0 Then
            Dim str$ = FormWorkspace.AppSettings.MultiplicationOfFormat
            If str.Trim <> String.Empty Then
                _labels("operand").Text = FormWorkspace.AppSettings.MultiplicationOfFormat
            Else
                _labels("operand").Text = My.Resources.SymbolOf
            End If
        Else
            _labels("operand").Text = My.Resources.SymbolMultiplication
        End If

        _labels("operand").Font = font
        _labels("operand").Alignment = StringAlignment.Center
        _labels("operand").Color = color

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        ' This colours every line, including the answer line; SetAnswerLineOptions can later
        ' override that colour.
        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Every child must be measured before the width and height sums below, because they read
        ' the measured sizes.
        Fraction1Display.CalculateDimensions()
        Fraction2Display.CalculateDimensions()
        SolutionDisplay.CalculateDimensions()
        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Only the first fraction and the operand have 2-pixel gaps; the equals label and solution sit
    ''' flush. With widths 30, 10, 30, 10 and 30, the inner width is 2+30+2+10+2+30+10+30 = 116, and
    ''' the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        width += 2
        width += Fraction1Display.Width
        width += 2
        width += _labels("operand").Width
        width += 2
        width += Fraction2Display.Width
        width += _labels("equals").Width
        width += SolutionDisplay.Width

        MyBase.InnerWidth = width
        MyBase.OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Inner height comes from the first fraction alone; the other displays do not affect it.
        MyBase.InnerHeight = Fraction1Display.Height
    End Sub

    ''' <summary>
    ''' x walks left to right with the same gaps as CalculateInnerWidthHorizontal, so the placed
    ''' items fill exactly the measured width after the numbering area.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim x As Integer
        x = left
        x += ExerciseNumberingAreaWidth

        x += 2
        Fraction1Display.SetHorizontalLeft(x)
        x += Fraction1Display.Width + 2

        _labels("operand").Left = x
        x += _labels("operand").Width + 2

        Fraction2Display.SetHorizontalLeft(x)
        x += Fraction2Display.Width
        _labels("equals").Left = x
        x += _labels("equals").Width

        SolutionDisplay.SetHorizontalLeft(x)

        ' The answer line starts where the solution starts and runs to the right edge of the
        ' column (left + columnWidth), not just to the solution's width.
        _lines("answerLine").X1 = x
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Fraction1Display.SetLocationTop(top)
        Fraction2Display.SetLocationTop(top)
        SolutionDisplay.SetLocationTop(top)

        Dim y As Integer
        y = top
        ' Both labels are centred on the first fraction using the equals label's height. With a
        ' fraction height of 41 and a label height of 15, y = top + 20 - 7 = top + 13, using
        ' integer division.
        y += (Fraction1Display.Height \ 2) - (_labels("equals").Height \ 2)
        _labels("equals").Top = y
        _labels("operand").Top = y

        ' The line depends on SolutionDisplay.Top, which the SetLocationTop call above has just
        ' set, so the line sits on the solution's bottom edge.
        _lines("answerLine").Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        _lines("answerLine").Y2 = SolutionDisplay.Top + SolutionDisplay.Height
    End Sub

    ''' <summary>
    ''' Shifts every already-placed item by the same delta instead of recomputing the layout; both
    ''' ends of each line move, so the line length is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Fraction2Display.AdjustLocationLeft(leftAdjustment)
        SolutionDisplay.AdjustLocationLeft(leftAdjustment)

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

        Fraction1Display.AdjustLocationTop(topAdjustment)
        Fraction2Display.AdjustLocationTop(topAdjustment)
        SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' These settings override the colour applied in RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the solution is recoloured, matching the key colour that RefreshStructureFormat gives
    ''' it.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        SolutionDisplay.SetColor(keyColor)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean,
                              ByVal toPrinter As Boolean)
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The solution is drawn only for the key; the answer line below is drawn either way,
        ' subject to its own visibility.
        If drawKey Then SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each line As XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution()
    End Function

    Public Overrides Function Edit() As Boolean
        Using form As New DivisionWholeNumbersEditor
        form.GroupBox1.Text = MyBase.ExerciseNumber.Text

        ' For task 0 the editor gets the first fraction and the second fraction's cardinal number;
        ' otherwise the roles are swapped, so the editor always sees the same arrangement.
        If ValueSet.Task = 0 Then
            form.Setup(ValueSet.Fraction1, ValueSet.Fraction2.CardinalNumber)
        Else
            form.Setup(ValueSet.Fraction2, ValueSet.Fraction1.CardinalNumber)
        End If

        Dim result As DialogResult = form.ShowDialog
        If result = DialogResult.OK Then
            ' The editor's results are mapped back in the same order they were passed in, so each
            ' fraction returns to its original position.
            If ValueSet.Task = 0 Then
                ValueSet.Fraction1 = form.AcquireFraction1
                ValueSet.Fraction2 = form.AcquireFraction2
            Else
                ValueSet.Fraction1 = form.AcquireFraction2
                ValueSet.Fraction2 = form.AcquireFraction1
            End If
            ' The solution is recomputed before UpdateValues so the solution display shows the new
            ' result. Returning True reports a change; a cancelled dialog leaves the value set
            ' untouched and returns False.
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet)
            Return True
        End If

        Return False
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim item As MultiplicationXWholeNumbersExercise
        ' MemberwiseClone shares references, so the value set, displays, labels, lines and exercise
        ' number are cloned separately. Otherwise, moving or editing the copy would also change the
        ' original.
        item = MyBase.MemberwiseClone()

        item._valueSet = CType(_valueSet.Clone(), MultiplicationXWholeNumbersValueSet)

        item.Fraction1Display = Fraction1Display.Clone
        item.Fraction2Display = Fraction2Display.Clone
        item.SolutionDisplay = SolutionDisplay.Clone

        item._labels = CType(_labels.Clone(), XLabelCollection)
        item._lines = CType(_lines.Clone(), XLineCollection)
        item.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return item
    End Function

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
