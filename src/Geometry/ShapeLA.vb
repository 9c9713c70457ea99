' Models an L-shaped figure: a Width by Height rectangle with a rectangular notch removed from its
' top-right corner, outlined by six lines and labelled by four fraction labels for overall width,
' overall height and the notch's two sides. SetValues turns a value set into pixel lengths for the
' outline and into the numbers shown on the labels, which are rounded or kept decimal depending on
' FractionalValues. AcquirePerimeter and AcquireArea read those label texts back to compute their
' results. Rendering runs RefreshStructureFormat for fonts and colours, then CalculateDimensions
' to measure the labels, then SetLocationLeft and SetLocationTop to place everything, and finally
' Draw.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.BasicTypes
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry

Public Class ShapeLA
  Inherits Shape
#Region "Constructor"

  Public Sub New()
    Me.Name = "shapeLA"
  End Sub

#End Region

#Region "Working values"

  ''' <summary>
  ''' The four labels hold the displayed measures and are also the only source AcquirePerimeter and
  ''' AcquireArea read from, so their text must stay parseable as numbers.
  ''' </summary>
  Private _fractionWidth As New XFractionLabel
  Private _fractionHeight As New XFractionLabel
  Private _fractionCutHeight As New XFractionLabel
  Private _fractionCutWidth As New XFractionLabel

#End Region

#Region "Structure elements"

  ''' <summary>
  ''' Outline of the notched rectangle; the top and right lines are shortened by the notch, and the
  ''' two cut lines trace the notch's inner corner.
  ''' </summary>
  Private _lineLeft As New XLine
  Private _lineRight As New XLine
  Private _lineTop As New XLine
  Private _lineBottom As New XLine
  Private _lineCutVert As New XLine
  Private _lineCutHoriz As New XLine

#End Region

#Region "Structure variables"

  ''' <summary>
  ''' Pixel lengths: _lengthCutHorizontal is the notch width, _lengthCutVertical its depth, and
  ''' _lengthTop the width left on the top edge.
  ''' </summary>
  Private _lengthTop As Integer
  Private _lengthCutVertical As Integer
  Private _lengthCutHorizontal As Integer

#End Region

