' Represents one exponent exercise on the page: the base, a smaller exponent, an equals sign, then
' the answer in a fraction label with an answer line beneath it. CreateStructure builds the parts,
' and RefreshStructureFormat gives them text, fonts and colors and measures them.
' CalculateDimensions totals the size, SetLocationLeft and SetLocationTop place each part, and the
' Adjust methods shift them later. Draw paints the answer only when drawing the key, and Edit
' changes the base and exponent through a dialog and recomputes the answer.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common

Public Class ExponentsExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels are looked up by the keys "number", "exponent" and "equals"; the single line is
    ''' looked up as "answerLine".
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection

    Private _valueSet As New ExponentsValueSet
    ''' <summary>
    ''' Displays the answer from the value set's numerator, denominator and whole-number parts.
    ''' </summary>
    Private _solution As New XFractionLabel 'reuse XFraction label

    ''' <summary>
    ''' The value set's Base, Exponent and answer parts drive every label and the answer.
    ''' </summary>
    Public Sub New(valueSet As ExponentsValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first lets this run again after regeneration, reopening or shuffling without piling
    ''' up parts; texts and fonts are filled later by RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        SetSolutionValues()

        Dim label1 As New XLabel
        label1.Alignment = StringAlignment.Far
        _labels.Add(label1, "number")

        label1 = New XLabel
        label1.Alignment = StringAlignment.Far
        _labels.Add(label1, "exponent")

        label1 = New XLabel
        label1.Alignment = StringAlignment.Far
        _labels.Add(label1, "equals")

        Dim line1 As New XLine
        _lines.Add(line1, "answerLine")
    End Sub

    Private Sub SetSolutionValues()
        ' Converts the value set's answer parts to Decimal for the fraction label.
        Dim numerator As Decimal = CDec(_valueSet.Numerator)
        Dim denominator As Decimal = CDec(_valueSet.Denominator)
        Dim wholeNumber As Decimal = CDec(_valueSet.WholeNumber)

        _solution.SetValues(numerator, denominator, wholeNumber)
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        'exponents font
        Dim exponentFontSize As Single = CSng(font.Size * 0.6)
        Dim exponentsFont As New Font(font.FontFamily, exponentFontSize, font.Style)

        'solution font
        Dim solutionFontSize As Single = CSng(font.Size * 0.7)
        Dim solutionFont As New Font(font.FontFamily, solutionFontSize, font.Style)

        For Each label1 As XLabel In _labels
            Select Case label1.Key
                Case "number"
                    ' A negative base gets parentheses only when SetSolutions chose to enclose it;
                    ' for example, -1234 becomes "(-1,234)" in a culture that groups digits with
                    ' commas.
                    If _valueSet.Base < 0 Then
                        If _valueSet.EncloseNegativeValues Then
                            label1.Text = "(" & _valueSet.Base.ToString("n0", CultureInfo.CurrentCulture) & ")"
                        Else
                            label1.Text = _valueSet.Base.ToString("n0", CultureInfo.CurrentCulture)
                        End If
                    Else
                        label1.Text = _valueSet.Base.ToString("n0", CultureInfo.CurrentCulture)
                    End If
                    label1.Font = font
                Case "exponent"
                    ' Plain digits, without the group separators used for the base.
                    label1.Text = CStr(_valueSet.Exponent)
                    label1.Font = exponentsFont
                Case "equals"
                    label1.Text = My.Resources.SymbolEquivalent
                    label1.Font = font
            End Select
            label1.Color = color
            ' Measured after text and font change, so CalculateDimensions sees the current widths.
            label1.CalculateDimensions()
        Next

        ' The answer uses keyColor for both of its colors.
        _solution.Update(font, solutionFont, keyColor, keyColor) 'reuse xFractionLabel

        For Each answerLine As XLine In _lines
            answerLine.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        _solution.CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' The base label adds its width minus 2, so the exponent sits close to it; every other label
    ''' adds its width plus 2. For example, widths 30, 10 and 12 with an answer 40 wide give 28 + 12
    ''' + 14 + 40 = 94, and OuterWidth adds the numbering area to that.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim valueWidth As Integer = 0

        For Each label1 As XLabel In _labels
            If label1.Key = "number" Then
                valueWidth += label1.Width
                valueWidth -= 2
            Else
                valueWidth += label1.Width
                valueWidth += 2
            End If
        Next

        valueWidth += _solution.Width

        InnerWidth = valueWidth
        OuterWidth = valueWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the answer alone.
        InnerHeight = _solution.Height
    End Sub

    ''' <summary>
    ''' Steps through the labels with the same -2/+2 spacing as CalculateInnerWidthHorizontal,
    ''' starting right of the numbering area. The answer begins where the labels end, and the answer
    ''' line runs from there to the column's right edge at left + columnWidth.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth

        For Each label1 As XLabel In _labels
            label1.Left = currentLeft

            If label1.Key = "number" Then
                currentLeft += label1.Width
                currentLeft -= 2
            Else
                currentLeft += (label1.Width + 2)
            End If
        Next

        _solution.SetHorizontalLeft(currentLeft)

        _lines("answerLine").X1 = currentLeft
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        Dim tempLabel As XLabel = Nothing

        For Each label1 As XLabel In _labels
            tempLabel = label1
            ' All labels share the exercise's top, as set by the base call.
            tempLabel.Top = Me.Top
        Next

        ' Centers the answer on the base label's midline using integer division: top 50, label
        ' height 20 and answer height 40 give 50 + 10 - 20 = 40.
        Dim newTop As Integer = top + (_labels("number").Height \ 2) - _solution.Height \ 2
        _solution.SetLocationTop(newTop)

        ' The answer line lies horizontally along the answer's bottom edge.
        _lines("answerLine").Y1 = _solution.Top + _solution.Height
        _lines("answerLine").Y2 = _solution.Top + _solution.Height
    End Sub

    ''' <summary>
    ''' Only the answer is recolored, since it is the only part drawn as key.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _solution.SetColor(keyColor)
    End Sub

    ''' <summary>
    ''' Shows the base and exponent in a dialog that accepts negatives. On OK with both fields
    ''' filled, it stores the integers, recomputes the answer, updates the answer label and returns
    ''' True. Label texts keep their old values until RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using edtr As New TwoNumberEditor With {.AllowNegative = True}

        edtr.GroupBox1.Text = ExerciseNumber.Text 'choose exercise number to display
        edtr.TextBox1.Text = CStr(_valueSet.Base)
        edtr.TextBox2.Text = CStr(_valueSet.Exponent)

        Dim ds As DialogResult = edtr.ShowDialog
        If ds = DialogResult.OK Then
            If Not edtr.TextBox1.Text = String.Empty And Not edtr.TextBox2.Text = String.Empty Then
                'set new equation
                _valueSet.Base = CInt(edtr.TextBox1.Text)
                _valueSet.Exponent = CInt(edtr.TextBox2.Text)

                _valueSet.CalculateSolution()
                SetSolutionValues()

                Return True
            End If
        End If

        Return False
        End Using
    End Function

    ''' <summary>
    ''' EditItem passes this text to the answer bank.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return _solution.ToString
    End Function

    ''' <summary>
    ''' Draw checks Visible, so a hidden line is skipped.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Shifts every part by the same amount; lines move both endpoints, so their length is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label1 As XLabel In _labels
            label1.Left = label1.Left + leftAdjustment
        Next 'Label

        _solution.AdjustLocationLeft(leftAdjustment)

        For Each line1 As XLine In _lines
            line1.X1 = line1.X1 + leftAdjustment
            line1.X2 = line1.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label1 As XLabel In _labels
            label1.Top = label1.Top + topAdjustment
        Next

        _solution.AdjustLocationTop(topAdjustment)

        For Each line1 As XLine In _lines
            line1.Y1 = line1.Y1 + topAdjustment
            line1.Y2 = line1.Y2 + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Copies the value set, answer, labels, lines and number label, so the clone's parts can be
    ''' moved or edited without touching this exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clone1 As ExponentsExercise = CType(MemberwiseClone(), ExponentsExercise)
        clone1._valueSet = CType(_valueSet.Clone, ExponentsValueSet)
        clone1._solution = CType(_solution.Clone, XFractionLabel)

        clone1._labels = CType(_labels.Clone, XLabelCollection)
        clone1._lines = CType(_lines.Clone, XLineCollection)
        clone1.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return clone1
    End Function

    ''' <summary>
    ''' Numbering and labels always draw; the answer draws only when drawKey is set, and each line
    ''' only when it is visible.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label1 As XLabel In _labels
            label1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        If drawKey Then _solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each line1 As XLine In _lines
            If line1.Visible Then line1.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
