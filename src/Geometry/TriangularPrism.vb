' Builds, measures and draws a triangular prism exercise. SetValues picks a random point along the
' base where the apex sits, scales the shape's Width, Height and Depth into the displayed numbers,
' and derives both slanted sides with Pythagoras. It stores the results in five labels: base, base
' height, left side, right side and depth. AcquireVolume and AcquireSurfaceArea read those labels
' back, working in whole numbers, decimals or common fractions as FractionalValues selects.
' CalculateDimensions, SetLocationLeft and SetLocationTop then place the labels around the oblique
' drawing that Draw renders, so SetValues must run before them because layout and drawing read
' m_baseLeft and m_baseRight.
#Region "Imports"

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Fractions
Imports ZallaLor.MathResourceStudio6.MyMath

#End Region 'Imports

Namespace Geometry

    Public Class TriangularPrism : Inherits SolidObject

#Region "Variables"

        ''' <summary>
        ''' Each label holds a numerator, denominator and cardinal value, and the Acquire methods
        ''' parse it back, so these labels, not the shape fields, are the source for volume and
        ''' area.
        ''' </summary>
        Private m_fractionBase As New Components.XFractionLabel
        Private m_fractionBaseHeight As New Components.XFractionLabel
        Private m_fractionDepth As New Components.XFractionLabel
        Private m_fractionHypotenuseLeft As New Components.XFractionLabel
        Private m_fractionHypotenuseRight As New Components.XFractionLabel
        ''' <summary>
        ''' Unscaled distance from the front face's left corner to the foot of the dashed altitude
        ''' under the apex. m_baseRight is the rest of Width. Both are in the same units as Width,
        ''' so layout and Draw can use them directly, multiplied only by zoom.
        ''' </summary>
        Private m_baseLeft As Decimal
        Private m_baseRight As Decimal

#End Region 'Variables

#Region "Constructors"

        Public Sub New()
            Name = "triangularPrism"
        End Sub 'New

#End Region 'Constructors