#Region "Set values"

  ''' <summary>
  ''' Must run before the layout and acquisition methods, since they rely on the pixel lengths and
  ''' label values set here.
  ''' </summary>
  Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
    If valueSet Is Nothing Then
      Throw New ArgumentNullException("valueSet")
    End If

    Width = valueSet.ShapeWidth
    Height = valueSet.ShapeHeight
    FractionalValues = valueSet.FractionalValues

    ' The cut ratios scale the pixel size; e.g. Height 200 with CutVertical 0.4 gives a depth of
    ' 80, and Width 300 with CutHorizontal 0.5 gives a notch width of 150, leaving _lengthTop 150.
    ' Convert.ToInt32 rounds halfway values to even.
    _lengthCutVertical = Convert.ToInt32(Height * valueSet.CutVertical)
    _lengthCutHorizontal = Convert.ToInt32(Width * valueSet.CutHorizontal)
    _lengthTop = Width - _lengthCutHorizontal

    ' valuesAdjustment maps pixels to displayed values; with 0.1, the sizes above become width 30,
    ' height 20 and notch 15 by 8.
    Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
    Dim numerator1 As Integer = valueSet.Numerator1
    Dim numerator2 As Integer = valueSet.Numerator2
    Dim numerator3 As Integer = valueSet.Numerator3
    Dim numerator4 As Integer = valueSet.Numerator4
    Dim denominator1 As Integer = valueSet.Denominator1
    Dim denominator2 As Integer = valueSet.Denominator2
    Dim denominator3 As Integer = valueSet.Denominator3
    Dim denominator4 As Integer = valueSet.Denominator4

    ' dimensions
    Dim baseWidth As Decimal = Width * valuesAdjustment
    Dim baseHeight As Decimal = Height * valuesAdjustment
    ' cutVerticalLength comes from the horizontal notch extent and feeds _fractionCutWidth, and
    ' cutHorizontalLength comes from the notch depth and feeds _fractionCutHeight.
    Dim cutVerticalLength As Decimal = _lengthCutHorizontal * valuesAdjustment
    Dim cutHorizontalLength As Decimal = _lengthCutVertical * valuesAdjustment

    Dim bWidth, bHeight, lCutVertical, lCutHorizontal As Decimal

    ' None and Common both round each measure to an integer; Common then gets its fractional part
    ' from the numerator and denominator pairs. If FractionalValues matches none of the three
    ' cases, all four values stay 0.
    Select Case FractionalValues
      Case PerimeterAreaFractionalEnumeration.None
        bWidth = Convert.ToInt32(baseWidth)
        bHeight = Convert.ToInt32(baseHeight)
        lCutVertical = Convert.ToInt32(cutVerticalLength)
        lCutHorizontal = Convert.ToInt32(cutHorizontalLength)

      Case PerimeterAreaFractionalEnumeration.Decimals
        bWidth = baseWidth
        bHeight = baseHeight
        lCutVertical = cutVerticalLength
        lCutHorizontal = cutHorizontalLength

      Case PerimeterAreaFractionalEnumeration.Common
        bWidth = Convert.ToInt32(baseWidth)
        bHeight = Convert.ToInt32(baseHeight)
        lCutVertical = Convert.ToInt32(cutVerticalLength)
        lCutHorizontal = Convert.ToInt32(cutHorizontalLength)
    End Select

    _fractionWidth.SetValues(numerator1, denominator1, bWidth)
    _fractionHeight.SetValues(numerator2, denominator2, bHeight)
    _fractionCutWidth.SetValues(numerator3, denominator3, lCutVertical)
    _fractionCutHeight.SetValues(numerator4, denominator4, lCutHorizontal)
  End Sub

  ''' <summary>
  ''' Only the four stored labels get the unit; the labels returned by AcquirePerimeter and
  ''' AcquireArea are new objects and do not get it here.
  ''' </summary>
  Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
    _fractionWidth.Unit.Text = measurementUnit
    _fractionHeight.Unit.Text = measurementUnit
    _fractionCutWidth.Unit.Text = measurementUnit
    _fractionCutHeight.Unit.Text = measurementUnit
  End Sub

#End Region

