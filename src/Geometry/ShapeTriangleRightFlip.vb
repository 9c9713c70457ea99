' Models a right triangle for perimeter and area exercises, with the right angle at the
' bottom-right corner of its Width by Height box. The base runs along the bottom, the vertical
' side on the right, and the hypotenuse from bottom-left to top-right. SetValues computes the
' hypotenuse by Pythagoras, then scales and rounds the three lengths into the three fraction
' labels. AcquirePerimeter and AcquireArea read those labels back, so SetValues must come first.
' RefreshStructureFormat and CalculateDimensions prepare fonts and label sizes before
' SetLocationLeft and SetLocationTop place lines and labels directly from Width and Height, and
' Draw renders all of them.
Namespace Geometry
Public Class ShapeTriangleRightFlip
    Inherits Shape

#Region "Constructor ShapeTriangleRightFlip"

    Public Sub New()
        MyBase.New()

        Name = "triangleRightFlip"
    End Sub

#End Region

#Region "Fields of ShapeTriangleRightFlip"

    ''' <summary>
    ''' One label per edge: base, vertical side and hypotenuse, matching the three lines below.
    ''' </summary>
    Private _fractionBase As New Components.XFractionLabel
    Private _fractionHeight As New Components.XFractionLabel
    Private _fractionHypotenuse As New Components.XFractionLabel
    Private _lineBase As New Components.XLine
    Private _lineSide As New Components.XLine
    Private _lineHypotenuse As New Components.XLine

#End Region


#Region "Public Methods Ovverriden Outside Shapes Class"

    ''' <summary>
    ''' Stores base, vertical side and hypotenuse in the labels. In the None and Decimals branches,
    ''' the numerators and denominators from valueSet pass to the labels unchanged.
    ''' </summary>
    Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
        'the valueSet object will hold the fractional setting for conversion: None, Decimals, Common

        If valueSet Is Nothing Then
            Throw New ArgumentNullException(NameOf(valueSet))
        End If

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight

        Me.FractionalValues = valueSet.FractionalValues
        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment

        Dim numerator1 As Integer = valueSet.Numerator1
        Dim numerator2 As Integer = valueSet.Numerator2
        Dim numerator3 As Integer = valueSet.Numerator3
        Dim denominator1 As Integer = valueSet.Denominator1
        Dim denominator2 As Integer = valueSet.Denominator2
        Dim denominator3 As Integer = valueSet.Denominator3

        'Get the hypotenuse of the right triangle
        Dim side1 As Double = Me.Width
        Dim side2 As Double = Me.Height

        Dim dSide11 As Double = Math.Pow(side1, 2)
        Dim dSide22 As Double = Math.Pow(side2, 2)

        Dim hyp As Double = Math.Sqrt(dSide11 + dSide22)

        Dim dBase As Decimal = CDec((side1 * valuesAdjustment))
        Dim dHeight As Decimal = CDec(side2 * valuesAdjustment)
        Dim dHyp As Decimal = CDec(hyp * valuesAdjustment)

        Dim decimal1 As Decimal
        Dim decimal2 As Decimal
        Dim decimal3 As Decimal

        ' The legs round to whole numbers for None and to one place otherwise; the hypotenuse
        ' rounds to two places in every branch.
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                decimal1 = Math.Round(dBase, 0)
                decimal2 = Math.Round(dHeight, 0)
                decimal3 = Math.Round(dHyp, 2)
            Case PerimeterAreaFractionalEnumeration.Decimals
                decimal1 = Math.Round(dBase, 1)
                decimal2 = Math.Round(dHeight, 1)
                decimal3 = Math.Round(dHyp, 2)
            Case PerimeterAreaFractionalEnumeration.Common
                decimal1 = Math.Round(dBase, 1)
                decimal2 = Math.Round(dHeight, 1)
                decimal3 = Math.Round(dHyp, 2)

                ' Common turns the rounded values into normalized Fraction objects and replaces
                ' each label's whole part, numerator and denominator with theirs; newSides holds
                ' the hypotenuse here.
                Dim newBase As New Fractions.Fraction(decimal1, False)
                newBase.Normalize(True)

                Dim newHeight As New Fractions.Fraction(decimal2, False)
                newHeight.Normalize(True)

                Dim newSides As New Fractions.Fraction(decimal3, False)
                newSides.Normalize(True)

                'Fractions
                decimal1 = newBase.CardinalNumber
                numerator1 = newBase.Numerator
                denominator1 = newBase.Denominator

                decimal2 = newHeight.CardinalNumber
                numerator2 = newHeight.Numerator
                denominator2 = newHeight.Denominator

                decimal3 = newSides.CardinalNumber
                numerator3 = newSides.Numerator
                denominator3 = newSides.Denominator
        End Select

        _fractionBase.SetValues(numerator1, denominator1, decimal1)
        _fractionHeight.SetValues(numerator2, denominator2, decimal2)
        _fractionHypotenuse.SetValues(numerator3, denominator3, decimal3)
    End Sub

    ''' <summary>
    ''' Applies one unit text to all three labels.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        _fractionBase.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit
        _fractionHypotenuse.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Adds the three stored edge lengths read back from the labels: 30 + 40 + 50 = 120. The None
    ''' and Decimals branch parses the label text and leaves numerator and denominator at zero,
    ''' while Common adds Fraction objects and normalizes the sum.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As Components.XFractionLabel
        Dim numerator As Integer
        Dim denominator As Integer
        Dim cardinalNumber As Decimal
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim d1 As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim d2 As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
                Dim d3 As Decimal = CDec(_fractionHypotenuse.CardinalNumber.Text)
                cardinalNumber = d1 + d2 + d3
            Case PerimeterAreaFractionalEnumeration.Common
                Dim b1 As New Fractions.Fraction(_fractionBase)
                Dim b2 As New Fractions.Fraction(_fractionHeight)
                Dim b3 As New Fractions.Fraction(_fractionHypotenuse)
                Dim b4 As Fractions.Fraction = b1 + b2 + b3
                b4.Normalize(True)
                numerator = b4.Numerator
                denominator = b4.Denominator
                cardinalNumber = b4.CardinalNumber
        End Select
        Dim xFractionLabel As New Components.XFractionLabel
        xFractionLabel.SetValues(numerator, denominator, cardinalNumber)
        Return xFractionLabel
    End Function

    ''' <summary>
    ''' Computes half the product of the two legs, which are the base and height of a right
    ''' triangle: 30 * 40 * 0.5 = 600. The decimal branches do not round the product, and Common
    ''' multiplies fractions by bHalf.
    ''' </summary>
    Public Overrides Function AcquireArea() As Components.XFractionLabel
        Dim numerator As Integer
        Dim denominator As Integer
        Dim cardinalNumber As Decimal
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                Dim d1 As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim d2 As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
                cardinalNumber = d1 * d2 * 0.5
            Case PerimeterAreaFractionalEnumeration.Decimals
                Dim d1 As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim d2 As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
                cardinalNumber = d1 * d2 * 0.5
            Case PerimeterAreaFractionalEnumeration.Common
                Dim b1 As New Fractions.Fraction(_fractionBase)
                Dim b2 As New Fractions.Fraction(_fractionHeight)
                Dim bHalf As New Fractions.Fraction(1, 2, 0)
                Dim b3 As Fractions.Fraction = b1 * b2 * bHalf
                b3.Normalize(True)
                numerator = b3.Numerator
                denominator = b3.Denominator
                cardinalNumber = b3.CardinalNumber
        End Select
        Dim xFractionLabel As New Components.XFractionLabel
        xFractionLabel.SetValues(numerator, denominator, cardinalNumber)
        Return xFractionLabel
    End Function

    ''' <summary>
    ''' Only font has a fallback; all three lines take lineColor, and all labels share the same
    ''' fonts and colors.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
        If font Is Nothing Then
            font = FontUtilities.GetSafeFont("Arial", 12.0F, FontStyle.Regular)
        End If

        Me.LineColor = lineColor
        Me.Color = color

        _lineBase.Color = lineColor
        _lineSide.Color = lineColor
        _lineHypotenuse.Color = lineColor

        _fractionBase.Update(font, reducedFont, color, keyColor)
        _fractionHeight.Update(font, reducedFont, color, keyColor)
        _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' Label sizes are needed before SetLocationLeft and SetLocationTop, which subtract label Width
    ''' and Height. The outer box equals Width and Height because the triangle's corners lie on the
    ''' box corners.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _fractionBase.CalculateDimensions()
        _fractionHeight.CalculateDimensions()
        _fractionHypotenuse.CalculateDimensions()

        Me.CalculateWidth()
        Me.CalculateHeight()
    End Sub

    Private Sub CalculateWidth()
        Me.OuterWidth = Me.Width
    End Sub

    Private Sub CalculateHeight()
        Me.OuterHeight = Me.Height
    End Sub

    ''' <summary>
    ''' The base spans left to left + Width, and the vertical side sits at the right edge. The
    ''' height label is right-aligned against that side, the base label is centred on the base, and
    ''' the hypotenuse label ends at the horizontal midpoint.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left

        _lineBase.X1 = left
        _lineBase.X2 = left + Me.Width

        _lineSide.X1 = left + Me.Width
        _lineSide.X2 = left + Me.Width

        _lineHypotenuse.X1 = left
        _lineHypotenuse.X2 = left + Me.Width

        _fractionHeight.SetHorizontalLeft(left + Me.Width - _fractionHeight.Width)

        _fractionBase.SetHorizontalLeft(left + Me.Width \ 2 - _fractionBase.Width \ 2)
        _fractionHypotenuse.SetHorizontalLeft(left + Me.Width \ 2 - _fractionHypotenuse.Width)
    End Sub

    ''' <summary>
    ''' The hypotenuse runs from bottom-left to top-right through the box centre. Its label ends at
    ''' that centre, so it sits above and left of the hypotenuse midpoint. The height label starts
    ''' at half height, and the base label rests on the base line.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        Me.Top = top

        _lineBase.Y1 = top + Me.Height
        _lineBase.Y2 = top + Me.Height

        _lineSide.Y1 = top
        _lineSide.Y2 = top + Me.Height

        _lineHypotenuse.Y1 = top + Me.Height
        _lineHypotenuse.Y2 = top

        _fractionHeight.SetLocationTop(CInt(top + Me.Height * 0.5))
        _fractionBase.SetLocationTop(top + Me.Height - _fractionBase.Height)
        _fractionHypotenuse.SetLocationTop(top + Me.Height \ 2 - _fractionHypotenuse.Height)
    End Sub

    ''' <summary>
    ''' Moves the shape and everything in it by the same delta, keeping the layout from
    ''' SetLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left += leftAdjustment

        _lineBase.AdjustLocationLeft(leftAdjustment)
        _lineSide.AdjustLocationLeft(leftAdjustment)
        _lineHypotenuse.AdjustLocationLeft(leftAdjustment)

        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionBase.AdjustLocationLeft(leftAdjustment)
        _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment

        _lineBase.AdjustLocationTop(topAdjustment)
        _lineSide.AdjustLocationTop(topAdjustment)
        _lineHypotenuse.AdjustLocationTop(topAdjustment)

        _fractionHeight.AdjustLocationTop(topAdjustment)
        _fractionBase.AdjustLocationTop(topAdjustment)
        _fractionHypotenuse.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Recolors the labels only; the lines keep lineColor.
    ''' </summary>
    Public Overrides Sub SetColor(color As Color)
        Me.Color = color

        _fractionHeight.SetColor(color)
        _fractionBase.SetColor(color)
        _fractionHypotenuse.SetColor(color)
    End Sub

    ''' <summary>
    ''' Every edge and label is drawn unconditionally; the height label belongs to the vertical
    ''' side, so there is no separate altitude to hide for non-area tasks.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

        _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub


    ''' <summary>
    ''' Replaces the lines and labels shared by MemberwiseClone with their own clones, so the copy
    ''' does not hold this shape's instances.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim triangle As ShapeTriangleRightFlip = DirectCast(Me.MemberwiseClone(), ShapeTriangleRightFlip)

        triangle._lineBase = DirectCast(_lineBase.Clone, Components.XLine)
        triangle._lineSide = DirectCast(_lineSide.Clone, Components.XLine)
        triangle._lineHypotenuse = DirectCast(_lineHypotenuse.Clone, Components.XLine)

        triangle._fractionHeight = DirectCast(_fractionHeight.Clone(), Components.XFractionLabel)
        triangle._fractionBase = DirectCast(_fractionBase.Clone(), Components.XFractionLabel)
        triangle._fractionHypotenuse = DirectCast(_fractionHypotenuse.Clone(), Components.XFractionLabel)

        Return triangle
    End Function

#End Region

End Class
End Namespace