#Region "Methods"

        'Base Class Changes

        Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)
            ' Checked before any field is touched, so a failed call leaves the previous values in
            ' place.
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

            ' These sizes drive the drawing directly, and multiplied by ValuesAdjustment they
            ' become the numbers shown to the user.
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            Depth = valueSet.ShapeDepth
            FractionalValues = valueSet.FractionalValues
            Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment
            ' Only the Common case adds these fractional parts to the values. In the other cases
            ' they go to the labels unchanged, and Common later overwrites all five pairs with
            ' each label's own fraction.
            Dim numerator1 As Integer = valueSet.Numerator1
            Dim numerator2 As Integer = valueSet.Numerator2
            Dim numerator3 As Integer = valueSet.Numerator3
            Dim numerator4 As Integer = valueSet.Numerator4
            Dim numerator5 As Integer = valueSet.Numerator5
            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2
            Dim denominator3 As Integer = valueSet.Denominator3
            Dim denominator4 As Integer = valueSet.Denominator4
            Dim denominator5 As Integer = valueSet.Denominator5

            Dim value1 As Decimal
            Dim value2 As Decimal
            Dim value3 As Decimal
            Dim valueL As Decimal
            Dim valueR As Decimal
            Dim value1Fractional As Decimal
            Dim value2Fractional As Decimal
            Dim value3Fractional As Decimal
            Dim valueLFractional As Decimal
            Dim valueRFractional As Decimal
            Dim decWidth As Decimal = CDec(Width)
            Dim decHeight As Decimal = CDec(Height)
            Dim decDepth As Decimal = CDec(Depth)

            ' Random Base in 3 ranges
            Dim decX As Decimal
            ' Each of the three cases places the apex differently. Case 0 puts it 20 to 30 percent
            ' or 70 to 80 percent along the base. Case 1 centres it. Case 2 puts it exactly over a
            ' corner, so one side becomes vertical. For example, Width 200 in case 0 with decX 0
            ' gives valueL between 40 and 60.
            Select Case MyRandom.Next(3)
                Case 0
                    decX = MyRandom.Next(2)
                    If decX = 0 Then
                        ' 20%-30%
                        valueL = MyRandom.Next(CInt(decWidth * 0.2), CInt(decWidth * 0.3))
                    Else '1
                        ' 70%-80%
                        valueL = MyRandom.Next(CInt(decWidth * 0.7), CInt(decWidth * 0.8))
                    End If
                Case 1
                    ' 50%
                    valueL = CInt(decWidth / 2)
                Case 2
                    decX = MyRandom.Next(2)
                    If decX = 0 Then
                        ' 0%-0%
                        valueL = 0
                    Else '1
                        ' 100%-100%
                        valueL = CInt(decWidth)
                    End If
            End Select
            ' The right segment is whatever remains of the width, so the two segments always add
            ' up to Width. Width 200 with valueL 45 gives valueR 155.
            valueR = CInt(decWidth - valueL)
            ' These are stored before any scaling, because they are drawing distances, not
            ' displayed values.
            m_baseRight = valueR
            m_baseLeft = valueL

            ' **** Cardinal Numbers ****
            Select Case FractionalValues
                Case VolumeFractionalEnumeration.None
                    ' Each segment is rounded on its own, and VB's CInt rounds halves to even.
                    ' With adjustment 0.5, segments 45 and 155 become 22.5 and 77.5, which round
                    ' to 22 and 78. The base shown is their sum, 100.
                    valueR = CInt(valueR * valuesAdjustment)
                    valueL = CInt(valueL * valuesAdjustment)
                    value1 = valueR + valueL
                    value2 = CInt(decHeight * valuesAdjustment)
                    value3 = CInt(decDepth * valuesAdjustment)
                    ' Check for a right angle triangle
                    Dim decSquared2 As Decimal = CDec(value2 ^ 2)
                    Dim decSquaredL As Decimal = CDec(valueL ^ 2)
                    valueLFractional = CDec(Math.Sqrt(decSquaredL + decSquared2))
                    Dim decSquaredR As Decimal = CDec(valueR ^ 2)
                    valueRFractional = CDec(Math.Sqrt(decSquaredR + decSquared2))

                    ' In whole-number mode the sides still keep one decimal place, because a
                    ' hypotenuse is rarely whole.
                    value1Fractional = value1
                    value2Fractional = value2
                    valueLFractional = Decimal.Round(valueLFractional, 1)
                    valueRFractional = Decimal.Round(valueRFractional, 1)
                    value3Fractional = value3
                Case VolumeFractionalEnumeration.Decimals
                    ' Decimals mode keeps the scaled values unrounded and rounds only the two
                    ' sides, to three places.
                    valueR = valueR * valuesAdjustment
                    valueL = valueL * valuesAdjustment
                    value1 = valueR + valueL
                    value2 = decHeight * valuesAdjustment
                    value3 = decDepth * valuesAdjustment
                    ' Check for a right angle triangle
                    Dim decSquared2 As Decimal = CDec(value2 ^ 2)
                    Dim decSquaredL As Decimal = CDec(valueL ^ 2)
                    valueLFractional = CDec(Math.Sqrt(decSquaredL + decSquared2))
                    Dim decSquaredR As Decimal = CDec(valueR ^ 2)
                    valueRFractional = CDec(Math.Sqrt(decSquaredR + decSquared2))

                    value1Fractional = value1
                    value2Fractional = value2
                    valueLFractional = Decimal.Round(valueLFractional, 3)
                    valueRFractional = Decimal.Round(valueRFractional, 3)
                    value3Fractional = value3
                Case VolumeFractionalEnumeration.Common
                    ' Common mode also scales without rounding. Each value then gains its own
                    ' fractional part below.
                    valueR = valueR * valuesAdjustment
                    valueL = valueL * valuesAdjustment
                    value1 = valueR + valueL
                    value2 = decHeight * valuesAdjustment
                    value3 = decDepth * valuesAdjustment

                    ' Random Fractions
                    Dim fractionalNumerator1Random As Decimal = (((valueR * denominator1) + numerator1) / denominator1)
                    fractionalNumerator1Random = Decimal.Round(fractionalNumerator1Random, 1)
                    Dim fractionalNumerator2Random As Decimal = (((valueL * denominator2) + numerator2) / denominator2)
                    fractionalNumerator2Random = Decimal.Round(fractionalNumerator2Random, 1)
                    Dim fraction3Random As Decimal = (((value1 * denominator3) + numerator3) / denominator3)
                    fraction3Random = Decimal.Round(fraction3Random, 1)
                    Dim fraction4Random As Decimal = (((value2 * denominator4) + numerator4) / denominator4)
                    fraction4Random = Decimal.Round(fraction4Random, 1)
                    Dim fraction5Random As Decimal = (((value3 * denominator5) + numerator5) / denominator5)
                    fraction5Random = Decimal.Round(fraction5Random, 1)

                    ' Check for a right angle triangle
                    Dim decSquared2 As Decimal = CDec(fraction4Random ^ 2)
                    Dim decSquaredL As Decimal = CDec(fractionalNumerator2Random ^ 2)

                    ' Fractional Left
                    Dim sumSquaredL As Decimal = decSquaredL + decSquared2
                    ' The left side uses segment value 2 and the right side uses segment value 1.
                    ' The segments themselves are not shown; they only feed the sides.
                    valueLFractional = Decimal.Round(CDec(Math.Sqrt(sumSquaredL)), 1)

                    Dim decSquaredR As Decimal = CDec(fractionalNumerator1Random ^ 2)

                    ' Fractional Right
                    Dim sumSquaredR As Decimal = decSquaredR + decSquared2
                    valueRFractional = Decimal.Round(CDec(Math.Sqrt(sumSquaredR)), 1)

                    ' Each shown decimal is turned back into a Fraction and normalized, so the
                    ' label can show a whole part plus numerator and denominator.
                    Dim fraction1NLeft As New Fraction(fraction3Random, False)
                    fraction1NLeft.Normalize(True)

                    Dim fraction4NLeft As New Fraction(fraction4Random, False)
                    fraction4NLeft.Normalize(True)

                    Dim fraction1NRight As New Fraction(valueLFractional, False)
                    fraction1NRight.Normalize(True)

                    Dim fraction2NRight As New Fraction(valueRFractional, False)
                    fraction2NRight.Normalize(True)

                    Dim fraction5NRight As New Fraction(fraction5Random, False)
                    fraction5NRight.Normalize(True)

                    ' Numerator and denominator slots 1 to 5 are reused in label order: base,
                    ' height, left side, right side and depth. This keeps the SetValues calls
                    ' below pairing each label with its own fraction.
                    value1Fractional = fraction1NLeft.CardinalNumber
                    numerator1 = fraction1NLeft.Numerator
                    denominator1 = fraction1NLeft.Denominator

                    value2Fractional = fraction4NLeft.CardinalNumber
                    numerator2 = fraction4NLeft.Numerator
                    denominator2 = fraction4NLeft.Denominator

                    valueLFractional = fraction1NRight.CardinalNumber
                    numerator3 = fraction1NRight.Numerator
                    denominator3 = fraction1NRight.Denominator

                    valueRFractional = fraction2NRight.CardinalNumber
                    numerator4 = fraction2NRight.Numerator
                    denominator4 = fraction2NRight.Denominator

                    value3Fractional = fraction5NRight.CardinalNumber
                    numerator5 = fraction5NRight.Numerator
                    denominator5 = fraction5NRight.Denominator
            End Select

            ' This runs for every mode, so after any SetValues call all five labels hold a value
            ' even when the numerator and denominator are unused.
            m_fractionBase.SetValues(numerator1, denominator1, value1Fractional)
            m_fractionBaseHeight.SetValues(numerator2, denominator2, value2Fractional)
            m_fractionHypotenuseLeft.SetValues(numerator3, denominator3, valueLFractional)
            m_fractionHypotenuseRight.SetValues(numerator4, denominator4, valueRFractional)
            m_fractionDepth.SetValues(numerator5, denominator5, value3Fractional)

        End Sub 'SetValues

        Public Overrides Sub SetMeasurementUnit( _
            ByVal measurementUnit As String)
            ' Every label gets the same unit text, so all dimensions are shown in one unit.
            m_fractionBase.Unit.Text = measurementUnit
            m_fractionBaseHeight.Unit.Text = measurementUnit
            m_fractionHypotenuseLeft.Unit.Text = measurementUnit
            m_fractionHypotenuseRight.Unit.Text = measurementUnit
            m_fractionDepth.Unit.Text = measurementUnit
        End Sub 'SetMeasurementUnit

        ''' <summary>
        ''' Volume is the triangle's area, base times height over two, times the prism's depth. For
        ''' example, base 100, height 40 and depth 60 give 100 * 40 / 2 * 60 = 120000.
        ''' </summary>
        Public Overrides Function AcquireVolume() As Components.XFractionLabel
            Dim cardinalNumber As Decimal
            Dim numerator As Integer
            Dim denominator As Integer
            Select Case FractionalValues
                Case VolumeFractionalEnumeration.None
                    ' The values are parsed from the label text with CDec, which follows the
                    ' current culture. The text must therefore be numeric in that culture's
                    ' format, as set by SetValues.
                    Dim decBase As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decBaseHeight As Decimal = CDec(m_fractionBaseHeight.CardinalNumber.Text)
                    Dim decDepth As Decimal = CDec(m_fractionDepth.CardinalNumber.Text)
                    cardinalNumber = (decBase * decBaseHeight / 2D) * decDepth
                    ' In whole-number and decimal modes, numerator and denominator stay at their
                    ' default of zero, and only the rounded cardinal number carries the result.
                    cardinalNumber = Decimal.Round(cardinalNumber, 0)
                Case VolumeFractionalEnumeration.Decimals
                    Dim decBase As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decBaseHeight As Decimal = CDec(m_fractionBaseHeight.CardinalNumber.Text)
                    Dim decDepth As Decimal = CDec(m_fractionDepth.CardinalNumber.Text)
                    cardinalNumber = (decBase * decBaseHeight / 2D) * decDepth
                    cardinalNumber = Decimal.Round(cardinalNumber, 2)
                Case VolumeFractionalEnumeration.Common
                    ' Labels are turned into Fraction objects so the product stays exact instead
                    ' of passing through rounded decimals.
                    Dim fractionBase As New Fraction(m_fractionBase)
                    Dim fractionHypotenuse1 As New Fraction(m_fractionHypotenuseLeft)
                    Dim fractionHypotenuse2 As New Fraction(m_fractionHypotenuseRight)
                    Dim fractionBaseHeight As New Fraction(m_fractionBaseHeight)
                    Dim fractionDepth As New Fraction(m_fractionDepth)
                    Dim fractionHalf As New Fraction(1, 2, 0)
                    ' Multiplying by fractionHalf applies the division by two from the triangle
                    ' area, and each intermediate product is normalized.
                    Dim fractionResult2 As Fraction = (fractionBase * fractionBaseHeight)
                    fractionResult2.Normalize(True)
                    Dim fractionResult As Fraction = (fractionResult2 * fractionHalf)
                    fractionResult.Normalize(True)
                    Dim fractionResult3 As Fraction = (fractionResult * fractionDepth)
                    fractionResult3.Normalize(True)
                    numerator = fractionResult3.Numerator
                    denominator = fractionResult3.Denominator
                    cardinalNumber = fractionResult3.CardinalNumber
            End Select
            Dim structureDimension As New Components.XFractionLabel
            structureDimension.SetValues(numerator, denominator, cardinalNumber)
            Return structureDimension
        End Function 'AcquireVolume

        ''' <summary>
        ''' The surface is two triangular ends, which together make base times height, plus three
        ''' rectangles whose combined width is the perimeter: base, left side and right side, times
        ''' depth.
        ''' </summary>
        Public Overrides Function AcquireSurfaceArea() As Components.XFractionLabel
            Dim cardinalNumber As Decimal
            Dim numerator As Integer
            Dim denominator As Integer
            Select Case FractionalValues
                Case VolumeFractionalEnumeration.None
                    Dim decBase As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decBaseHeight As Decimal = CDec(m_fractionBaseHeight.CardinalNumber.Text)
                    ' The base is read a second time as the third side of the perimeter.
                    Dim decHypotenuse0 As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decHypotenuse1 As Decimal = CDec(m_fractionHypotenuseLeft.CardinalNumber.Text)
                    Dim decHypotenuse2 As Decimal = CDec(m_fractionHypotenuseRight.CardinalNumber.Text)
                    Dim decDepth As Decimal = CDec(m_fractionDepth.CardinalNumber.Text)
                    ' Worked example: base 100, height 40, sides 45.7 and 87.7, depth 60. That
                    ' gives 4000 + 233.4 * 60 = 18004.0.
                    cardinalNumber = (decBase * decBaseHeight) + ((decHypotenuse0 + decHypotenuse1 + decHypotenuse2) * decDepth)
                    cardinalNumber = Decimal.Round(cardinalNumber, 1)
                Case VolumeFractionalEnumeration.Decimals
                    Dim decBase As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decBaseHeight As Decimal = CDec(m_fractionBaseHeight.CardinalNumber.Text)
                    Dim decHypotenuse0 As Decimal = CDec(m_fractionBase.CardinalNumber.Text)
                    Dim decHypotenuse1 As Decimal = CDec(m_fractionHypotenuseLeft.CardinalNumber.Text)
                    Dim decHypotenuse2 As Decimal = CDec(m_fractionHypotenuseRight.CardinalNumber.Text)
                    Dim decDepth As Decimal = CDec(m_fractionDepth.CardinalNumber.Text)
                    cardinalNumber = (decBase * decBaseHeight) + ((decHypotenuse0 + decHypotenuse1 + decHypotenuse2) * decDepth)
                    cardinalNumber = Decimal.Round(cardinalNumber, 4)
                Case VolumeFractionalEnumeration.Common
                    Dim fractionBase As New Fraction(m_fractionBase)
                    ' In Common mode every operand is normalized before and after each sum or
                    ' product, so the result's numerator, denominator and cardinal part come
                    ' straight from the final Fraction.
                    fractionBase.Normalize(True)
                    Dim fractionHypotenuse1 As New Fraction(m_fractionHypotenuseLeft)
                    fractionHypotenuse1.Normalize(True)
                    Dim fractionHypotenuse2 As New Fraction(m_fractionHypotenuseRight)
                    fractionHypotenuse2.Normalize(True)
                    Dim fractionBaseHeight As New Fraction(m_fractionBaseHeight)
                    fractionBaseHeight.Normalize(True)
                    Dim fractionDepth As New Fraction(m_fractionDepth)
                    fractionDepth.Normalize(True)
                    Dim fractionHalf As New Fraction(1, 2, 0)
                    Dim fractionBxBH As Fraction = (fractionBase * fractionBaseHeight)
                    fractionBxBH.Normalize(True)
                    Dim fractionHypotenuses As Fraction = (fractionBase + fractionHypotenuse1 + fractionHypotenuse2)
                    fractionHypotenuses.Normalize(True)
                    Dim fractionHypotenusesXD As Fraction = (fractionHypotenuses * fractionDepth)
                    fractionHypotenusesXD.Normalize(True)
                    Dim fractionResult As Fraction = (fractionBxBH + fractionHypotenusesXD)
                    fractionResult.Normalize(True)
                    numerator = fractionResult.Numerator
                    denominator = fractionResult.Denominator
                    cardinalNumber = fractionResult.CardinalNumber
            End Select
            Dim structureDimension As New Components.XFractionLabel
            structureDimension.SetValues(numerator, denominator, cardinalNumber)
            Return structureDimension
        End Function 'AcquireSurfaceArea

        Public Overrides Sub RefreshStructureFormat( _
            ByVal font As Font, _
            ByVal reducedFont As Font, _
            ByVal color As Color, _
            ByVal keyColor As Color, _
            ByVal lineColor As Color)

            ' These are stored on the shape so Draw can build its pens from LineColor. Each label
            ' is restyled separately below with the same fonts and colours.
            Me.LineColor = lineColor
            Me.Color = color

            m_fractionBase.Update(font, reducedFont, color, keyColor)
            m_fractionBaseHeight.Update(font, reducedFont, color, keyColor)
            m_fractionHypotenuseLeft.Update(font, reducedFont, color, keyColor)
            m_fractionHypotenuseRight.Update(font, reducedFont, color, keyColor)
            m_fractionDepth.Update(font, reducedFont, color, keyColor)
        End Sub 'RefreshStructureFormat

        Public Overrides Sub CalculateDimensions()

            ' The labels are sized first because CalculateHeight reads m_fractionBase.Height.
            m_fractionBase.CalculateDimensions()
            m_fractionBaseHeight.CalculateDimensions()
            m_fractionHypotenuseLeft.CalculateDimensions()
            m_fractionHypotenuseRight.CalculateDimensions()
            m_fractionDepth.CalculateDimensions()

            CalculateWidth()
            CalculateHeight()
        End Sub 'CalculateDimensions

        Private Sub CalculateWidth()
            ' The back face is drawn shifted right by Depth, so the outer width covers the front
            ' face plus that shift.
            OuterWidth = Width + Depth
        End Sub 'CalculateWidth

        Private Sub CalculateHeight()
            ' The outer height adds the Depth/4 drop of the front face, the base label below it
            ' and a 10-unit margin. For example, Height 200 and Depth 80 give 200 + 20 + label
            ' height + 10.
            OuterHeight = Height + CInt(Depth / 4) + m_fractionBase.Height + 10
        End Sub 'CalculateHeight

        ''' <summary>
        ''' Labels are placed from their current Width and Height, so SetValues and
        ''' CalculateDimensions should have run first. Positions follow the same geometry Draw uses
        ''' before zoom.
        ''' </summary>
        Public Overrides Sub SetLocationLeft( _
            ByVal left As Integer)
            Me.Left = left
            'Base Height
            If m_baseLeft > m_baseRight Then
                m_fractionBaseHeight.SetHorizontalLeft(CInt(CDec(left) + m_baseLeft - (m_fractionBaseHeight.Width / 2) - (m_fractionBaseHeight.Height / 2)))
            Else
                m_fractionBaseHeight.SetHorizontalLeft(CInt(CDec(left) + m_baseLeft - (m_fractionBaseHeight.Width / 2) + (m_fractionBaseHeight.Height / 2)))
            End If
            'Base
            m_fractionBase.SetHorizontalLeft(CInt(left + Width / 2 - (m_fractionBase.Width / 2)))
            'Depth
            m_fractionDepth.SetHorizontalLeft(CInt(left + Width + Depth / 2 - (m_fractionDepth.Width / 2)))
            ' Each side label is centred over the middle of its own segment and pushed outward by
            ' half its height plus 2, so the rotated text clears the slanted edge.
            m_fractionHypotenuseLeft.SetHorizontalLeft(CInt(CDec(left) + (m_baseLeft / 2) - (m_fractionHypotenuseLeft.Width / 2) - (m_fractionHypotenuseLeft.Height / 2) - 2))
            m_fractionHypotenuseRight.SetHorizontalLeft(CInt(CDec(left + Width) - (m_baseRight / 2) - (m_fractionHypotenuseRight.Width / 2) + (m_fractionHypotenuseRight.Height / 2) + 2))
        End Sub 'SetLocationLeft

        Public Overrides Sub SetLocationTop( _
            ByVal top As Integer)
            Me.Top = top
            ' depthTop is the top of the front triangle, matching Draw's drawTop plus drawDepth/4.
            Dim depthTop As Integer = CInt(top + Depth / 4D)
            'Base Height
            m_fractionBaseHeight.SetLocationTop(CInt(depthTop + (Height * 0.6) - (m_fractionBaseHeight.Height \ 2)))
            'Base
            m_fractionBase.SetLocationTop(depthTop + Height)
            m_fractionHypotenuseLeft.SetLocationTop(CInt(depthTop + (Height * 0.5) - (m_fractionHypotenuseLeft.Height / 2)))
            m_fractionHypotenuseRight.SetLocationTop(CInt(depthTop + (Height * 0.5) - (m_fractionHypotenuseRight.Height / 2)))
            'Depth
            m_fractionDepth.SetLocationTop(CInt(Me.Top + Height + (Depth / 8D)))
        End Sub 'SetLocationTop

        Public Overrides Sub AdjustLocationLeft( _
            ByVal leftAdjustment As Integer)
            ' The shape and every label move by the same amount, so their relative layout is kept
            ' without recomputing positions.
            Left += leftAdjustment
            m_fractionBaseHeight.AdjustLocationLeft(leftAdjustment)
            m_fractionBase.AdjustLocationLeft(leftAdjustment)
            m_fractionHypotenuseLeft.AdjustLocationLeft(leftAdjustment)
            m_fractionHypotenuseRight.AdjustLocationLeft(leftAdjustment)
            m_fractionDepth.AdjustLocationLeft(leftAdjustment)
        End Sub 'AdjustLocationLeft

        Public Overrides Sub AdjustLocationTop( _
            ByVal topAdjustment As Integer)
            Top += topAdjustment
            m_fractionBaseHeight.AdjustLocationTop(topAdjustment)
            m_fractionBase.AdjustLocationTop(topAdjustment)
            m_fractionHypotenuseLeft.AdjustLocationTop(topAdjustment)
            m_fractionHypotenuseRight.AdjustLocationTop(topAdjustment)
            m_fractionDepth.AdjustLocationTop(topAdjustment)
        End Sub 'AdjustLocationTop

        Public Overrides Sub SetColor( _
            ByVal color As Color)
            ' This recolours the shape and all five labels together.
            Me.Color = color
            m_fractionBaseHeight.SetColor(color)
            m_fractionBase.SetColor(color)
            m_fractionHypotenuseLeft.SetColor(color)
            m_fractionHypotenuseRight.SetColor(color)
            m_fractionDepth.SetColor(color)
        End Sub 'SetColor

        Public Overrides Sub Draw( _
            ByVal myGraphics As Graphics, _
            ByVal offsetLeft As Integer, _
            ByVal offsetTop As Integer, _
            ByVal zoom As Single, _
            ByVal myStringFormat As StringFormat, _
            ByVal drawKey As Boolean, _
            ByVal toPrinter As Boolean)

            If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            ' ****** Drawing ******

            ' Create pens.
            Dim pen1 As New Pen(LineColor, 1.0F * zoom)
            Dim penDash As New Pen(LineColor, 1.0F * zoom)
            Dim penDot As New Pen(LineColor, 1.0F * zoom)
            penDash.DashPattern = New Single() {4.0F, 3.0F}
            penDot.DashPattern = New Single() {1.0F, 2.0F}

            ' **** Rectangle Coordinates ****
            Dim drawLeft As Single = (Me.Left * zoom) - offsetLeft
            Dim drawTop As Single = (Me.Top * zoom) - offsetTop
            Dim drawWidth As Single = Me.Width * zoom
            Dim drawHeight As Single = Me.Height * zoom
            Dim drawDepth As Single = Me.Depth * zoom

            ' Calculate Coordinates
            Dim baseLeft As Single = CSng(m_baseLeft) * zoom

            Dim x0 As Single
            Dim y0 As Single
            Dim x1 As Single
            Dim y1 As Single

            '*** Drawing Section ***
            'The Front
            Dim pt1 As New PointF(drawLeft, drawTop + (drawDepth / 4) + drawHeight)
            Dim pt2 As New PointF(drawLeft + baseLeft, drawTop + (drawDepth / 4))
            Dim pt3 As New PointF(drawLeft + drawWidth, drawTop + (drawDepth / 4) + drawHeight)
            Dim apt() As PointF = {pt1, pt2, pt3}
            myGraphics.DrawPolygon(pen1, apt)

            'Inner Base
            x0 = drawLeft + drawDepth
            x1 = drawLeft + drawDepth + baseLeft
            y0 = drawTop + drawHeight
            y1 = drawTop
            myGraphics.DrawLine(penDot, x0, y0, x1, y1)

            'Depth Cross
            x0 = drawLeft + drawDepth + baseLeft
            x1 = drawLeft + drawDepth + drawWidth
            y0 = drawTop
            y1 = drawTop + drawHeight
            myGraphics.DrawLine(pen1, x0, y0, x1, y1)

            'Outer Base
            x0 = drawLeft + drawDepth
            x1 = drawLeft + drawDepth + drawWidth
            y0 = drawTop + drawHeight
            y1 = drawTop + drawHeight
            myGraphics.DrawLine(penDot, x0, y0, x1, y1)

            'Front Right - Upper Left Vertice
            x0 = drawLeft + baseLeft
            ' This receding edge joins the front apex to the back apex, rising Depth/4 over a
            ' horizontal distance of Depth.
            x1 = drawLeft + drawDepth + baseLeft
            y0 = drawTop + (drawDepth / 4)
            y1 = drawTop
            myGraphics.DrawLine(pen1, x0, y0, x1, y1)

            'Left Side (Top, Depth Corner)
            x0 = drawLeft
            y0 = drawTop + (drawDepth / 4) + drawHeight
            x1 = drawLeft + drawDepth
            y1 = drawTop + drawHeight
            myGraphics.DrawLine(penDot, x0, y0, x1, y1)

            'Right Side (Top, Depth Corner)
            x0 = drawLeft + drawWidth
            y0 = drawTop + (drawDepth / 4) + drawHeight
            x1 = drawLeft + drawDepth + drawWidth
            y1 = drawTop + drawHeight
            myGraphics.DrawLine(pen1, x0, y0, x1, y1)

            'Front Base Vertical (Punching Down)
            x0 = drawLeft + baseLeft
            y0 = drawTop + (drawDepth / 4) + drawHeight
            x1 = drawLeft + baseLeft
            y1 = drawTop + (drawDepth / 4)
            myGraphics.DrawLine(penDash, x0, y0, x1, y1)

            ' Draw Right Angle Symbol
            If m_baseLeft > m_baseRight Then
                x0 = drawLeft + baseLeft - 12
                y0 = drawTop + (drawDepth / 4) + drawHeight - 12
            Else
                x0 = drawLeft + baseLeft
                y0 = drawTop + (drawDepth / 4) + drawHeight - 12
            End If
            myGraphics.DrawRectangle(pen1, x0, y0, 12, 12)
            ' The pens are released once all lines are drawn. The labels below draw themselves.
            pen1.Dispose()
            penDash.Dispose()
            penDot.Dispose()

            'Draw Fractions
            Dim gsState As GraphicsState
            Dim m As Matrix
            Dim angle As Single
            Dim cx As Single
            Dim cy As Single
            Dim lastXFormAdjustX As Single
            Dim lastXFormAdjustY As Single
            If toPrinter Then
                ' Assigning Graphics.Transform replaces the current transform instead of adding to
                ' it. When printing, the existing offset is folded into each label matrix, minus
                ' the draw offsets, so that it is not lost. On screen only the offsets are folded in.
                lastXFormAdjustX = myGraphics.Transform.OffsetX - offsetLeft
                lastXFormAdjustY = myGraphics.Transform.OffsetY - offsetTop
            Else
                lastXFormAdjustX = -offsetLeft
                lastXFormAdjustY = -offsetTop
            End If
            'Base Height
            gsState = myGraphics.Save()
            m = New Matrix
            m.Translate(lastXFormAdjustX, lastXFormAdjustY)
            ' The rotation centre is the label's centre in zoomed coordinates. A 270-degree turn
            ' makes the height text run upward along the altitude.
            cx = (m_fractionBaseHeight.Left + CSng(m_fractionBaseHeight.Width / 2)) * zoom
            cy = (m_fractionBaseHeight.Top + CSng(m_fractionBaseHeight.Height / 2)) * zoom
            m.RotateAt(270, New PointF(cx, cy))
            'Perform  Transform
            myGraphics.Transform = m
            m.Dispose()
            m_fractionBaseHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            myGraphics.Restore(gsState)

            'Base
            m_fractionBase.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' Don't draw if there's no base (ex, 0 in).
            If m_baseLeft = 0 Then GoTo LABEL_SKIP_DINGUS

            ' ----- Draw the rotated section-----
            Dim angle1 As Single
            Dim pointOneX As Single
            Dim pointOneY As Single
            Dim pointThreeX As Single
            Dim pointThreeY As Single
            Dim pointTwoX As Single
            Dim pointTwoY As Single

            ' The three front corners are passed with the apex in the middle. For the left edge
            ' the returned angle is taken from 360, while the right edge below passes mirrored
            ' points and uses the angle as returned.
            pointThreeX = drawLeft
            pointThreeY = drawTop + (drawDepth / 4) + drawHeight
            pointOneX = drawLeft + baseLeft
            pointOneY = drawTop + (drawDepth / 4)
            pointTwoX = drawLeft + drawWidth
            pointTwoY = drawTop + (drawDepth / 4) + drawHeight

            ' Calculate Angle Rotation
            angle1 = MyMath.Utilities.GetAngleBetweenLinesVect( _
                                    pointThreeX, pointThreeY, _
                                    pointOneX, pointOneY, _
                                    pointTwoX, pointTwoY)
            angle1 = 360 - angle1
            'Inner Hypotenuse (Left)
            gsState = myGraphics.Save()
            m = New Matrix
            m.Translate(lastXFormAdjustX, lastXFormAdjustY)
            cx = (m_fractionHypotenuseLeft.Left + CSng(m_fractionHypotenuseLeft.Width / 2)) * zoom
            cy = (m_fractionHypotenuseLeft.Top + CSng(m_fractionHypotenuseLeft.Height / 2)) * zoom
            m.RotateAt(angle1, New PointF(cx, cy))
            'Perform  Transform
            myGraphics.Transform = m
            m.Dispose()

            m_fractionHypotenuseLeft.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)

            myGraphics.Restore(gsState)