#Region "Values acquisition"

  ''' <summary>
  ''' The notch does not change the outline's total length, because the two cut edges replace the
  ''' missing top and right runs. So the perimeter is 2 times width plus 2 times height; for 30 by
  ''' 20 that gives 100.
  ''' </summary>
  Public Overrides Function AcquirePerimeter() As XFractionLabel
    Dim numerator As Integer
    Dim denominator As Integer
    Dim cardinality As Decimal

    Select Case Me.FractionalValues
      Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
        ' CDec parses label text using the current culture, so the result depends on how
        ' XFractionLabel formats its cardinal number.
        Dim localWidth As Decimal = CDec(_fractionWidth.CardinalNumber.Text)
        Dim localHeight As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
        cardinality = localHeight + localWidth + localHeight + localWidth

      Case PerimeterAreaFractionalEnumeration.Common
        Dim cardinalNumber As Integer = CInt(_fractionWidth.CardinalNumber.Text)
        Dim num As Integer = CInt(_fractionWidth.Numerator.Text)
        Dim den As Integer = CInt(_fractionWidth.Denominator.Text)
        ' Fraction is built from numerator, denominator and whole part in that order, as read from
        ' each label's three texts.
        Dim fWidth As New Fraction(num, den, cardinalNumber)

        cardinalNumber = CInt(_fractionHeight.CardinalNumber.Text)
        num = CInt(_fractionHeight.Numerator.Text)
        den = CInt(_fractionHeight.Denominator.Text)
        Dim fHeight As New Fraction(num, den, cardinalNumber)

        Dim fResult As Fraction = fHeight + fWidth + fHeight + fWidth
        fResult.Normalize(True)
        numerator = fResult.Numerator
        denominator = fResult.Denominator
        cardinality = fResult.CardinalNumber
    End Select

    ' In the None and Decimals branches, numerator and denominator stay 0, so the result carries
    ' only the decimal cardinality.
    Dim calculated As New XFractionLabel
    calculated.SetValues(numerator, denominator, cardinality)
    Return calculated
  End Function

  ''' <summary>
  ''' Computes the full rectangle area minus the notch; for 30 by 20 with a notch of 15 by 8 this is
  ''' 600 minus 120, giving 480.
  ''' </summary>
  Public Overrides Function AcquireArea() As XFractionLabel
    Dim numerator As Integer
    Dim denominator As Integer
    Dim cardinality As Decimal

    Select Case Me.FractionalValues
      Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
        Dim localWidth As Decimal = CDec(_fractionWidth.CardinalNumber.Text)
        Dim localHeight As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
        Dim localCutWidth As Decimal = CDec(_fractionCutWidth.CardinalNumber.Text)
        Dim localCutHeight As Decimal = CDec(_fractionCutHeight.CardinalNumber.Text)

        cardinality = (localWidth * localHeight) - (localCutWidth * localCutHeight)

      Case PerimeterAreaFractionalEnumeration.Common
        Dim cardinalNumber As Integer = CInt(_fractionWidth.CardinalNumber.Text)
        Dim num As Integer = CInt(_fractionWidth.Numerator.Text)
        Dim den As Integer = CInt(_fractionWidth.Denominator.Text)
        Dim fWidth As New Fraction(num, den, cardinalNumber)

        cardinalNumber = CInt(_fractionHeight.CardinalNumber.Text)
        num = CInt(_fractionHeight.Numerator.Text)
        den = CInt(_fractionHeight.Denominator.Text)
        Dim fHeight As New Fraction(num, den, cardinalNumber)

        cardinalNumber = CInt(_fractionCutWidth.CardinalNumber.Text)
        num = CInt(_fractionCutWidth.Numerator.Text)
        den = CInt(_fractionCutWidth.Denominator.Text)
        Dim fCutWidth As New Fraction(num, den, cardinalNumber)

        cardinalNumber = CInt(_fractionCutHeight.CardinalNumber.Text)
        num = CInt(_fractionCutHeight.Numerator.Text)
        den = CInt(_fractionCutHeight.Denominator.Text)
        Dim fCutHeight As New Fraction(num, den, cardinalNumber)

        ' Each product is normalised before the subtraction, and the difference is normalised
        ' again, so the result is in the Fraction's normal form.
        Dim fMinus As Fraction = fCutWidth * fCutHeight
        fMinus.Normalize(True)

        Dim fPlus As Fraction = fWidth * fHeight
        fPlus.Normalize(True)

        Dim fResult As Fraction = fPlus - fMinus
        fResult.Normalize(True)
        numerator = fResult.Numerator
        denominator = fResult.Denominator
        cardinality = fResult.CardinalNumber
    End Select

    Dim calculated As New XFractionLabel
    calculated.SetValues(numerator, denominator, cardinality)
    Return calculated
  End Function

#End Region

#Region "Format"

  ''' <summary>
  ''' Lines take only lineColor, while labels take the fonts plus the text and key colours.
  ''' </summary>
  Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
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

#End Region

#Region "Dimensions calculation"

  ''' <summary>
  ''' The labels are measured first because SetLocationLeft and SetLocationTop centre them using
  ''' their Width and Height. The outer bounds equal the outline size, since every label is placed
  ''' inside it.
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

#End Region

