' Models a cylinder as a solid whose Width is the diameter and Height the height, each shown
' through a fraction label for its measurement. SetValues scales the shape size into the two
' labels, and AcquireVolume and AcquireSurfaceArea read those labels back to build a new result
' label. The layout calls position the body and its labels, and CalculateHeight and SetLocationTop
' leave room for the end ellipses. Draw renders the outline with the height label rotated upright,
' so the labels' positions must be set before drawing.
Imports ZallaLor.MathResourceStudio6.Components

Namespace Geometry
    Public Class Cylinder : Inherits SolidObject
        ''' <summary>
        ''' Shows the diameter; it is centred under the body and drawn unrotated.
        ''' </summary>
        Private m_fractionDiameter As New XFractionLabel
        ''' <summary>
        ''' Shows the height; it is drawn rotated 270 degrees beside the left side.
        ''' </summary>
        Private m_fractionHeight As New XFractionLabel

        Public Sub New()
            Me.Name = "cylinder"
        End Sub

        ''' <summary>
        ''' The numerators and denominators pass straight from the value set to the labels. Only the
        ''' cardinal values come from the shape size times ValuesAdjustment.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If

            Me.Width = valueSet.ShapeWidth
            Me.Height = valueSet.ShapeHeight
            Me.Depth = valueSet.ShapeDepth
            Me.FractionalValues = valueSet.FractionalValues

            Dim valueAdjustment As Decimal = valueSet.ValuesAdjustment
            Dim diameter As Integer = valueSet.Numerator1
            Dim height As Integer = valueSet.Numerator2
            Dim diameterDenominator As Integer = valueSet.Denominator1
            Dim heightDenominator As Integer = valueSet.Denominator2
            Dim diameterCardinal As Decimal = Me.Width * valueAdjustment
            Dim heightCardinal As Decimal = Me.Height * valueAdjustment

            Dim currentDiameter As Decimal
            Dim currentHeight As Decimal

            ' For None and Common the scaled size is converted to Integer, which rounds to the
            ' nearest even on a tie: a Width of 5 with an adjustment of 0.5 gives 2.5 and then 2,
            ' and 7 gives 3.5 and then 4. Decimals keeps the fraction. Any other enumeration value
            ' leaves both cardinals at zero.
            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None
                    currentDiameter = CType(diameterCardinal, Integer)
                    currentHeight = CType(heightCardinal, Integer)
                Case VolumeFractionalEnumeration.Decimals
                    currentDiameter = diameterCardinal
                    currentHeight = heightCardinal
                Case VolumeFractionalEnumeration.Common
                    currentDiameter = CType(diameterCardinal, Integer)
                    currentHeight = CType(heightCardinal, Integer)
            End Select

            m_fractionDiameter.SetValues(diameter, diameterDenominator, currentDiameter)
            m_fractionHeight.SetValues(height, heightDenominator, currentHeight)
        End Sub

        ''' <summary>
        ''' Writes the same unit text into both labels, so diameter and height always share a unit.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            m_fractionDiameter.Unit.Text = measurementUnit
            m_fractionHeight.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' The inputs are parsed back from the labels' cardinal text, not from Width or Height.
        ''' Text that does not convert to Single makes CType throw InvalidCastException.
        ''' </summary>
        Public Overrides Function AcquireVolume() As XFractionLabel
            Dim finalNumerator As Integer
            Dim finalDenominator As Integer
            Dim finalCardinal As Decimal

            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None, VolumeFractionalEnumeration.Decimals
                    ' Half of the diameter gives the radius. For example, diameter "4" and height
                    ' "10" give pi times 2 squared times 10, which is 125.663..., rounded to
                    ' 125.66.
                    Dim diameter As Single = CType(Me.m_fractionDiameter.CardinalNumber.Text, Single) / 2
                    Dim height As Single = CType(Me.m_fractionHeight.CardinalNumber.Text, Single)
                    Dim pi As Single = 3.1415927F
                    Dim factor As Integer = 2

                    ' In this branch the numerator and denominator keep their default of zero, so
                    ' only the cardinal carries the result.
                    finalCardinal = Decimal.Round(CType(pi * diameter ^ 2 * height, Decimal), 2)
                Case VolumeFractionalEnumeration.Common
                    ' The fractions are built from the labels, and the arithmetic is still done in
                    ' Single. The rounded result is then turned back into a normalized fraction
                    ' that supplies the numerator, denominator and cardinal.
                    Dim diameter As New Fractions.Fraction(Me.m_fractionDiameter)
                    Dim height As New Fractions.Fraction(Me.m_fractionHeight)
                    Dim pi As Single = 3.1415927F
                    Dim currentDiameter As Single = CType(diameter.ToDecimal / 2, Single)
                    Dim currentHeight As Single = CType(height.ToDecimal, Single)
                    Dim partialFinal As Decimal = Decimal.Round(CType(pi * currentDiameter ^ 2 * currentHeight, Decimal), 2)
                    Dim volume As New Fractions.Fraction(partialFinal, False)
                    volume.Normalize(True)

                    finalNumerator = volume.Numerator
                    finalDenominator = volume.Denominator
                    finalCardinal = CType(volume.CardinalNumber, Decimal)
            End Select

            Dim finalVolume As New XFractionLabel
            finalVolume.SetValues(finalNumerator, finalDenominator, finalCardinal)

            Return finalVolume
        End Function

        Public Overrides Function AcquireSurfaceArea() As XFractionLabel
            Dim finalNumerator As Integer
            Dim finalDenominator As Integer
            Dim finalCardinal As Decimal

            ' Uses the same radius reading as AcquireVolume, taking the side area 2*pi*r*h plus
            ' the two ends 2*pi*r^2.
            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None

                    Dim diameter As Single = CType(Me.m_fractionDiameter.CardinalNumber.Text, Single) / 2
                    Dim height As Single = CType(Me.m_fractionHeight.CardinalNumber.Text, Single)
                    Dim pi As Single = 3.1415927F

                    ' Each term is converted to Decimal on its own, then the sum is rounded to
                    ' Integer. Diameter 4 and height 10 give 125.66... + 25.13... = 150.79...,
                    ' which becomes 151.
                    finalCardinal = CType(CType(2 * pi * diameter * height, Decimal) + CType(2 * pi * diameter ^ 2, Decimal), Integer)
                Case VolumeFractionalEnumeration.Decimals
                    Dim diameter As Single = CType(Me.m_fractionDiameter.CardinalNumber.Text, Single) / 2
                    Dim height As Single = CType(Me.m_fractionHeight.CardinalNumber.Text, Single)
                    Dim pi As Single = 3.1415927F

                    ' The same inputs give 150.80 here, rounded to two places instead of to a
                    ' whole number.
                    finalCardinal = Decimal.Round(CType(2 * pi * diameter * height, Decimal) + CType(2 * pi * diameter ^ 2, Decimal), 2)
                Case VolumeFractionalEnumeration.Common
                    Dim diameter As New Fractions.Fraction(Me.m_fractionDiameter)
                    Dim height As New Fractions.Fraction(Me.m_fractionHeight)
                    Dim factor As New Fractions.Fraction(0, 0, 2)
                    Dim pi As Single = 3.1415927F
                    Dim currentDiameter As Single = CType(diameter.ToDecimal / 2, Single)
                    Dim currentHeight As Single = CType(height.ToDecimal, Single)
                    Dim partialFinal As Decimal = Decimal.Round(CType(2 * pi * currentDiameter * currentHeight, Decimal) _
                                                                + CType(2 * pi * currentDiameter ^ 2, Decimal), 2)
                    ' Like the volume branch, the two-decimal result becomes a normalized fraction
                    ' for the returned label.
                    Dim area As New Fractions.Fraction(partialFinal, False)
                    area.Normalize(True)

                    finalNumerator = area.Numerator
                    finalDenominator = area.Denominator
                    finalCardinal = CType(area.CardinalNumber, Decimal)
            End Select

            Dim finalSurfaceArea As New XFractionLabel
            finalSurfaceArea.SetValues(finalNumerator, finalDenominator, finalCardinal)

            Return finalSurfaceArea
        End Function

        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, color As Color, _
                                                    ByVal keyColor As Color, ByVal lineColor As Color)
            ' The line colour is used only for the outline pen in Draw. The text colours go to the
            ' labels.
            Me.LineColor = lineColor
            Me.Color = color

            Me.m_fractionDiameter.Update(font, reducedFont, color, keyColor)
            Me.m_fractionHeight.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The labels are measured before the body so that positioning later reads up-to-date label
        ''' sizes.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            Me.m_fractionDiameter.CalculateDimensions()
            Me.m_fractionHeight.CalculateDimensions()
            CalculateWidth()
            CalculateHeight()
        End Sub

        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            ' Each end ellipse is Width/4 tall and straddles its edge, so half of it, Width/8,
            ' sticks out above the top and half below the bottom. That gives Width/4 beyond
            ' Height, plus 10 pixels of margin: a Width of 80 adds 30.
            OuterHeight = Height + CInt(Width / 4) + 10
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            ' The height label is rotated about its centre, so its horizontal extent on screen is
            ' its Height. Placing the centre at left minus Height/2 puts the rotated label's right
            ' edge on the body's left side.
            Me.m_fractionHeight.SetHorizontalLeft(left - Me.m_fractionHeight.Width \ 2 - Me.m_fractionHeight.Height \ 2)
            ' Centres the diameter label horizontally under the body.
            Me.m_fractionDiameter.SetHorizontalLeft(left + Me.Width \ 2 - Me.m_fractionDiameter.Width \ 2)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            ' Moves the body down by Width/8 so the top ellipse, which Draw places Width/8 above
            ' Top, stays inside the space CalculateHeight reserved.
            Me.Top = top + Width \ 8

            ' Centres the height label vertically on the body. The diameter label sits with its
            ' bottom on the bottom line.
            Me.m_fractionHeight.SetLocationTop(Me.Top + Me.Height \ 2 - Me.m_fractionHeight.Height \ 2)
            Me.m_fractionDiameter.SetLocationTop(Me.Top + Me.Height - Me.m_fractionDiameter.Height)
        End Sub

        ''' <summary>
        ''' Shifts the body and both labels by the same amount, keeping their relative layout
        ''' without recomputing positions.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment

            Me.m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            Me.m_fractionDiameter.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment

            Me.m_fractionHeight.AdjustLocationTop(topAdjustment)
            Me.m_fractionDiameter.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)
            Me.Color = color
            Me.m_fractionHeight.SetColor(color)
            Me.m_fractionDiameter.SetColor(color)
        End Sub

        Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)
            If myGraphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            ' Every coordinate is scaled by zoom and shifted by the scroll offsets, and the pen
            ' width scales with zoom too.
            Dim myPen As New Pen(Me.LineColor, 1 * zoom)

            Dim x1, x2, y1, y2 As Single
            Dim currentLeft As Single = (Me.Left * zoom) - offsetLeft
            Dim currentTop As Single = (Me.Top * zoom) - offsetTop
            Dim currentWidth As Single = Me.Width * zoom
            Dim currentHeight As Single = Me.Height * zoom

            Dim dashPattern2() As Single = {4.0F, 3.0F}
            Dim dashPattern1() As Single = {1.0F}

            'Draw Left Side
            x1 = currentLeft
            x2 = currentLeft
            y1 = currentTop
            y2 = currentTop + currentHeight
            myGraphics.DrawLine(myPen, x1, y1, x2, y2)

            'Draw Right Side
            x1 = currentLeft + currentWidth
            x2 = currentLeft + currentWidth
            y1 = currentTop
            y2 = currentTop + currentHeight
            myGraphics.DrawLine(myPen, x1, y1, x2, y2)

            'Draw Bottom
            myPen.DashPattern = dashPattern2
            x1 = currentLeft
            x2 = currentLeft + currentWidth
            y1 = currentTop + currentHeight
            y2 = currentTop + currentHeight
            myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.DashPattern = dashPattern1

            'Draw Top Base Ellipse 
            Dim ellipseBase As New RectangleF(currentLeft, currentTop - currentWidth / 8, currentWidth, currentWidth / 4)
            myGraphics.DrawEllipse(myPen, ellipseBase)

            'Draw Bottom Base Ellipse
            Dim ellipseBaseB As New RectangleF(currentLeft, currentTop + currentHeight - currentWidth / 8, currentWidth, currentWidth / 4)
            ' In GDI+ angles run clockwise with y pointing down, so 0 to 180 degrees draws the
            ' lower, front half of the bottom ellipse as a solid arc.
            myGraphics.DrawArc(myPen, ellipseBaseB, 0, 180)

            'Draw Bottom Hidden Base Ellipse
            dashPattern2 = {1.0F, 2.0F}
            myPen.DashPattern = dashPattern2
            ' The upper, back half of the bottom ellipse is dotted to show it is hidden. It is
            ' inset 2 pixels on each side.
            Dim ellipseBaseBHidden As New RectangleF(currentLeft + 2, currentTop + currentHeight - currentWidth / 8, currentWidth - 4, currentWidth / 4)
            myGraphics.DrawArc(myPen, ellipseBaseBHidden, 180, 180)
            myPen.DashPattern = dashPattern1

            'Draw height
            Dim offsetLeftB As Single
            Dim offsetTopB As Single

            If toPrinter Then
                ' Assigning Transform further down replaces the page offset a printer graphics
                ' already carries, so that offset, less the scroll offset, is folded into the
                ' rotation matrix. On screen only the offsets are folded in.
                offsetLeftB = myGraphics.Transform.OffsetX - offsetLeft
                offsetTopB = myGraphics.Transform.OffsetY - offsetTop
            Else
                offsetLeftB = -offsetLeft
                offsetTopB = -offsetTop
            End If

            Dim gs As Drawing.Drawing2D.GraphicsState
            ' Saves the graphics state so the rotation applies only to the height label and is
            ' undone before the diameter label is drawn.
            gs = myGraphics.Save()

            Dim rotationMatrix As New System.Drawing.Drawing2D.Matrix()
            rotationMatrix.Translate(offsetLeftB, offsetTopB)

            ' The rotation centre is the height label's centre in zoomed coordinates without
            ' scroll. The matrix's translation then applies the offsets after rotating.
            Dim centerX As Single = (Me.m_fractionHeight.Left + (Me.m_fractionHeight.Width / 2)) * zoom
            Dim centerY As Single = (Me.m_fractionHeight.Top + (Me.m_fractionHeight.Height / 2)) * zoom

            rotationMatrix.RotateAt(270.0F, New PointF(centerX, centerY))
            myGraphics.Transform = rotationMatrix

            ' Zero offsets are passed because the offsets are already folded into the transform.
            Me.m_fractionHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)

            myGraphics.Restore(gs)

            'Draw Diameter
            Me.m_fractionDiameter.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            myPen.Dispose()
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the label references, so both labels are cloned again to keep
            ' the copy from sharing them with the original.
            Dim clonedCylinder As Cylinder = CType(Me.MemberwiseClone, Cylinder)
            clonedCylinder.m_fractionDiameter = CType(Me.m_fractionDiameter.Clone, XFractionLabel)
            clonedCylinder.m_fractionHeight = CType(Me.m_fractionHeight.Clone, XFractionLabel)
            Return clonedCylinder
        End Function
    End Class
End Namespace
