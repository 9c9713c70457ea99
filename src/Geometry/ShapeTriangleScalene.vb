' Builds a scalene triangle exercise shape: SetValues picks a random apex position, derives the
' two slanted sides by Pythagoras, and loads the base, side and height values into four fraction
' labels. AcquirePerimeter and AcquireArea then compute their answers by reading those same labels
' back, so SetValues must run first. The drawing methods use the pixel Width, Height and
' m_triangleVertex to place four lines and the labels. CalculateDimensions measures the labels
' before SetLocationLeft and SetLocationTop read their sizes. The Adjust methods shift every part
' by one delta, and Clone duplicates every part.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry
    Public Class ShapeTriangleScalene
        Inherits Shape

        ''' <summary>
        ''' Labels showing the base, the height and the two slanted sides; SetValues fills them and
        ''' the Acquire methods read them back.
        ''' </summary>
        Private _fractionBase As New XFractionLabel
        Private _fractionHeight As New XFractionLabel
        Private _fractionSide1 As New XFractionLabel
        Private _fractionSide2 As New XFractionLabel
        ''' <summary>
        ''' Line segments for the base, the dotted height and the two slanted sides, positioned in
        ''' SetLocationLeft and SetLocationTop.
        ''' </summary>
        Private _lineBase As New XLine
        Private _lineHeight As New XLine
        Private _lineSide1 As New XLine
        Private _lineSide2 As New XLine

        ''' <summary>
        ''' Horizontal distance of the apex from the left edge, in the same pixel units as Width. It
        ''' is chosen at random in SetValues, splits the base into the two right triangles used for
        ''' the side lengths, and positions the apex and height line when drawing.
        ''' </summary>
        Private m_triangleVertex As Decimal
        Private m_maxWidth, m_maxHeight As Integer

        '================================================ INITIALIZER =================================================

        Public Sub New()
            Me.Name = "triangleScalene"
        End Sub

        '================================================= PUBLIC METHODS =============================================

        'Sets the values for specific shape.
        Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
            ' Every later step reads from valueSet, so a missing set is rejected before any field
            ' is changed.
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
            Me.Width = valueSet.ShapeWidth
            Me.Height = valueSet.ShapeHeight
            Me.m_maxWidth = valueSet.MaxWidth
            Me.m_maxHeight = valueSet.MaxHeight
            Me.FractionalValues = valueSet.FractionalValues

            ' In the None and Decimals branches these numerators and denominators pass to the
            ' labels unchanged; only the Common branch overwrites them with values from its
            ' fractions.
            Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
            Dim numerator1 As Integer = valueSet.Numerator1
            Dim numerator2 As Integer = valueSet.Numerator2
            Dim numerator3 As Integer = valueSet.Numerator3
            Dim numerator4 As Integer = valueSet.Numerator3
            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2
            Dim denominator3 As Integer = valueSet.Denominator3
            Dim denominator4 As Integer = valueSet.Denominator3

            Dim realWidth As Decimal = CDec(Me.Width)
            Dim realHeight As Decimal = CDec(Me.Height)

            Dim realSide1Length As Decimal
            Dim realSide2Length As Decimal
            Dim realWidthAdjusted, realHeightAdjusted As Decimal
            Dim realSide1LengthAdjusted, realSide2LengthAdjusted As Decimal

            Dim fractionWidth As Fraction
            Dim fractionSide1Length As Fraction
            Dim fractionSide2Length As Fraction
            Dim fractionHeight As Fraction

            Dim cardinalNumberWidth As Decimal
            Dim cardinalNumberSide1Length As Decimal
            Dim cardinalNumberSide2Length As Decimal
            Dim cardinalNumberHeight As Decimal

            Dim decimalSquared1, decimalSquared2 As Decimal
            Dim hypotenuse1, hypotenuse2 As Decimal

            ' The ratio is Width divided by Height before any shortening. For example, 300 by 250
            ' gives 1.2, so Height becomes 125.
            Dim ratio = New Decimal(Me.Width / Me.Height)

            'Shortens height if width > height.
            If (ratio >= 1 AndAlso ratio < 1.5) Then
                ' A square shape (ratio exactly 1) also lands here. 200 by 200 becomes 200 by 100,
                ' and the recomputed ratio of 2 then leaves Width alone.
                Me.Height = CInt(Me.Height * 0.5)
            End If

            'Shortens width if height > width.
            ratio = New Decimal(Me.Width / Me.Height)
            ' The ratio is recomputed after the first step, so only one of the two halvings can
            ' apply. For example, 200 by 300 gives 0.667 and Width becomes 100.
            If (ratio <= 1 AndAlso ratio > 0.5) Then
                Me.Width = CInt(Me.Width * 0.5)
            End If

            ' Refreshes the working copies from the possibly shortened Width and Height, since the
            ' values read at the start of the method are now stale.
            realHeight = New Decimal(Me.Height)
            realWidth = New Decimal(Me.Width)

            ' Picks one of two random branches. The apex lands in 20 to 40 percent of the width or
            ' in 70 to 90 percent, never near the middle, which keeps the two sides visibly
            ' unequal. With Width 100 the ranges are 20 to 40 and 70 to 90.
            If Utilities.GetNewRandom(2) = 0 Then
                'Vertex to the left
                Me.m_triangleVertex = New Decimal(Utilities.GetNewRandom(CInt(realWidth * 0.2), CInt(realWidth * 0.4)))
            Else
                'Vertex to the right
                Me.m_triangleVertex = New Decimal(Utilities.GetNewRandom(CInt(realWidth * 0.7), CInt(realWidth * 0.9)))
            End If

            ' Each branch starts from the same Pythagoras computation and differs only in rounding
            ' and output form. A FractionalValues value not listed here leaves every cardinal
            ' number at zero.
            Select Case Me.FractionalValues

                '--------------------------------------------------------------------------
                '---------------------------INTEGERS ONLY----------------------------------
                '--------------------------------------------------------------------------
                Case PerimeterAreaFractionalEnumeration.None

                    ' The height drops from the apex onto the base at m_triangleVertex, splitting
                    ' the base into two pieces. Each slanted side is the hypotenuse of one piece
                    ' and the height.
                    realSide1Length = Me.m_triangleVertex
                    realSide2Length = realWidth - realSide1Length
                    'Calculates the first side by using pythagoras on the first triangle.
                    decimalSquared1 = New Decimal(Math.Pow(realSide1Length, 2))
                    decimalSquared2 = New Decimal(Math.Pow(realHeight, 2))
                    ' Worked case: Width 100, Height 60, vertex 30 gives side 1 as the square root
                    ' of 900 plus 3600, about 67.08. Side 2 uses 70, giving the square root of
                    ' 8500, about 92.20. Math.Pow and Math.Sqrt work in Double, so the Decimals
                    ' are widened and the results converted back.
                    hypotenuse1 = New Decimal(Math.Sqrt(decimalSquared1 + decimalSquared2))

                    'Calculates the second side by using pythagoras on the second traingel.
                    decimalSquared1 = New Decimal(Math.Pow(realSide2Length, 2))
                    decimalSquared2 = New Decimal(Math.Pow(realHeight, 2))
                    hypotenuse2 = New Decimal(Math.Sqrt(decimalSquared1 + decimalSquared2))

                    'Gets new values. These adjustments avoid areas to be 'in the corner' of the developing area. 
                    'ValuesAdjustment ensures that values are within 'cache' range.
                    realWidthAdjusted = realWidth * valuesAdjustment
                    ' The same factor scales all four values, so the shown numbers keep the drawn
                    ' triangle's proportions while the pixel sizes stay unchanged for drawing.
                    ' With factor 0.1 the example becomes base 10, height 6, and sides 6.708 and
                    ' 9.220.
                    realHeightAdjusted = realHeight * valuesAdjustment
                    realSide1LengthAdjusted = hypotenuse1 * valuesAdjustment
                    realSide2LengthAdjusted = hypotenuse2 * valuesAdjustment

                    'Creates rounded values. All sides are set to integers.
                    realWidthAdjusted = Math.Round(realWidthAdjusted, 0)
                    realSide1LengthAdjusted = Math.Round(realSide1LengthAdjusted, 0)
                    realSide2LengthAdjusted = Math.Round(realSide2LengthAdjusted, 0)
                    ' Decimal Math.Round uses banker's rounding, so an exact .5 goes to the even
                    ' neighbour. The example gives base 10, sides 7 and 9, and height 6.00. The
                    ' height keeps two places because the area is computed from it.
                    realHeightAdjusted = Math.Round(realHeightAdjusted, 2)

                    'Set cardinal numbers from rounded values.
                    cardinalNumberWidth = realWidthAdjusted
                    cardinalNumberSide1Length = realSide1LengthAdjusted
                    cardinalNumberSide2Length = realSide2LengthAdjusted
                    ' These are the whole-number parts passed to the labels. Here they hold the
                    ' full rounded values.
                    cardinalNumberHeight = realHeightAdjusted

                    '--------------------------------------------------------------------------
                    '-----------------------------DECIMALS-------------------------------------
                    '--------------------------------------------------------------------------
                Case PerimeterAreaFractionalEnumeration.Decimals

                    realSide1Length = Me.m_triangleVertex
                    realSide2Length = realWidth - realSide1Length
                    'Calculates the first side by using pythagoras on the first triangle.
                    decimalSquared1 = New Decimal(Math.Pow(realSide1Length, 2))
                    decimalSquared2 = New Decimal(Math.Pow(realHeight, 2))
                    hypotenuse1 = New Decimal(Math.Sqrt(decimalSquared1 + decimalSquared2))

                    'Calculates the second side by using pythagoras on the second traingel.
                    decimalSquared1 = New Decimal(Math.Pow(realSide2Length, 2))
                    decimalSquared2 = New Decimal(Math.Pow(realHeight, 2))
                    hypotenuse2 = New Decimal(Math.Sqrt(decimalSquared1 + decimalSquared2))

                    'Gets new values. These adjustments avoid areas to be 'in the corner' of the developing area. 
                    'ValuesAdjustment ensures that values are within 'cache' range.
                    realWidthAdjusted = realWidth * valuesAdjustment
                    realHeightAdjusted = realHeight * valuesAdjustment
                    realSide1LengthAdjusted = hypotenuse1 * valuesAdjustment
                    realSide2LengthAdjusted = hypotenuse2 * valuesAdjustment

                    'Creates rounded values. Sides are decimal values with 1 decimal place.
                    realWidthAdjusted = Math.Round(realWidthAdjusted, 1)
                    realSide1LengthAdjusted = Math.Round(realSide1LengthAdjusted, 1)
                    realSide2LengthAdjusted = Math.Round(realSide2LengthAdjusted, 1)
                    ' The example gives base 10.0, sides 6.7 and 9.2, and height 6.000. The height
                    ' keeps three places, more than the sides, for the area calculation.
                    realHeightAdjusted = Math.Round(realHeightAdjusted, 3)

                    'Set cardinal numbers from rounded values.
                    cardinalNumberWidth = realWidthAdjusted
                    cardinalNumberSide1Length = realSide1LengthAdjusted
                    cardinalNumberSide2Length = realSide2LengthAdjusted
                    cardinalNumberHeight = realHeightAdjusted

                    '--------------------------------------------------------------------------
                    '-----------------------------COMMON FRACTIONS-----------------------------
                    '--------------------------------------------------------------------------
                Case PerimeterAreaFractionalEnumeration.Common

                    realSide1Length = Me.m_triangleVertex
                    realSide2Length = realWidth - realSide1Length
                    'Calculates the first side by using pythagoras on the first triangle.
                    decimalSquared1 = New Decimal(Math.Pow(realSide1Length, 2))
                    decimalSquared2 = New Decimal(Math.Pow(realHeight, 2))
                    hypotenuse1 = New Decimal(Math.Sqrt(decimalSquared1 + decimalSquared2))

                    'Calculates the second side by using pythagoras on the second traingel.
                    decimalSquared1 = New Decimal(Math.Pow(realSide2Length, 2))
                    decimalSquared2 = New Decimal(Math.Pow(realHeight, 2))
                    hypotenuse2 = New Decimal(Math.Sqrt(decimalSquared1 + decimalSquared2))

                    'Gets new values. These adjustments avoid areas to be 'in the corner' of the developing area. 
                    'ValuesAdjustment ensures that values are within 'cache' range.
                    realWidthAdjusted = realWidth * valuesAdjustment
                    realHeightAdjusted = realHeight * valuesAdjustment
                    realSide1LengthAdjusted = hypotenuse1 * valuesAdjustment
                    realSide2LengthAdjusted = hypotenuse2 * valuesAdjustment

                    'Creates rounded values. Sides are decimal values with one decimal place.
                    realWidthAdjusted = Math.Round(realWidthAdjusted, 1)
                    realSide1LengthAdjusted = Math.Round(realSide1LengthAdjusted, 1)
                    realSide2LengthAdjusted = Math.Round(realSide2LengthAdjusted, 1)
                    ' Values are rounded to tenths (height to hundredths) before conversion, which
                    ' limits the fractions the labels can show.
                    realHeightAdjusted = Math.Round(realHeightAdjusted, 2)

                    'Create mixed fractions from values.
                    fractionWidth = New Fraction(realWidthAdjusted, False)
                    ' Each rounded value becomes a Fraction and is normalized. Its CardinalNumber,
                    ' Numerator and Denominator then feed the label as a mixed number.
                    fractionWidth.Normalize(True)
                    fractionSide1Length = New Fraction(realSide1LengthAdjusted, False)
                    fractionSide1Length.Normalize(True)
                    fractionSide2Length = New Fraction(realSide2LengthAdjusted, False)
                    fractionSide2Length.Normalize(True)
                    fractionHeight = New Fraction(realHeightAdjusted, False)
                    fractionHeight.Normalize(True)

                    'Set cardinal numbers from mixed fractions.
                    cardinalNumberWidth = New Decimal(fractionWidth.CardinalNumber)
                    ' Overwrites the numerators and denominators taken from valueSet, so in this
                    ' branch the labels show the computed fractions.
                    numerator1 = fractionWidth.Numerator
                    denominator1 = fractionWidth.Denominator
                    cardinalNumberSide1Length = New Decimal(fractionSide1Length.CardinalNumber)
                    numerator2 = fractionSide1Length.Numerator
                    denominator2 = fractionSide1Length.Denominator
                    cardinalNumberSide2Length = New Decimal(fractionSide2Length.CardinalNumber)
                    numerator3 = fractionSide2Length.Numerator
                    denominator3 = fractionSide2Length.Denominator
                    cardinalNumberHeight = New Decimal(fractionHeight.CardinalNumber)
                    numerator4 = fractionHeight.Numerator
                    denominator4 = fractionHeight.Denominator
            End Select

            '============================================ ASSIGN VALUES TO FRACTION CONTROLS ============================
            Me._fractionBase.SetValues(New Decimal(numerator1), New Decimal(denominator1), cardinalNumberWidth)
            Me._fractionSide1.SetValues(New Decimal(numerator2), New Decimal(denominator2), cardinalNumberSide1Length)
            Me._fractionSide2.SetValues(New Decimal(numerator3), New Decimal(denominator3), cardinalNumberSide2Length)
            Me._fractionHeight.SetValues(New Decimal(numerator4), New Decimal(denominator4), cardinalNumberHeight)
        End Sub

        ''' <summary>
        ''' Writes the same unit text on all four labels, including the height label, which is drawn
        ''' only for area tasks.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
            Me._fractionBase.Unit.Text = measurementUnit
            Me._fractionHeight.Unit.Text = measurementUnit
            Me._fractionSide1.Unit.Text = measurementUnit
            Me._fractionSide2.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Computes the perimeter from the three label values (base and both sides) rather than
        ''' from the pixel sizes, so it matches what the pupil sees.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFractionLabel
            Dim numerator, denominator As Integer
            Dim val As Decimal

            Select Case Me.FractionalValues

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' CDec parses the label text with the current culture, so the text must be in
                    ' that culture's number format. With the Decimals example, 10.0 plus 6.7 plus
                    ' 9.2 gives 25.9.
                    Dim y As Decimal = CDec(Me._fractionBase.CardinalNumber.Text)
                    Dim x As Decimal = CDec(Me._fractionSide1.CardinalNumber.Text)
                    Dim z As Decimal = CDec(Me._fractionSide2.CardinalNumber.Text)

                    val = y + x + z

                ' Fraction addition keeps the answer exact. Normalization then splits it into a
                ' whole part and the remaining numerator over denominator.
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim base As New Fraction(Me._fractionBase)
                    Dim side1 As New Fraction(Me._fractionSide1)
                    Dim side2 As New Fraction(Me._fractionSide2)

                    Dim added As Fraction = base + side1 + side2
                    added.Normalize(True)
                    numerator = added.Numerator
                    denominator = added.Denominator

                    val = New [Decimal](added.CardinalNumber)

            End Select

            ' In the None and Decimals branches, numerator and denominator are never assigned and
            ' stay zero, so the result carries its whole value in val alone.
            Dim fraction As New XFractionLabel
            fraction.SetValues(New Decimal(numerator), New Decimal(denominator), val)
            Return fraction
        End Function

        ''' <summary>
        ''' Computes half of base times height from the labels, following the same branches as
        ''' AcquirePerimeter.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFractionLabel
            Dim numerator As Integer
            Dim denominator As Integer
            Dim area As Decimal

            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    Dim b As Decimal = CDec(Me._fractionBase.CardinalNumber.Text)
                    Dim h As Decimal = CDec(Me._fractionHeight.CardinalNumber.Text)
                    ' Decimal times Double produces a Double, and CDec converts it back. The None
                    ' example gives 10 times 6.00 times 0.5, which is 30, rounded to 30.00.
                    area = CDec(b * h * 0.5)
                    area = Decimal.Round(area, 2)

                Case PerimeterAreaFractionalEnumeration.Decimals
                    Dim b As Decimal = CDec(Me._fractionBase.CardinalNumber.Text)
                    Dim h As Decimal = CDec(Me._fractionHeight.CardinalNumber.Text)
                    ' The Decimals example gives 10.0 times 6.000 times 0.5, which is 30.
                    area = CDec(b * h * 0.5)
                    area = Decimal.Round(area, 2)

                Case PerimeterAreaFractionalEnumeration.Common
                    Dim b As New Fraction(Me._fractionBase)
                    Dim h As New Fraction(Me._fractionHeight)
                    ' This fraction built from 1, 2 and 0 plays the role of the 0.5 factor used in
                    ' the other branches, keeping the product an exact fraction.
                    Dim half As New Fraction(1, 2, 0)

                    Dim multiplied As Fraction = b * h * half
                    multiplied.Normalize(True)
                    numerator = multiplied.Numerator
                    denominator = multiplied.Denominator

                    area = New [Decimal](multiplied.CardinalNumber)

            End Select

            ' As in AcquirePerimeter, numerator and denominator stay zero outside the Common
            ' branch.
            Dim fraction As New XFractionLabel
            fraction.SetValues(New Decimal(numerator), New Decimal(denominator), area)
            Return fraction
        End Function

        ''' <summary>
        ''' Applies fonts and colours to every part. A null font falls back to 12-point Arial;
        ''' reducedFont passes through unchecked.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font,
                                                    color As Color, keyColor As Color, lineColor As Color)
            If font Is Nothing Then font = FontUtilities.GetSafeFont("Arial", 12.0F, FontStyle.Regular)

            Me.LineColor = lineColor
            Me.Color = color

            Me._lineBase.Color = lineColor
            Me._lineHeight.Color = lineColor
            ' The height line is dotted so it reads as a construction line rather than a side of
            ' the triangle.
            Me._lineHeight.DashStyle = DashStyle.Dot
            Me._lineSide1.Color = lineColor
            Me._lineSide2.Color = lineColor

            Me._fractionBase.Update(font, reducedFont, color, keyColor)
            Me._fractionHeight.Update(font, reducedFont, color, keyColor)
            Me._fractionSide1.Update(font, reducedFont, color, keyColor)
            Me._fractionSide2.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' Measures the labels first, because SetLocationLeft and SetLocationTop read their Width
        ''' and Height to place them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            Me._fractionBase.CalculateDimensions()
            Me._fractionHeight.CalculateDimensions()
            Me._fractionSide1.CalculateDimensions()
            Me._fractionSide2.CalculateDimensions()
            'At this point we calculate width and height.
            Me.CalculateWidth()
            Me.CalculateHeight()
        End Sub

        ''' <summary>
        ''' The outer size equals the triangle itself. Labels that extend past the edges, such as
        ''' the base label sitting 2 pixels below the base, are not counted.
        ''' </summary>
        Private Sub CalculateWidth()
            Me.OuterWidth = Me.Width
        End Sub

        Private Sub CalculateHeight()
            Me.OuterHeight = Me.Height
        End Sub

        ''' <summary>
        ''' Lays out the horizontal coordinates. The base runs from left to left plus Width, the
        ''' apex sits at left plus m_triangleVertex, side 1 joins the bottom-left corner to the
        ''' apex, and side 2 joins the apex to the bottom-right corner.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer)
            Me.Left = left

            Me._lineBase.X1 = left
            Me._lineBase.X2 = left + Me.Width
            Me._lineHeight.X1 = left + CInt(Me.m_triangleVertex)
            Me._lineHeight.X2 = left + CInt(Me.m_triangleVertex)
            Me._lineSide1.X1 = left
            Me._lineSide1.X2 = left + CInt(Me.m_triangleVertex)
            Me._lineSide2.X1 = left + CInt(Me.m_triangleVertex)
            Me._lineSide2.X2 = left + Me.Width

            ' Centres the base label on the base using integer division.
            Me._fractionBase.SetHorizontalLeft(left + (Me.Width \ 2) - (Me._fractionBase.Width \ 2))
            ' Places the height label on the side of the height line facing the wider part of the
            ' base. With the apex past the middle, the label's right edge touches the line;
            ' otherwise its left edge does.
            If (Me.m_triangleVertex > Me.Width / 2) Then
                Me._fractionHeight.SetHorizontalLeft(left + CInt(Me.m_triangleVertex) - Me._fractionHeight.Width)
            Else
                Me._fractionHeight.SetHorizontalLeft(left + CInt(Me.m_triangleVertex))
            End If
            ' Side 1's label ends at the horizontal midpoint of the left slope, and side 2's label
            ' starts at the midpoint of the right slope. With Width 100 and vertex 30, these fall
            ' at left plus 15 and left plus 65.
            Me._fractionSide1.SetHorizontalLeft(CInt(left + Me.m_triangleVertex / 2 - Me._fractionSide1.Width))
            Me._fractionSide2.SetHorizontalLeft(CInt(left + Me.m_triangleVertex + (Me.Width - Me.m_triangleVertex) / 2))
        End Sub

        ''' <summary>
        ''' The apex is at top and the base at top plus Height. The Y pairs follow the same point
        ''' order used for X in SetLocationLeft, so each line joins the intended corners.
        ''' </summary>
        Public Overrides Sub SetLocationTop(top As Integer)
            Me.Top = top

            Me._lineBase.Y1 = top + Me.Height
            Me._lineBase.Y2 = top + Me.Height
            Me._lineHeight.Y1 = top
            Me._lineHeight.Y2 = top + Me.Height
            Me._lineSide1.Y1 = top + Me.Height
            Me._lineSide1.Y2 = top
            Me._lineSide2.Y1 = top
            Me._lineSide2.Y2 = top + Me.Height

            ' The height label is centred vertically at 60 percent down the height line. CInt
            ' rounds the Double result to the nearest integer, with ties going to even.
            Me._fractionHeight.SetLocationTop(CInt(top + Me.Height * 0.6 - Me._fractionHeight.Height \ 2))
            ' The base label's bottom edge sits 2 pixels below the base line.
            Me._fractionBase.SetLocationTop(top + Me.Height - Me._fractionBase.Height + 2)
            ' Both side labels have their bottom edge at half the triangle's height, beside the
            ' middle of their slopes.
            Me._fractionSide1.SetLocationTop(CInt(top + Me.Height * 0.5 - Me._fractionSide1.Height))
            Me._fractionSide2.SetLocationTop(CInt(top + Me.Height * 0.5 - Me._fractionSide2.Height))
        End Sub

        ''' <summary>
        ''' Shifts the shape and every line and label by the same amount, keeping their relative
        ''' layout without recomputing it from m_triangleVertex.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
            Me._lineBase.AdjustLocationLeft(leftAdjustment)
            Me._lineHeight.AdjustLocationLeft(leftAdjustment)
            Me._lineSide1.AdjustLocationLeft(leftAdjustment)
            Me._lineSide2.AdjustLocationLeft(leftAdjustment)
            Me._fractionHeight.AdjustLocationLeft(leftAdjustment)
            Me._fractionBase.AdjustLocationLeft(leftAdjustment)
            Me._fractionSide1.AdjustLocationLeft(leftAdjustment)
            Me._fractionSide2.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' The vertical counterpart of AdjustLocationLeft: the same delta is applied to every part.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            Me._lineBase.AdjustLocationTop(topAdjustment)
            Me._lineHeight.AdjustLocationTop(topAdjustment)
            Me._lineSide1.AdjustLocationTop(topAdjustment)
            Me._lineSide2.AdjustLocationTop(topAdjustment)
            Me._fractionHeight.AdjustLocationTop(topAdjustment)
            Me._fractionBase.AdjustLocationTop(topAdjustment)
            Me._fractionSide1.AdjustLocationTop(topAdjustment)
            Me._fractionSide2.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Recolours the labels only. Line colours are set in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(color As Color)
            Me.Color = color
            Me._fractionHeight.SetColor(color)
            Me._fractionBase.SetColor(color)
            Me._fractionSide1.SetColor(color)
            Me._fractionSide2.SetColor(color)
        End Sub

        ''' <summary>
        ''' The base, the two sides and their labels are always drawn. The height line and its label
        ''' appear only when both IsAreaTask and ShowHeightForArea are true.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer,
                                  zoom As Single, myStringFormat As StringFormat,
                                  drawKey As Boolean, toPrinter As Boolean)
            Me._lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            Me._lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            Me._lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
            Me._fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me._fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me._fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            If IsAreaTask AndAlso ShowHeightForArea Then
                'Only draw height line if task is area = fill in the blank.
                Me._lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                Me._fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the numeric fields, including m_triangleVertex, but shares the
        ''' line and label objects. Each of those is cloned so that moving or recolouring the copy
        ''' leaves the original untouched.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim retval As ShapeTriangleScalene = DirectCast(Me.MemberwiseClone(), ShapeTriangleScalene)

            retval._lineBase = DirectCast(Me._lineBase.Clone(), XLine)
            retval._lineHeight = DirectCast(Me._lineHeight.Clone(), XLine)
            retval._lineSide1 = DirectCast(Me._lineSide1.Clone(), XLine)
            retval._lineSide2 = DirectCast(Me._lineSide2.Clone(), XLine)
            retval._fractionHeight = DirectCast(Me._fractionHeight.Clone(), XFractionLabel)
            retval._fractionBase = DirectCast(Me._fractionBase.Clone(), XFractionLabel)
            retval._fractionSide1 = DirectCast(Me._fractionSide1.Clone(), XFractionLabel)
            retval._fractionSide2 = DirectCast(Me._fractionSide2.Clone(), XFractionLabel)

            Return retval
        End Function

    End Class
End Namespace