LABEL_SKIP_DINGUS:

            ' This mirrors the left case: with no right segment, the right side is vertical and
            ' its label is not drawn. The point variables are declared at procedure level, so they
            ' are reused here even after the jump.
            If m_baseRight <> 0 Then

                pointThreeX = drawLeft + drawWidth
                pointThreeY = drawTop + (drawDepth / 4) + drawHeight
                pointOneX = drawLeft + baseLeft
                pointOneY = drawTop + (drawDepth / 4)
                pointTwoX = drawLeft
                pointTwoY = drawTop + (drawDepth / 4) + drawHeight

                ' Calculate Angle Rotation
                angle = MyMath.Utilities.GetAngleBetweenLinesVect( _
                    pointThreeX, pointThreeY, _
                    pointOneX, pointOneY, _
                    pointTwoX, pointTwoY)

                'Inner Hypotenuse (Right)
                gsState = myGraphics.Save()
                m = New Matrix
                m.Translate(lastXFormAdjustX, lastXFormAdjustY)
                cx = (m_fractionHypotenuseRight.Left + CSng(m_fractionHypotenuseRight.Width / 2)) * zoom
                cy = (m_fractionHypotenuseRight.Top + CSng(m_fractionHypotenuseRight.Height / 2)) * zoom
                m.RotateAt(angle, New PointF(cx, cy))
                'Perform  Transform
                myGraphics.Transform = m
                m.Dispose()

                m_fractionHypotenuseRight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)

                myGraphics.Restore(gsState)
            End If

            'Depth
            gsState = myGraphics.Save()
            m = New Matrix
            m.Translate(lastXFormAdjustX, lastXFormAdjustY)
            cx = (m_fractionDepth.Left + CSng(m_fractionDepth.Width / 2)) * zoom
            cy = (m_fractionDepth.Top + CSng(m_fractionDepth.Height / 2)) * zoom
            ' A 345-degree turn tilts the depth label about 15 degrees upward to the right. That
            ' is close to the receding edge's slope of Depth/4 over Depth, about 14 degrees.
            m.RotateAt(345, New PointF(cx, cy))
            'Perform  Transform
            myGraphics.Transform = m
            m.Dispose()
            m_fractionDepth.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            myGraphics.Restore(gsState)

        End Sub 'Draw

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the value fields such as m_baseLeft and m_baseRight, but it
            ' would share the label objects. Each label is therefore cloned, so the copy can be
            ' moved, recoloured or given new values without changing the original.
            Dim clonedObject As TriangularPrism = CType(MemberwiseClone(), TriangularPrism)
            clonedObject.m_fractionBaseHeight = CType(m_fractionBaseHeight.Clone(), Components.XFractionLabel)
            clonedObject.m_fractionBase = CType(m_fractionBase.Clone(), Components.XFractionLabel)
            clonedObject.m_fractionHypotenuseLeft = CType(m_fractionHypotenuseLeft.Clone(), Components.XFractionLabel)
            clonedObject.m_fractionHypotenuseRight = CType(m_fractionHypotenuseRight.Clone(), Components.XFractionLabel)
            clonedObject.m_fractionDepth = CType(m_fractionDepth.Clone(), Components.XFractionLabel)
            Return clonedObject
        End Function 'Clone

#End Region 'Methods

    End Class 'TriangularPrism

End Namespace
