' Models a box-shaped solid that keeps three fraction labels for width, height and depth.
' SetValues scales and rounds the raw dimensions from a VolumeValueSet and stores them in those
' labels. AcquireVolume and AcquireSurfaceArea later read the labels' CardinalNumber text back, so
' SetValues must run first. The FractionalValues mode chosen in SetValues picks both the rounding
' rule and the arithmetic path of those two methods. Layout runs through CalculateDimensions and
' then the SetLocation/AdjustLocation calls, and Draw renders an oblique box outline with the
' height and depth labels rotated along its edges.
Namespace Geometry

    Public Class RectangularPrism

        Inherits SolidObject

        ''' <summary>
        ''' These three labels carry the only dimension values used by the volume and area math;
        ''' Clone gives each copy its own labels.
        ''' </summary>
        Private m_fractionWidth As New Components.XFractionLabel()
        Private m_fractionHeight As New Components.XFractionLabel()
        Private m_fractionDepth As New Components.XFractionLabel()

        Public Sub New()
            MyBase.New()
            Me.Name = "rectangularPrism"
        End Sub

        'Public Properties
        Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)


            If (valueSet Is Nothing) Then

                Throw New ArgumentNullException("valueSet")

            End If

            'get dimensions
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            Depth = valueSet.ShapeDepth


            'retrieve fractional values setting
            FractionalValues = valueSet.FractionalValues

            ' Each raw dimension is multiplied by this factor before rounding, e.g. Width 40 with
            ' an adjustment of 0.25 gives 10.
            Dim adjustment As Decimal = valueSet.ValuesAdjustment

            'set fraction values
            Dim wholeNumber1 As Integer = valueSet.Numerator1
            ' Numerators and denominators pass through to the labels unchanged; index 1, 2 and 3
            ' pair with width, height and depth in the SetValues calls below.
            Dim wholeNumber2 As Integer = valueSet.Numerator2 'numbers
            Dim wholeNumber3 As Integer = valueSet.Numerator3

            Dim denominator1 As Integer = valueSet.Denominator1
            Dim denominator2 As Integer = valueSet.Denominator2 'denominators
            Dim denominator3 As Integer = valueSet.Denominator3


            'do calculation
            Dim widthNumerator As Decimal = Width * adjustment
            Dim heightNumerator As Decimal = Height * adjustment
            Dim depthHumerator As Decimal = Depth * adjustment

            Dim widthCardinalValue As Decimal
            Dim heightCardinalValue As Decimal
            Dim depthCardinalValue As Decimal

            'this affects all custom shapes
            Select Case FractionalValues
                ' Both None and Common round to whole numbers; Convert.ToInt32 rounds half to
                ' even, so 10.5 becomes 10 and 11.5 becomes 12, and a product outside the Int32
                ' range throws OverflowException.
                Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Common
                    'whole numbers
                    widthCardinalValue = Convert.ToInt32(widthNumerator)
                    heightCardinalValue = Convert.ToInt32(heightNumerator)
                    depthCardinalValue = Convert.ToInt32(depthHumerator)
                ' Decimal.Round also rounds half to even, so 2.345 becomes 2.34; any other
                ' enumeration value leaves all three cardinal values at zero.
                Case VolumeFractionalEnumeration.Decimals
                    'decimals
                    widthCardinalValue = Decimal.Round(widthNumerator, 2)
                    heightCardinalValue = Decimal.Round(heightNumerator, 2)
                    depthCardinalValue = Decimal.Round(depthHumerator, 2)
            End Select

            'set values to fraction objects
            m_fractionWidth.SetValues(wholeNumber1, denominator1, widthCardinalValue)
            m_fractionHeight.SetValues(wholeNumber2, denominator2, heightCardinalValue)
            m_fractionDepth.SetValues(wholeNumber3, denominator3, depthCardinalValue)
        End Sub

        Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)

            ' One unit string is shared by all three dimension labels.
            Me.m_fractionWidth.Unit.Text = measurementUnit
            Me.m_fractionHeight.Unit.Text = measurementUnit
            Me.m_fractionDepth.Unit.Text = measurementUnit

        End Sub

        Overrides Function AcquireVolume() As Components.XFractionLabel

            Dim resVolWholeNumber As Integer
            Dim resVolDenominator As Integer
            Dim resVolCardinalValue As Decimal

            ' The labels are read back as text, so text that cannot convert to Decimal throws
            ' InvalidCastException here rather than in SetValues.
            Select Case Me.FractionalValues

                ' In these modes only the cardinal value is filled, e.g. 2 × 3 × 4 gives 24, and
                ' the whole-number and denominator parts passed to the result stay 0.
                Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Decimals

                    resVolCardinalValue = CType(m_fractionWidth.CardinalNumber.Text, Decimal) * CType(m_fractionHeight.CardinalNumber.Text, Decimal) * CType(m_fractionDepth.CardinalNumber.Text, Decimal)

                ' Common mode rebuilds each label as a Fraction and multiplies the three, so the
                ' result keeps its fractional part instead of being rounded.
                Case VolumeFractionalEnumeration.Common

                    Dim tmpFractionWidth As New Fractions.Fraction(Me.m_fractionWidth)
                    Dim tmpFractionHeight As New Fractions.Fraction(Me.m_fractionHeight)
                    Dim tmpFractionDepth As New Fractions.Fraction(Me.m_fractionDepth)
                    Dim resultVolume As Fractions.Fraction = tmpFractionWidth * tmpFractionHeight * tmpFractionDepth

                    resultVolume.Normalize(True)

                    ' The fraction's Numerator goes into the label's first argument, the same slot
                    ' SetValues fills with Numerator1.
                    resVolWholeNumber = resultVolume.Numerator
                    resVolDenominator = resultVolume.Denominator
                    resVolCardinalValue = resultVolume.CardinalNumber

            End Select

            ' A fresh label is returned and none of the shape's own labels is touched; it has not
            ' been through Update, so callers apply their own formatting.
            Dim ResultVolume1 As New Components.XFractionLabel()
            ResultVolume1.SetValues(resVolWholeNumber, resVolDenominator, resVolCardinalValue)

            Return ResultVolume1

        End Function

        Overrides Function AcquireSurfaceArea() As Components.XFractionLabel

            Dim resVolWholeNumber As Integer
            Dim resVolDenominator As Integer
            Dim resVolCardinalValue As Decimal

            ' Surface area is 2(wh + wd + hd); for 2, 3 and 4 that is 12 + 16 + 24 = 52.
            Select Case Me.FractionalValues

                Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Decimals

                    resVolCardinalValue = CDec(m_fractionWidth.CardinalNumber.Text) * CDec(m_fractionHeight.CardinalNumber.Text) * 2
                    resVolCardinalValue += CDec(m_fractionWidth.CardinalNumber.Text) * CDec(m_fractionDepth.CardinalNumber.Text) * 2
                    resVolCardinalValue += CDec(m_fractionHeight.CardinalNumber.Text) * CDec(m_fractionDepth.CardinalNumber.Text) * 2

                Case VolumeFractionalEnumeration.Common

                    Dim tmpFractionWidth As New Fractions.Fraction(Me.m_fractionWidth)
                    Dim tmpFractionHeight As New Fractions.Fraction(Me.m_fractionHeight)
                    Dim tmpFractionDepth As New Fractions.Fraction(Me.m_fractionDepth)
                    ' tmpFraction2 is the doubling factor applied to each pair of opposite faces.
                    Dim tmpFraction2 As New Fractions.Fraction(0, 0, 2)

                    Dim resultVolume As Fractions.Fraction = tmpFractionWidth * tmpFractionHeight * tmpFraction2
                    ' The running sum is normalized after each added face pair, before the next
                    ' term is added.
                    resultVolume.Normalize(True)

                    resultVolume = resultVolume + tmpFractionWidth * tmpFractionDepth * tmpFraction2
                    resultVolume.Normalize(True)


                    resultVolume = resultVolume + tmpFractionHeight * tmpFractionDepth * tmpFraction2
                    resultVolume.Normalize(True)

                    resVolWholeNumber = resultVolume.Numerator
                    resVolDenominator = resultVolume.Denominator
                    resVolCardinalValue = resultVolume.CardinalNumber

            End Select

            Dim ResultVolume1 As New Components.XFractionLabel()
            ResultVolume1.SetValues(resVolWholeNumber, resVolDenominator, resVolCardinalValue)

            Return ResultVolume1

        End Function

        'refresh the current format settings for fractional/whole spacing, color and fonts.
        Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            ' The shape keeps the line and fill colors, and the labels receive the fonts and key
            ' color so they can be measured again.
            Me.LineColor = lineColor
            Me.Color = color
            m_fractionWidth.Update(font, reducedFont, color, keyColor)
            m_fractionHeight.Update(font, reducedFont, color, keyColor)
            m_fractionDepth.Update(font, reducedFont, color, keyColor)
        End Sub

        'description: This function will calculate the following properties, which can be used for refresh and printing.
        'outerWidth, outerHeight
        Public Overrides Sub CalculateDimensions()

            ' Labels are measured before the shape's outer bounds are computed, because
            ' SetLocationLeft and SetLocationTop use the label Width and Height.
            Me.m_fractionWidth.CalculateDimensions()
            Me.m_fractionHeight.CalculateDimensions()
            Me.m_fractionDepth.CalculateDimensions()
            Me.CalculateWidth()
            Me.CalculateHeight()

        End Sub

        Private Sub CalculateWidth()

            ' The footprint reserves a full Depth to the right of the front face, e.g. Width 100
            ' and Depth 40 give 140.
            OuterWidth = Width + Depth

        End Sub

        Private Sub CalculateHeight()

            ' Half the depth is added for the receding top face, plus a 10-unit margin; Height 80
            ' and Depth 40 give 110.
            OuterHeight = Height + CInt(Depth / 2) + 10

        End Sub



        'description: modify coordinates and left/top of fraction labels
        Overrides Sub SetLocationLeft(ByVal left As Integer)
            ' The height label sits left of the front face, and its Height is subtracted because
            ' Draw turns it 270°; the width label is centered on the front face, and the depth
            ' label goes past the right edge by a quarter of the depth.
            Me.Left = left
            m_fractionHeight.SetHorizontalLeft(left - m_fractionHeight.Width \ 2 - m_fractionHeight.Height \ 2)
            m_fractionWidth.SetHorizontalLeft(left + Me.Width \ 2 - m_fractionWidth.Width \ 2)
            m_fractionDepth.SetHorizontalLeft(left + Me.Width + Me.Depth \ 4 - m_fractionDepth.Width \ 2 + m_fractionDepth.Height \ 2 + 3)
        End Sub

        Overrides Sub SetLocationTop(ByVal top As Integer)
            ' The front face is pushed down by half the depth so the back face, drawn at Top minus
            ' Depth\2, starts at the requested top; the depth label is measured from the unshifted
            ' top.
            Me.Top = top + CInt(Me.Depth / 2)
            Me.m_fractionHeight.SetLocationTop(Me.Top + Me.Height \ 2 - m_fractionHeight.Height \ 2)
            Me.m_fractionWidth.SetLocationTop(Me.Top + Me.Height - m_fractionWidth.Height)
            Me.m_fractionDepth.SetLocationTop(top + Me.Depth \ 4 + Me.Height - m_fractionDepth.Height \ 2 + 3)
        End Sub

        Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' The shape and all three labels move by the same amount, so their relative layout is
            ' kept.
            Me.Left = Me.Left + leftAdjustment
            Me.m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            Me.m_fractionWidth.AdjustLocationLeft(leftAdjustment)
            Me.m_fractionDepth.AdjustLocationLeft(leftAdjustment)
        End Sub

        Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top = Me.Top + topAdjustment
            Me.m_fractionHeight.AdjustLocationTop(topAdjustment)
            Me.m_fractionWidth.AdjustLocationTop(topAdjustment)
            Me.m_fractionDepth.AdjustLocationTop(topAdjustment)
        End Sub

        Overrides Sub SetColor(ByVal color As Color)
            ' The color goes to the shape and to each label, so the outline and the text stay the
            ' same color.
            Me.Color = color
            Me.m_fractionHeight.SetColor(color)
            Me.m_fractionWidth.SetColor(color)
            Me.m_fractionDepth.SetColor(color)
        End Sub


        'description: draws the outline of the rectangle
        'parameters:
        '   Graphics. offsetLeft, offsetTop, scale: the object uses these parameters to determine how much to move when drawing, so that it appears where it's supposed to in the box
        Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            If (myGraphics Is Nothing) Then

                Throw New ArgumentNullException("graphics")

            End If

            If (myStringFormat Is Nothing) Then

                Throw New ArgumentNullException("stringFormat")

            End If

            'declarations
            Dim myPen As New Pen(LineColor, 1 * zoom) 'the pen used to draw the outline

            ' {2, 3} draws 2-unit dashes with 3-unit gaps for hidden edges, and {1} is a solid
            ' line.
            Dim DoubleDash As Single() = {2, 3}
            Dim regularLine As Single() = {1}

            ' Values are zoomed first and the offsets subtracted afterwards, e.g. Left 50, zoom 2
            ' and offsetLeft 20 give 80.
            Dim shapeLeft As Single = Left * zoom - offsetLeft
            Dim shapeTop As Single = Top * zoom - offsetTop
            Dim shapeWidth As Single = Width * zoom
            Dim shapeHeight As Single = Height * zoom
            ' The oblique shift is half the depth, truncated by integer division before zoom, so
            ' Depth 41 becomes 20 × zoom.
            Dim shapeDepth As Single = (Depth \ 2) * zoom

            'Step1: draw rectangle first
            'rectangle
            myGraphics.DrawRectangle(myPen, shapeLeft, shapeTop, shapeWidth, shapeHeight)

            'Cross lines - Horizontal Projection
            'line 1
            Dim startPointX As Single = shapeLeft + shapeDepth
            Dim endPointX As Single = shapeLeft + shapeDepth + shapeWidth
            Dim startPointY As Single = shapeTop - shapeDepth
            Dim endPointY As Single = shapeTop - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            'line 2
            startPointX = shapeLeft + shapeDepth + shapeWidth
            endPointX = shapeLeft + shapeDepth + shapeWidth
            startPointY = shapeTop - shapeDepth
            endPointY = shapeTop + shapeHeight - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            'line 3
            myPen.DashPattern = DoubleDash

            startPointX = shapeLeft + shapeDepth
            endPointX = shapeLeft + shapeDepth + shapeWidth
            startPointY = shapeTop + shapeHeight - shapeDepth
            endPointY = shapeTop + shapeHeight - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            myPen.DashPattern = regularLine

            'Cross lines - Vertical Projection
            'line 1
            myPen.DashPattern = DoubleDash

            startPointX = shapeLeft + shapeDepth
            endPointX = shapeLeft + shapeDepth
            startPointY = shapeTop - shapeDepth
            endPointY = shapeTop + shapeHeight - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            myPen.DashPattern = regularLine

            'line 2
            startPointX = shapeLeft
            endPointX = shapeLeft + shapeDepth
            startPointY = shapeTop
            endPointY = shapeTop - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            'line 3
            startPointX = shapeLeft + shapeWidth
            endPointX = shapeLeft + shapeWidth + shapeDepth
            startPointY = shapeTop
            endPointY = shapeTop - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            'line 4
            startPointX = shapeLeft + shapeWidth
            endPointX = shapeLeft + shapeWidth + shapeDepth
            startPointY = shapeTop + shapeHeight
            endPointY = shapeTop + shapeHeight - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            'line 5
            myPen.DashPattern = DoubleDash

            startPointX = shapeLeft
            endPointX = shapeLeft + shapeDepth
            startPointY = shapeTop + shapeHeight
            endPointY = shapeTop + shapeHeight - shapeDepth
            myGraphics.DrawLine(myPen, startPointX, startPointY, endPointX, endPointY)

            myPen.DashPattern = regularLine

            'Step2: Draw text
            Dim resetObject As Drawing2D.GraphicsState
            Dim matrix As Drawing2D.Matrix
            Dim originX As Single
            Dim originY As Single
            Dim transformationOrigin As PointF

            ' Assigning Graphics.Transform below replaces the whole transform, so on a printer the
            ' existing page offset is carried into the new matrix and the offsets are folded in
            ' there; the labels are then drawn with zero offsets. On screen the matrix starts with
            ' only the offsets as its translation.
            If toPrinter Then
                originX = myGraphics.Transform.OffsetX - offsetLeft
                originY = myGraphics.Transform.OffsetY - offsetTop
            Else
                originX = -offsetLeft
                originY = -offsetTop
            End If

            'height
            resetObject = myGraphics.Save
            ' The translation is applied first and the rotation is taken about the label's zoomed
            ' center, so the label turns in place and is then drawn with zero offsets.
            matrix = New Drawing2D.Matrix()
            matrix.Translate(originX, originY)
            Dim originXTemp As Single = (m_fractionHeight.Left + CSng(m_fractionHeight.Width / 2)) * zoom
            Dim originYTemp As Single = (m_fractionHeight.Top + CSng(m_fractionHeight.Height / 2)) * zoom
            transformationOrigin = New PointF(originXTemp, originYTemp)

            ' At 270° the height label reads upward along the left edge of the front face.
            matrix.RotateAt(270, transformationOrigin)
            myGraphics.Transform = matrix
            m_fractionHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            ' The state is restored so the rotation does not carry over to the depth label or to
            ' later drawing.
            myGraphics.Restore(resetObject)

            'depth
            resetObject = myGraphics.Save
            matrix = New Drawing2D.Matrix()
            matrix.Translate(originX, originY)
            originXTemp = (m_fractionDepth.Left + CSng(m_fractionDepth.Width / 2)) * zoom
            originYTemp = (m_fractionDepth.Top + CSng(m_fractionDepth.Height / 2)) * zoom
            transformationOrigin = New PointF(originXTemp, originYTemp)
            ' At 315° the depth label tilts along the receding diagonal edges.
            matrix.RotateAt(315, transformationOrigin)
            myGraphics.Transform = matrix
            m_fractionDepth.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            myGraphics.Restore(resetObject)

            'width
            m_fractionWidth.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'clean up
            myPen.Dispose()

        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies only the label references, so each label is replaced with its
            ' own clone to keep the copy separate from this shape.
            Dim newRect As RectangularPrism = CType(Me.MemberwiseClone(), RectangularPrism)
            'implement deep clone

            newRect.m_fractionHeight = CType(newRect.m_fractionHeight.Clone(), Components.XFractionLabel)
            newRect.m_fractionWidth = CType(newRect.m_fractionWidth.Clone(), Components.XFractionLabel)
            newRect.m_fractionDepth = CType(newRect.m_fractionDepth.Clone(), Components.XFractionLabel)

            Return newRect

        End Function

    End Class

End Namespace
