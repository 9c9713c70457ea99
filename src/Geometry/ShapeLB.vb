' Draws and measures an L-shaped figure: a Width by Height rectangle with a rectangular notch
' removed from its bottom-left corner. The figure is bounded by six lines and labelled with four
' fraction labels for width, height, notch width and notch height. SetValues fixes the pixel
' lengths and the label values, CalculateDimensions sizes the labels, and SetLocationLeft and
' SetLocationTop then place lines and labels from the stored lengths; the Adjust methods shift
' everything afterwards. AcquirePerimeter and AcquireArea read their inputs back from the label
' texts, so their results reflect the last SetValues call.
Imports ZallaLor.MathResourceStudio6.Components

Namespace Geometry
Public Class ShapeLB
	Inherits Shape

	'the necessary bars around the shape
	Private _fractionWidth As New XFractionLabel
	Private _fractionHeight As New XFractionLabel
	Private _fractionCutHeight As New XFractionLabel
	Private _fractionCutWidth As New XFractionLabel
	'the top, bottom, left and right lines
	Private _lineLeft As New XLine
	Private _lineRight As New XLine
	Private _lineTop As New XLine
	Private _lineBottom As New XLine
	Private _lineCutVert As New XLine
	Private _lineCutHoriz As New XLine

	'the length of the left line, above the cut
	Private _lengthLeft As Integer
	'the vertical length of the cut
	Private _lengthCutVertical As Integer
	'the horizontal length for the cut
	Private _lengthCutHorizontal As Integer

	Public Sub New()
		Name = "shapeLB"
	End Sub

	''' <summary>
	''' Pixel lengths come from the shape size times the cut ratios, and label values come from
	''' those pixel lengths times ValuesAdjustment. Example: Width 200, Height 100, CutVertical 0.4,
	''' CutHorizontal 0.5 and ValuesAdjustment 0.05 give a 100 by 40 pixel notch, _lengthLeft 60,
	''' and label values 10, 5, 5 and 2.
	''' </summary>
	Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
		If valueSet Is Nothing Then
			Throw New ArgumentNullException("valueSet")
		End If
		Width = valueSet.ShapeWidth
		Height = valueSet.ShapeHeight
		FractionalValues = valueSet.FractionalValues
		' CInt rounds to the nearest integer, sending halves to the even neighbour, so a product
		' of 40.5 pixels becomes 40.
		_lengthCutVertical = CInt(Height * valueSet.CutVertical)
		_lengthCutHorizontal = CInt(Width * valueSet.CutHorizontal)
		_lengthLeft = Height - _lengthCutVertical
		Dim valueFactor As Decimal = valueSet.ValuesAdjustment
		Dim numerator1 As Integer = valueSet.Numerator1
		Dim numerator2 As Integer = valueSet.Numerator2
		Dim numerator3 As Integer = valueSet.Numerator3
		Dim numerator4 As Integer = valueSet.Numerator4
		Dim denominator1 As Integer = valueSet.Denominator1
		Dim denominator2 As Integer = valueSet.Denominator2
		Dim denominator3 As Integer = valueSet.Denominator3
		Dim denominator4 As Integer = valueSet.Denominator4
		Dim labelWidth As Decimal = Width * valueFactor
		Dim labelHeight As Decimal = Height * valueFactor
		Dim labelCutWidth As Decimal = _lengthCutHorizontal * valueFactor
		Dim labelCutHeight As Decimal = _lengthCutVertical * valueFactor
		Dim labelCardinalWidth As Decimal
		Dim labelCardinalHeight As Decimal
		Dim labelCardinalCutWidth As Decimal
		Dim labelCardinalCutHeight As Decimal
		' None and Common round each scaled value to a whole number, while Decimals keeps the
		' scaled decimal. A FractionalValues outside these three cases leaves all four values at
		' 0.
		Select Case FractionalValues
			Case PerimeterAreaFractionalEnumeration.None
				labelCardinalWidth = CInt(labelWidth)
				labelCardinalHeight = CInt(labelHeight)
				labelCardinalCutWidth = CInt(labelCutWidth)
				labelCardinalCutHeight = CInt(labelCutHeight)
			Case PerimeterAreaFractionalEnumeration.Decimals
				labelCardinalWidth = labelWidth
				labelCardinalHeight = labelHeight
				labelCardinalCutWidth = labelCutWidth
				labelCardinalCutHeight = labelCutHeight
			Case PerimeterAreaFractionalEnumeration.Common
				labelCardinalWidth = CInt(labelWidth)
				labelCardinalHeight = CInt(labelHeight)
				labelCardinalCutWidth = CInt(labelCutWidth)
				labelCardinalCutHeight = CInt(labelCutHeight)
		End Select
		' Numerators and denominators pass through unchanged, paired as 1 with width, 2 with
		' height, 3 with notch width and 4 with notch height.
		_fractionWidth.SetValues(numerator1, denominator1, labelCardinalWidth)
		_fractionHeight.SetValues(numerator2, denominator2, labelCardinalHeight)
		_fractionCutWidth.SetValues(numerator3, denominator3, labelCardinalCutWidth)
		_fractionCutHeight.SetValues(numerator4, denominator4, labelCardinalCutHeight)
	End Sub

	''' <summary>
	''' Only the four side labels get the unit; the labels returned by AcquirePerimeter and
	''' AcquireArea are new objects and are not touched here.
	''' </summary>
	Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
		_fractionWidth.Unit.Text = measurementUnit
		_fractionHeight.Unit.Text = measurementUnit
		_fractionCutWidth.Unit.Text = measurementUnit
		_fractionCutHeight.Unit.Text = measurementUnit
	End Sub

	''' <summary>
	''' The perimeter equals that of the bounding rectangle, because the notch's two inner edges
	''' replace the removed parts of the left and bottom sides length for length, so only width and
	''' height are needed. With width 10 and height 5 the result is 30.
	''' </summary>
	Public Overrides Function AcquirePerimeter() As XFractionLabel
		Dim numerator As Integer
		Dim denominator As Integer
		Dim cardinalNumber As Decimal
		Select Case FractionalValues
			' In these two modes numerator and denominator keep their default 0 when passed to the
			' result label.
			Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
				Dim widthPart As Decimal = CDec(_fractionWidth.CardinalNumber.Text)
				Dim heightPart As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
				cardinalNumber = heightPart + widthPart + heightPart + widthPart
			' Each side is rebuilt as a Fraction from its label's whole part, numerator and
			' denominator texts, and CInt throws an InvalidCastException if any of those texts is
			' not numeric.
			Case PerimeterAreaFractionalEnumeration.Common
				Dim wholeNumber As Integer
				wholeNumber = CInt(_fractionWidth.CardinalNumber.Text)
				numerator = CInt(_fractionWidth.Numerator.Text)
				denominator = CInt(_fractionWidth.Denominator.Text)
				Dim fractionWidth As New Fractions.Fraction(numerator, denominator, wholeNumber)
				wholeNumber = CInt(_fractionHeight.CardinalNumber.Text)
				numerator = CInt(_fractionHeight.Numerator.Text)
				denominator = CInt(_fractionHeight.Denominator.Text)
				Dim fractionHeight As New Fractions.Fraction(numerator, denominator, wholeNumber)
				Dim fraction As Fractions.Fraction = fractionHeight + fractionWidth + fractionHeight + fractionWidth
				fraction.Normalize(True)
				numerator = fraction.Numerator
				denominator = fraction.Denominator
				cardinalNumber = fraction.CardinalNumber
		End Select
		Dim fractionalNumber As New XFractionLabel
		fractionalNumber.SetValues(numerator, denominator, cardinalNumber)
		Return fractionalNumber
	End Function

	''' <summary>
	''' Area is the bounding rectangle minus the notch. With the SetValues example, 10 times 5 minus
	''' 5 times 2 gives 40.
	''' </summary>
	Public Overrides Function AcquireArea() As XFractionLabel
		Dim numerator As Integer
		Dim denominator As Integer
		Dim cardinalNumber As Decimal
		Select Case FractionalValues
			Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
				Dim widthPart As Decimal = CDec(_fractionWidth.CardinalNumber.Text)
				Dim heightPart As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
				Dim widthCutPart As Decimal = CDec(_fractionCutWidth.CardinalNumber.Text)
				Dim heightCutPart As Decimal = CDec(_fractionCutHeight.CardinalNumber.Text)
				cardinalNumber = widthPart * heightPart - widthCutPart*heightCutPart
			Case PerimeterAreaFractionalEnumeration.Common
				Dim wholeNumber As Integer
				wholeNumber = CInt(_fractionWidth.CardinalNumber.Text)
				numerator = CInt(_fractionWidth.Numerator.Text)
				denominator = CInt(_fractionWidth.Denominator.Text)
				Dim fractionWidth As New Fractions.Fraction(numerator, denominator, wholeNumber)
				wholeNumber = CInt(_fractionHeight.CardinalNumber.Text)
				numerator = CInt(_fractionHeight.Numerator.Text)
				denominator = CInt(_fractionHeight.Denominator.Text)
				Dim fractionHeight As New Fractions.Fraction(numerator, denominator, wholeNumber)
				wholeNumber = CInt(_fractionCutWidth.CardinalNumber.Text)
				numerator = CInt(_fractionCutWidth.Numerator.Text)
				denominator = CInt(_fractionCutWidth.Denominator.Text)
				Dim fractionCutWidth As New Fractions.Fraction(numerator, denominator, wholeNumber)
				wholeNumber = CInt(_fractionCutHeight.CardinalNumber.Text)
				numerator = CInt(_fractionCutHeight.Numerator.Text)
				denominator = CInt(_fractionCutHeight.Denominator.Text)
				Dim fractionCutHeight As New Fractions.Fraction(numerator, denominator, wholeNumber)
				' Both products are normalized before the subtraction, and the difference is
				' normalized once more, so the returned parts come from a normalized Fraction.
				Dim fractionCut As Fractions.Fraction = fractionCutWidth * fractionCutHeight
				fractionCut.Normalize(True)
				Dim fraction As Fractions.Fraction = fractionWidth * fractionHeight
				fraction.Normalize(True)
				Dim finalFraction As Fractions.Fraction = fraction - fractionCut
				finalFraction.Normalize(True)
				numerator = finalFraction.Numerator
				denominator = finalFraction.Denominator
				cardinalNumber = finalFraction.CardinalNumber
		End Select
		Dim fractionalNumber As New XFractionLabel
		fractionalNumber.SetValues(numerator, denominator, cardinalNumber)
		Return fractionalNumber
	End Function

	''' <summary>
	''' The six lines take only the line colour, while the four labels take both fonts, the text
	''' colour and keyColor.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
		Me.LineColor = lineColor
		Me.Color = color
		_lineLeft.Color = lineColor
		_lineRight.Color = lineColor
		_lineTop.Color = lineColor
		_lineBottom.Color = lineColor
		_lineCutVert.Color = lineColor
		_lineCutHoriz.Color = lineColor
		_fractionWidth.Update(font, reducedFont, color, keyColor)
		_fractionHeight.Update(font, reducedFont, color, keyColor)
		_fractionCutWidth.Update(font, reducedFont, color, keyColor)
		_fractionCutHeight.Update(font, reducedFont, color, keyColor)
	End Sub

	''' <summary>
	''' The labels are measured first, while the shape's outer size is just its drawn Width and
	''' Height, so the labels never add to it.
	''' </summary>
	Public Overrides Sub CalculateDimensions()
		_fractionWidth.CalculateDimensions()
		_fractionHeight.CalculateDimensions()
		_fractionCutWidth.CalculateDimensions()
		_fractionCutHeight.CalculateDimensions()
		CalculateWidth()
		CalculateHeight()
	End Sub

	Private Sub CalculateWidth()
		OuterWidth = Width
	End Sub

	Private Sub CalculateHeight()
		OuterHeight = Height
	End Sub

	''' <summary>
	''' The top line spans the full width, and the bottom line starts at the notch's vertical edge,
	''' which is where the notch's horizontal line ends.
	''' </summary>
	Public Overrides Sub SetLocationLeft(left As Integer)
		Me.Left = left
		_lineLeft.X1 = left
		_lineLeft.X2 = left
		_lineRight.X1 = left + Width
		_lineRight.X2 = left + Width
		_lineTop.X1 = left
		_lineTop.X2 = left + Width
		_lineBottom.X1 = left + _lengthCutHorizontal
		_lineBottom.X2 = left + Width
		_lineCutVert.X1 = left + _lengthCutHorizontal
		_lineCutVert.X2 = left + _lengthCutHorizontal
		_lineCutHoriz.X1 = left
		_lineCutHoriz.X2 = left + _lengthCutHorizontal
		' The height label's right edge meets the right line. The width label is centred using
		' integer division, so with Width 201 and a label 30 wide it starts at left + 100 - 15.
		_fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
		_fractionWidth.SetHorizontalLeft(left + Width \ 2 - _fractionWidth.Width \ 2)
		' The right edge of the cut height label sits on the cut's vertical line, in the removed
		' corner, as in ShapeLA, so it stays clear of the height label on the right line.
		_fractionCutHeight.SetHorizontalLeft(left + _lengthCutHorizontal - _fractionCutHeight.Width)
		' The notch width label is centred over the notch's horizontal span in the same way.
		_fractionCutWidth.SetHorizontalLeft(left + _lengthCutHorizontal \ 2 - _fractionCutWidth.Width \ 2)
	End Sub

	''' <summary>
	''' The left line ends at top + _lengthLeft, where the notch begins, while the right line and
	''' the notch's vertical line reach the bottom. With the example sizes, top 0 puts the notch
	''' line at y 60 and the bottom at y 100.
	''' </summary>
	Public Overrides Sub SetLocationTop(top As Integer)
		Me.Top = top
		_lineLeft.Y1 = top
		_lineLeft.Y2 = top + _lengthLeft
		_lineRight.Y1 = top
		_lineRight.Y2 = top + Height
		_lineTop.Y1 = top
		_lineTop.Y2 = top
		_lineBottom.Y1 = top + Height
		_lineBottom.Y2 = top + Height
		_lineCutVert.Y1 = top + _lengthLeft
		_lineCutVert.Y2 = top + Height
		_lineCutHoriz.Y1 = top + _lengthLeft
		_lineCutHoriz.Y2 = top + _lengthLeft
		' The height label is centred on the full height, and the width label's top sits on the
		' top line.
		_fractionHeight.SetLocationTop(top + Height \ 2 - _fractionHeight.Height \ 2)
		_fractionWidth.SetLocationTop(top)
		' The notch height label is centred on the notch's span; with _lengthLeft 60, notch 40 and
		' a label 20 high, it starts at top + 60 + 20 - 10.
		_fractionCutHeight.SetLocationTop(top + _lengthLeft + _lengthCutVertical \ 2 - _fractionCutHeight.Height \ 2)
		' The notch width label's bottom edge sits on the notch's horizontal line, so the label
		' lies inside the remaining shape.
		_fractionCutWidth.SetLocationTop(top + _lengthLeft - _fractionCutWidth.Height)
	End Sub

	''' <summary>
	''' Every line and label moves by the same amount as Left, keeping them aligned without
	''' recomputing positions from the stored lengths.
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
		Left += leftAdjustment
		_lineLeft.AdjustLocationLeft(leftAdjustment)
		_lineRight.AdjustLocationLeft(leftAdjustment)
		_lineTop.AdjustLocationLeft(leftAdjustment)
		_lineBottom.AdjustLocationLeft(leftAdjustment)
		_lineCutVert.AdjustLocationLeft(leftAdjustment)
		_lineCutHoriz.AdjustLocationLeft(leftAdjustment)
		_fractionHeight.AdjustLocationLeft(leftAdjustment)
		_fractionWidth.AdjustLocationLeft(leftAdjustment)
		_fractionCutHeight.AdjustLocationLeft(leftAdjustment)
		_fractionCutWidth.AdjustLocationLeft(leftAdjustment)
	End Sub

	''' <summary>
	''' Vertical shifts work the same way, starting from the current positions rather than from top.
	''' </summary>
	Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
		Top += topAdjustment
		_lineLeft.AdjustLocationTop(topAdjustment)
		_lineRight.AdjustLocationTop(topAdjustment)
		_lineTop.AdjustLocationTop(topAdjustment)
		_lineBottom.AdjustLocationTop(topAdjustment)
		_lineCutVert.AdjustLocationTop(topAdjustment)
		_lineCutHoriz.AdjustLocationTop(topAdjustment)
		_fractionHeight.AdjustLocationTop(topAdjustment)
		_fractionWidth.AdjustLocationTop(topAdjustment)
		_fractionCutHeight.AdjustLocationTop(topAdjustment)
		_fractionCutWidth.AdjustLocationTop(topAdjustment)
	End Sub

	''' <summary>
	''' The lines keep their line colour; only the shape's Color and the four labels change.
	''' </summary>
	Public Overrides Sub SetColor(color As Color)
		Me.Color = color
		_fractionHeight.SetColor(color)
		_fractionWidth.SetColor(color)
		_fractionCutHeight.SetColor(color)
		_fractionCutWidth.SetColor(color)
	End Sub

	''' <summary>
	''' Lines are drawn before labels, so label text paints over any line it overlaps.
	''' </summary>
	Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
		_lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
		_lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)
		_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		_fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		_fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		_fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
	End Sub

	Public Overrides Function Clone() As Object
		' MemberwiseClone copies the integer lengths but shares the line and label objects. Each
		' of those is therefore replaced with its own clone, so moving or recolouring the copy
		' leaves the original unchanged.
		Dim clone1 As ShapeLB = CType(MemberwiseClone, ShapeLB)
		clone1._lineLeft = CType(_lineLeft.Clone, XLine)
		clone1._lineRight = CType(_lineRight.Clone, XLine)
		clone1._lineTop = CType(_lineTop.Clone, XLine)
		clone1._lineBottom = CType(_lineBottom.Clone, XLine)
		clone1._lineCutVert = CType(_lineCutVert.Clone, XLine)
		clone1._lineCutHoriz = CType(_lineCutHoriz.Clone, XLine)
		clone1._fractionHeight = CType(_fractionHeight.Clone, XFractionLabel)
		clone1._fractionWidth = CType(_fractionWidth.Clone, XFractionLabel)
		clone1._fractionCutHeight = CType(_fractionCutHeight.Clone, XFractionLabel)
		clone1._fractionCutWidth = CType(_fractionCutWidth.Clone, XFractionLabel)
		Return clone1
	End Function

End Class
End Namespace
