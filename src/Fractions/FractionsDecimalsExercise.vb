' Shows a fraction and its decimal value as one row, either fraction = decimal or decimal =
' fraction as ValueSet.FractionToDecimal chooses, with an answer line under the side to be worked
' out. CreateStructure must run first, because the later steps look up the "decimal", "equals" and
' "answerLine" entries it adds. After it, RefreshStructureFormat sets text, fonts and colours,
' CalculateDimensions measures the parts, SetLocationLeft and SetLocationTop place them, and Draw
' paints them. The answer side takes the key colour and is painted only when drawKey is set. Edit
' opens FractionsDecimalsEditor and pushes the result into ValueSet and the fraction display.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items

Namespace Fractions
Public Class FractionsDecimalsExercise
    Inherits Exercise

    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' The fraction is kept outside _labels, so the loops over _labels never reach it and each
    ''' layout method moves or measures it separately.
    ''' </summary>
    Private FractionDisplay As New XFractionLabel

    Friend Property ValueSet As New FractionsDecimalsValueSet

    Public Sub New(ByVal valueSet As FractionsDecimalsValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
        ' The display is filled from the value set at once, so a value set holding no fraction
        ' makes UpdateValues throw.
        UpdateValues(valueSet.Fraction)
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first means that a repeated call starts from empty instead of adding a second
        ' set of entries.
        _lines.Clear()
        _labels.Clear()

        Dim decimalValue As New XLabel
        _labels.Add(decimalValue, "decimal")

        Dim equals As New XLabel
        _labels.Add(equals, "equals")

        Dim line As New XLine
        _lines.Add(line, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        ' When the decimal is the answer, the fraction keeps the normal colour. Otherwise both
        ' colours passed are keyColor, so the whole fraction takes the key colour.
        If ValueSet.FractionToDecimal = True Then
            FractionDisplay.Update(font, reducedFont, color, keyColor)
        Else
            FractionDisplay.Update(font, reducedFont, keyColor, keyColor)
        End If
        ' Decimal.Round uses banker's rounding, so 1/7 shows as 0.143 and 1/16 (0.0625) as 0.062.
        ' The label text changes only here, so edits show once this runs again.
        _labels("decimal").Text = MyMath.Utilities.NumberToCurrentCultureFormat(Decimal.Round(ValueSet.DecimalValue, 3))
        _labels("decimal").Font = font
        _labels("decimal").Alignment = StringAlignment.Near
        If ValueSet.FractionToDecimal = True Then
            _labels("decimal").Color = keyColor
        Else
            _labels("decimal").Color = color
        End If

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        ' SetAnswerLineOptions can later replace this colour on the answer line.
        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Sub UpdateValues(ByVal fraction As Fraction)
        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
        Dim numeratorOne As Integer = fraction.Numerator
        Dim denominatorOne As Integer = fraction.Denominator
        Dim wholeNumberOne As Integer = fraction.CardinalNumber

        FractionDisplay.SetValues(numeratorOne, denominatorOne, wholeNumberOne)
    End Sub

    Public Overrides Sub CalculateDimensions()
        FractionDisplay.CalculateDimensions()

        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Gaps of 2 pixels come before the fraction and between each pair of parts. A fraction 30
    ''' wide, an equals sign 10 wide and a decimal 40 wide give 2+30+2+10+2+40 = 86 in either order.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        width += 2
        width += FractionDisplay.Width
        width += 2
        width += _labels("equals").Width
        width += 2
        width += _labels("decimal").Width

        InnerWidth = width
        OuterWidth = (width + ExerciseNumberingAreaWidth)
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' The row is as tall as the fraction, and SetLocationTop centres the labels within that
        ' height.
        InnerHeight = FractionDisplay.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim incrementedLeft As Integer = left
        incrementedLeft += ExerciseNumberingAreaWidth
        ' The extra 2 matches the leading gap counted in CalculateInnerWidthHorizontal.
        incrementedLeft += 2

        If ValueSet.FractionToDecimal Then
            SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftFractionToDecimal(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        FractionDisplay.SetHorizontalLeft(incrementedLeft)

        incrementedLeft += FractionDisplay.Width + 2
        _labels("equals").Left = incrementedLeft

        incrementedLeft += _labels("equals").Width + 2
        _labels("decimal").Left = incrementedLeft

        _lines("answerLine").X1 = incrementedLeft
        ' Left is the exercise's own property, not the shifted parameter, so the line runs from
        ' the answer's left edge to the column's right edge.
        _lines("answerLine").X2 = Left + columnWidth
    End Sub

    Private Sub SetLocationLeftDecimalToFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        _labels("decimal").Left = incrementedLeft

        incrementedLeft += _labels("decimal").Width + 2
        _labels("equals").Left = incrementedLeft

        incrementedLeft += _labels("equals").Width + 2
        FractionDisplay.SetHorizontalLeft(incrementedLeft)

        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        FractionDisplay.SetLocationTop(top)
        ' The labels are centred on the fraction using integer halves. A fraction 40 high and an
        ' equals sign 14 high give top + 20 - 7 = top + 13. The decimal label uses the equals
        ' sign's height.
        Dim labelTop As Integer = top + FractionDisplay.Height \ 2 - _labels("equals").Height \ 2

        _labels("equals").Top = labelTop
        _labels("decimal").Top = labelTop

        ' Equal Y values keep the answer line horizontal along the fraction's bottom edge.
        _lines("answerLine").Y1 = FractionDisplay.Top + FractionDisplay.Height
        _lines("answerLine").Y2 = FractionDisplay.Top + FractionDisplay.Height
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Every part moves by the same amount, so the layout inside the row is kept.
        MyBase.AdjustLocationLeft(leftAdjustment)
        FractionDisplay.AdjustLocationLeft(leftAdjustment)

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
        FractionDisplay.AdjustLocationTop(topAdjustment)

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

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer side is recoloured, as in RefreshStructureFormat.
        If ValueSet.FractionToDecimal Then
            _labels("decimal").Color = keyColor
        Else
            FractionDisplay.SetColor(keyColor)
        End If
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The given side, the equals sign and the lines are always drawn, while the answer side is
        ' drawn only when drawKey is set.
        If ValueSet.FractionToDecimal Then
            FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Else
            _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each line As XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.AcquireFormattedSolution
    End Function

    Public Overrides Function Edit() As Boolean
        Dim myEditor As New FractionsDecimalsEditor
        ' The dialog's group box shows this exercise's number.
        myEditor.GroupBox1.Text = ExerciseNumber.Text
        myEditor.Setup(ValueSet.Fraction)
        Dim result As DialogResult = myEditor.ShowDialog
        ' The fraction is replaced and the solution recalculated only on OK. A True result tells
        ' the caller that the values changed.
        If result = Windows.Forms.DialogResult.OK Then
            ValueSet.Fraction = myEditor.AcquireEditedValues()
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet.Fraction)
            Return True
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone is shallow, so each drawn part is cloned to let the copy be laid out on
        ' its own, and ValueSet is cloned so that editing the copy leaves the original's values
        ' alone.
        Dim cloneExercise As FractionsDecimalsExercise = CType(MemberwiseClone(), FractionsDecimalsExercise)
        cloneExercise.ValueSet = CType(ValueSet.Clone, FractionsDecimalsValueSet)
        cloneExercise.FractionDisplay = CType(FractionDisplay.Clone, XFractionLabel)
        cloneExercise._labels = CType(_labels.Clone(), XLabelCollection)
        cloneExercise._lines = CType(_lines.Clone, XLineCollection)
        cloneExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return cloneExercise
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