#Region "Location"

  ''' <summary>
  ''' Sets absolute X positions; e.g. with left 10, Width 300, _lengthTop 150 and a label width of
  ''' 40, the width label starts at 10 + 150 − 20 = 140, and the notch-width label is centred over
  ''' the notch at 10 + 150 + 75 − 20 = 215.
  ''' </summary>
  Public Overrides Sub SetLocationLeft(ByVal left As Integer)
    Me.Left = left

    _lineLeft.X1 = left
    _lineLeft.X2 = left
    _lineRight.X1 = left + Width
    _lineRight.X2 = left + Width
    _lineTop.X1 = left
    _lineTop.X2 = left + _lengthTop
    _lineBottom.X1 = left
    _lineBottom.X2 = left + Width
    _lineCutVert.X1 = left + _lengthTop
    _lineCutVert.X2 = left + _lengthTop
    _lineCutHoriz.X1 = left + _lengthTop
    _lineCutHoriz.X2 = left + Width

    _fractionHeight.SetHorizontalLeft(left)
    ' Integer division (\) keeps the centring offsets whole pixels.
    _fractionWidth.SetHorizontalLeft(left + (Width \ 2) - (_fractionWidth.Width \ 2))
    _fractionCutHeight.SetHorizontalLeft(left + _lengthTop)
    _fractionCutWidth.SetHorizontalLeft(left + _lengthTop + (_lengthCutHorizontal \ 2) - (_fractionCutWidth.Width \ 2))
  End Sub

  ''' <summary>
  ''' The right line starts below the notch; with top 5, Height 200 and a depth of 80, it runs from
  ''' 85 to 205, and the cut lines meet at y = 85.
  ''' </summary>
  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    Me.Top = top

    _lineLeft.Y1 = top
    _lineLeft.Y2 = top + Height
    _lineRight.Y1 = top + _lengthCutVertical
    _lineRight.Y2 = top + Height
    _lineTop.Y1 = top
    _lineTop.Y2 = top
    _lineBottom.Y1 = top + Height
    _lineBottom.Y2 = top + Height
    _lineCutVert.Y1 = top
    _lineCutVert.Y2 = top + _lengthCutVertical
    _lineCutHoriz.Y1 = top + _lengthCutVertical
    _lineCutHoriz.Y2 = top + _lengthCutVertical

    _fractionHeight.SetLocationTop(top + (Height \ 2) - (_fractionHeight.Height \ 2))
    ' The width label sits against the bottom edge inside the outline, and the notch-width label
    ' hangs just below the horizontal cut line.
    _fractionWidth.SetLocationTop(top + Height - _fractionWidth.Height)
    _fractionCutHeight.SetLocationTop(top + (_lengthCutVertical \ 2) - (_fractionCutHeight.Height \ 2))
    _fractionCutWidth.SetLocationTop(top + _lengthCutVertical)
  End Sub

  ''' <summary>
  ''' Shifts every element by the same delta, keeping the layout from SetLocationLeft intact.
  ''' Calling SetLocationLeft again would reposition everything absolutely instead.
  ''' </summary>
  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    Me.Left += leftAdjustment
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

  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    Me.Top += topAdjustment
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
  ''' Only the labels are recoloured; the lines keep the colour given by RefreshStructureFormat.
  ''' </summary>
  Public Overrides Sub SetColor(ByVal color As Color)
    Me.Color = color

    _fractionHeight.SetColor(color)
    _fractionWidth.SetColor(color)
    _fractionCutHeight.SetColor(color)
    _fractionCutWidth.SetColor(color)
  End Sub

#End Region

#Region "Drawing"

  ''' <summary>
  ''' Lines are drawn before the labels, so the labels paint over any line they overlap.
  ''' </summary>
  Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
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

#End Region

  ''' <summary>
  ''' MemberwiseClone copies the pixel lengths but shares object references, so each line and label
  ''' is replaced with its own Clone. Moving or recolouring the copy then goes through element
  ''' references separate from the original's.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim item As ShapeLA = DirectCast(MemberwiseClone(), ShapeLA)
    item._lineLeft = DirectCast(_lineLeft.Clone(), XLine)
    item._lineRight = DirectCast(_lineRight.Clone(), XLine)
    item._lineTop = DirectCast(_lineTop.Clone(), XLine)
    item._lineBottom = DirectCast(_lineBottom.Clone(), XLine)
    item._lineCutVert = DirectCast(_lineCutVert.Clone(), XLine)
    item._lineCutHoriz = DirectCast(_lineCutHoriz.Clone(), XLine)
    item._fractionHeight = DirectCast(_fractionHeight.Clone(), XFractionLabel)
    item._fractionWidth = DirectCast(_fractionWidth.Clone(), XFractionLabel)
    item._fractionCutHeight = DirectCast(_fractionCutHeight.Clone(), XFractionLabel)
    item._fractionCutWidth = DirectCast(_fractionCutWidth.Clone(), XFractionLabel)

    Return item
  End Function

End Class

End Namespace
