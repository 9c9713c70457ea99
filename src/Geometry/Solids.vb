' Models two solids, a sphere and a cone, that each draw themselves and keep dimension labels
' whose text holds the measured values. SetValues fills those labels from a VolumeValueSet: it
' scales the drawn width and height by an adjustment ratio and rounds them according to the
' fractional mode. AcquireVolume and AcquireSurfaceArea later parse the same label text back, so
' SetValues has to run before either of them. Layout runs in order: CalculateDimensions measures
' the labels, then SetLocationLeft and SetLocationTop place each label relative to the outline
' using those sizes. After that, the Adjust methods move the shape and its labels together, and
' Draw renders everything with GDI+ at a given zoom and scroll offset.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry

#Region " Sphere "

    ''' <summary>
    ''' Sphere shaped object.
    ''' </summary>
    Public Class Sphere : Inherits SolidObject

#Region " Fields "

        ''' <summary>
        ''' Holds the diameter shown on the drawing. Its CardinalNumber, Numerator and Denominator
        ''' text is what the volume and area methods read, so that text has to parse as numbers.
        ''' </summary>
        Private m_fractionDiameter As New XFractionLabel

#End Region

#Region " Constructors "

        Public Sub New()
            Name = "sphere"
        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Populates values from a volume setup object.
        ''' </summary>
        ''' <param name="valueSet">The volume setup object to use.</param>
        Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

            ' Width is the drawn size in layout units, and the labelled diameter is this width
            ' times the ratio, so one value drives both the picture and the numbers.
            Me.Width = valueSet.ShapeWidth
            Me.FractionalValues = valueSet.FractionalValues

            Dim ratio As Decimal = valueSet.ValuesAdjustment
            Dim n1 As Integer = valueSet.Numerator1
            Dim d1 As Integer = valueSet.Denominator1

            Dim width As Decimal = Me.Width * ratio
            Dim wholeWidth As Decimal

            ' None and Common round with Convert.ToInt32, which goes to the nearest integer with
            ' ties to even: width 100 at ratio 0.125 gives 12.5 and then 12, while Decimals keeps
            ' 12.5. In Common the fractional part comes only from Numerator1 and Denominator1.
            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None
                    wholeWidth = Convert.ToInt32(width)

                Case VolumeFractionalEnumeration.Decimals
                    wholeWidth = width

                Case VolumeFractionalEnumeration.Common
                    wholeWidth = Convert.ToInt32(width)

            End Select

            ' The label takes numerator, denominator and whole part; n1 and d1 are passed in every
            ' mode, not only in Common.
            m_fractionDiameter.SetValues(n1, d1, wholeWidth)
        End Sub

        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            m_fractionDiameter.Unit.Text = measurementUnit
        End Sub

        Public Overrides Function AcquireVolume() As XFractionLabel
            Dim volumeN As Integer
            Dim volumeD As Integer
            Dim volumeW As Decimal

            ' Volume is 4/3·π·r³.
            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None
                    ' Only the whole-number text is read, so a fraction in the label does not
                    ' count here. Diameter 10 gives radius 5 and 4/3·π·125 ≈ 523.6, which
                    ' Convert.ToInt32 turns into 524.
                    Dim primary As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    ' Math.PI is narrowed to Single, so results carry Single precision before CDec
                    ' converts them.
                    Dim secondary As Single = [Math].PI
                    Dim result As Decimal = CDec(4 / 3 * secondary * primary ^ 3)

                    volumeW = Convert.ToInt32(result)

                Case VolumeFractionalEnumeration.Decimals
                    Dim primary As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim secondary As Single = [Math].PI
                    Dim result As Decimal = CDec(4 / 3 * secondary * primary ^ 3)

                    ' Keeps two places, so the same diameter of 10 gives 523.60.
                    volumeW = Decimal.Round(result, 2)

                Case VolumeFractionalEnumeration.Common

                    ' Reads whole, numerator and denominator text separately and builds a
                    ' Fraction, so the fractional part of the diameter is included.
                    Dim wholeNumber As Integer = CInt(m_fractionDiameter.CardinalNumber.Text)
                    Dim n1 As Integer = CInt(m_fractionDiameter.Numerator.Text)
                    Dim d1 As Integer = CInt(m_fractionDiameter.Denominator.Text)
                    Dim diameterFraction As New Fraction(n1, d1, wholeNumber)
                    Dim radius As Single = diameterFraction.ToDecimal / 2
                    Dim secondary As Single = [Math].PI
                    ' The result is rounded to two places before being turned back into a
                    ' fraction, so the fraction is built from at most two decimal digits.
                    Dim result As Decimal = Decimal.Round(CDec(4 / 3 * secondary * radius ^ 3), 2)
                    Dim resultFraction As New Fraction(result, False)
                    resultFraction.Normalize(True)

                    ' Numerator and denominator get values only in this branch; in None and
                    ' Decimals they stay 0, and the returned label gets 0 and 0 beside the whole
                    ' part.
                    volumeN = CInt(resultFraction.Numerator)
                    volumeD = CInt(resultFraction.Denominator)
                    volumeW = CInt(resultFraction.CardinalNumber)

            End Select

            ' Each call builds a fresh label, which is not tied to this shape's fonts, colour or
            ' position.
            Dim volumeLabel As New XFractionLabel
            volumeLabel.SetValues(volumeN, volumeD, volumeW)

            Return volumeLabel
        End Function

        Public Overrides Function AcquireSurfaceArea() As XFractionLabel
            Dim volumeN As Integer
            Dim volumeD As Integer
            Dim volumeW As Decimal

            'SA sph = ( 4pir2 )


            Select Case Me.FractionalValues
                ' Surface area is 4·π·r², using the same three modes as AcquireVolume. Diameter 10
                ' gives 4·π·25 ≈ 314.16, which becomes 314 in None and 314.16 in Decimals.
                Case VolumeFractionalEnumeration.None
                    Dim primary As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim secondary As Single = [Math].PI
                    Dim result As Decimal = CDec(4 * secondary * primary ^ 2)

                    volumeW = Convert.ToInt32(result)

                Case VolumeFractionalEnumeration.Decimals
                    Dim primary As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim secondary As Single = [Math].PI
                    Dim result As Decimal = CDec(4 * secondary * primary ^ 2)

                    volumeW = Decimal.Round(result, 2)
                Case VolumeFractionalEnumeration.Common

                    ' Builds the Fraction straight from the label instead of parsing its text
                    ' parts one by one as AcquireVolume does.
                    Dim diameterFraction As New Fraction(m_fractionDiameter)
                    Dim radius As Single = diameterFraction.ToDecimal / 2

                    Dim secondary As Single = [Math].PI
                    Dim result As Decimal = Decimal.Round(CDec(4 * secondary * radius ^ 2), 2)
                    Dim resultFraction As New Fraction(result, False)
                    resultFraction.Normalize(True)

                    volumeN = CInt(resultFraction.Numerator)
                    volumeD = CInt(resultFraction.Denominator)
                    volumeW = CInt(resultFraction.CardinalNumber)

            End Select

            Dim volumeLabel As New XFractionLabel
            volumeLabel.SetValues(volumeN, volumeD, volumeW)

            Return volumeLabel
        End Function

        ''' <summary>
        ''' Draw uses LineColor for the outline pen, while the fonts and colours go to the label,
        ''' which formats its own text.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            Me.LineColor = lineColor
            Me.Color = color
            m_fractionDiameter.Update(font, reducedFont, color, keyColor)
        End Sub

#End Region

#Region " Protected Overrides Methods "

        ''' <summary>
        ''' The label is measured first because SetLocationLeft and SetLocationTop centre it by its
        ''' Width and Height, so this must run before positioning.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            m_fractionDiameter.CalculateDimensions()

            CalculateWidth()
            CalculateHeight()
        End Sub

#End Region

#Region " Private Methods "

        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            ' The outer box is the sphere's Width-tall circle plus 10 units below it.
            OuterHeight = Me.Width + 10 'argh for good measure
        End Sub

#End Region

#Region " Public Overrides Methods "

        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            ' Centres the label horizontally using integer division. A sphere 100 wide at left 0
            ' with a label 30 wide puts the label at 35.
            m_fractionDiameter.SetHorizontalLeft(left + (Me.Width \ 2) - (m_fractionDiameter.Width \ 2))
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ' Sets the label so its bottom edge sits on the dashed diameter line at Top + Width\2.
            m_fractionDiameter.SetLocationTop(Me.Top + (Me.Width \ 2) - m_fractionDiameter.Height)
        End Sub

        ''' <summary>
        ''' Adjusts the left coordinate by a given amount.
        ''' </summary>
        ''' <param name="leftAdjustment">The value to add to Left property.</param>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Shape and label move by the same amount, so the label keeps the place
            ' SetLocationLeft gave it.
            Me.Left += leftAdjustment
            m_fractionDiameter.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Adjusts the top coordinate by a given amount.
        ''' </summary>
        ''' <param name="topAdjustment">The value to add to Top property.</param>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            m_fractionDiameter.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            m_fractionDiameter.SetColor(color)
        End Sub

        Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            ' Pen width scales with zoom, and GDI+ dash lengths are multiples of pen width, so the
            ' dashes scale as well.
            Dim myPen As New Pen(Me.LineColor, 1 * zoom)

            ' Model coordinates become device coordinates by multiplying by zoom and then
            ' subtracting the scroll offset, which is already in device units.
            Dim left As Single = Me.Left * zoom - offsetLeft
            Dim top As Single = Me.Top * zoom - offsetTop
            Dim width As Single = Me.Width * zoom
            Dim radius As Single = width / 2

            'draw hidden line that serves as place in which to put diameter
            Dim dashPattern() As Single = {4, 3}
            Dim normalDashPattern() As Single = {1}
            myPen.DashPattern = dashPattern

            ' The dashed line crosses the full width at mid-height, where SetLocationTop rests the
            ' diameter label.
            Dim xs1 As Single = left
            Dim ys1 As Single = top + radius
            Dim xs2 As Single = left + width
            Dim ys2 As Single = top + radius
            myGraphics.DrawLine(myPen, xs1, ys1, xs2, ys2)

            ' A one-element pattern of {1} draws a solid line.
            myPen.DashPattern = normalDashPattern

            'draw outter disk
            myGraphics.DrawEllipse(myPen, left, top, width, width)

            'draw equator - front
            myGraphics.DrawArc(myPen, left, top + radius - width / 8, width, width / 4, 0, 180)
            ' GDI+ measures angles clockwise from the positive x axis, so the 0 to 180 arc above
            ' is the lower, near half of the equator ellipse. That ellipse is width wide, width/4
            ' tall and centred on the diameter line; its upper, far half is drawn next, dotted.
            dashPattern = {1, 2}
            myPen.DashPattern = dashPattern

            'draw equator - side
            myGraphics.DrawArc(myPen, left, top + radius - width / 8, width, width / 4, 180, 180)

            myPen.DashPattern = normalDashPattern

            'draw fraction
            m_fractionDiameter.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'free resources
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies field references. Without replacing the label, the copy and the
        ''' original would share one label, and moving or recolouring one would change the other.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim shape As Sphere = DirectCast(MemberwiseClone(), Sphere)

            'clone fraction label
            shape.m_fractionDiameter = DirectCast(m_fractionDiameter.Clone(), XFractionLabel)

            Return shape
        End Function

#End Region
    End Class

#End Region

#Region " Cone "

    ''' <summary>
    ''' Cone shaped object.
    ''' </summary>
    Public Class Cone : Inherits SolidObject

#Region " Fields "

        ''' <summary>
        ''' Diameter label; its text drives both calculations, as in Sphere.
        ''' </summary>
        Private m_fractionDiameter As New XFractionLabel
        ''' <summary>
        ''' Height label, drawn rotated beside the cone's axis.
        ''' </summary>
        Private m_fractionHeight As New XFractionLabel

#End Region

#Region " Constructors "

        Public Sub New()
            Name = "cone"
        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Populates values from a volume setup object.
        ''' </summary>
        ''' <param name="valueSet">The volume setup object to use.</param>
        Public Overrides Sub SetValues(ByVal valueSet As VolumeValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

            Me.Width = valueSet.ShapeWidth
            Me.Height = valueSet.ShapeHeight
            Me.Depth = valueSet.ShapeDepth
            Me.FractionalValues = valueSet.FractionalValues

            Dim ratio As Decimal = valueSet.ValuesAdjustment

            Dim n1 As Integer = valueSet.Numerator1
            Dim n2 As Integer = valueSet.Numerator2
            Dim d1 As Integer = valueSet.Denominator1
            Dim d2 As Integer = valueSet.Denominator2

            ' Both dimensions scale by the same ratio and round as in Sphere. For example, width
            ' 81 at ratio 0.5 gives 40.5, which becomes 40 in None and Common because ties go to
            ' even.
            Dim width As Decimal = Me.Width * ratio
            Dim height As Decimal = Me.Height * ratio
            Dim lengthWhole As Decimal
            Dim heightWhole As Decimal

            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None
                    lengthWhole = Convert.ToInt32(width)
                    heightWhole = Convert.ToInt32(height)

                Case VolumeFractionalEnumeration.Decimals
                    lengthWhole = width
                    heightWhole = height

                Case VolumeFractionalEnumeration.Common
                    lengthWhole = Convert.ToInt32(width)
                    heightWhole = Convert.ToInt32(height)

            End Select

            ' The diameter label takes the first fraction pair and the height label the second.
            m_fractionDiameter.SetValues(n1, d1, lengthWhole)
            m_fractionHeight.SetValues(n2, d2, heightWhole)
        End Sub

        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            m_fractionDiameter.Unit.Text = measurementUnit
            m_fractionHeight.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' Volume is π·r²·h/3. Diameter 6 and height 4 give radius 3 and π·9·4/3 ≈ 37.70, which is
        ''' 38 in None and 37.70 in Decimals.
        ''' </summary>
        Public Overrides Function AcquireVolume() As XFractionLabel
            Dim volumeN As Integer
            Dim volumeD As Integer
            Dim volumeW As Decimal

            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None
                    Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
                    Dim primary As Single = [Math].PI
                    Dim result As Decimal = CDec(primary * radius ^ 2 * (height / 3))

                    volumeW = Convert.ToInt32(result)

                Case VolumeFractionalEnumeration.Decimals
                    Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
                    Dim primary As Single = [Math].PI
                    Dim result As Decimal = CDec(primary * radius ^ 2 * (height / 3))

                    volumeW = Decimal.Round(result, 2)

                Case VolumeFractionalEnumeration.Common

                    ' Both labels are read as Fractions, so their fractional parts count. The
                    ' result is rounded to two places and rewritten as a fraction, as in Sphere.
                    Dim diameterFract As New Fraction(m_fractionDiameter)
                    Dim heightFract As New Fraction(m_fractionHeight)
                    Dim primary As Single = [Math].PI
                    Dim radius As Single = CSng(diameterFract.ToDecimal / 2)
                    Dim height As Single = CSng(heightFract.ToDecimal)
                    Dim result As Decimal = Decimal.Round(CDec(primary * radius ^ 2 * (height / 3)), 2)
                    Dim resultFraction As New Fraction(result, False)
                    resultFraction.Normalize(True)

                    volumeN = CInt(resultFraction.Numerator)
                    volumeD = CInt(resultFraction.Denominator)
                    volumeW = CInt(resultFraction.CardinalNumber)

            End Select

            Dim volumeLabel As New XFractionLabel
            volumeLabel.SetValues(volumeN, volumeD, volumeW)

            Return volumeLabel
        End Function

        ''' <summary>
        ''' Area is πr² + πr·slant, computed as πr·(r + slant). Diameter 6 and height 4 give slant
        ''' √(16+9) = 5, so π·3·8 = 24π ≈ 75.40, which is 75 in None.
        ''' </summary>
        Public Overrides Function AcquireSurfaceArea() As XFractionLabel

            Dim volumeN As Integer
            Dim volumeD As Integer
            Dim volumeW As Decimal

            'Area=πr2+πr√(r2+h2) 

            Select Case Me.FractionalValues
                Case VolumeFractionalEnumeration.None
                    Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
                    Dim primary As Single = [Math].PI
                    ' The slant height comes from Math.Sqrt in Double and is then converted to
                    ' Decimal. The πr factor is converted on its own, so the final multiplication
                    ' runs in Decimal.
                    Dim secondary As Decimal = CDec(Math.Sqrt(height ^ 2 + radius ^ 2))
                    Dim result As Decimal = CDec(primary * radius) * CDec(radius + secondary)
                    volumeW = Convert.ToInt32(result)

                Case VolumeFractionalEnumeration.Decimals
                    Dim radius As Single = CSng(m_fractionDiameter.CardinalNumber.Text) / 2
                    Dim height As Single = CSng(m_fractionHeight.CardinalNumber.Text)
                    Dim primary As Single = [Math].PI
                    Dim secondary As Decimal = CDec(Math.Sqrt(height ^ 2 + radius ^ 2))
                    Dim result As Decimal = CDec(primary * radius) * CDec(radius + secondary)
                    volumeW = Decimal.Round(result, 2)

                Case VolumeFractionalEnumeration.Common

                    Dim diameterFract As New Fraction(m_fractionDiameter)
                    Dim heightFract As New Fraction(m_fractionHeight)
                    Dim primary As Single = [Math].PI
                    Dim radius As Single = CSng(diameterFract.ToDecimal / 2)
                    Dim height As Single = CSng(heightFract.ToDecimal)
                    Dim secondary As Decimal = CDec(Math.Sqrt(height ^ 2 + radius ^ 2))
                    Dim result As Decimal = Decimal.Round(CDec(primary * radius) * CDec(radius + secondary), 2)
                    Dim resultFraction As New Fraction(result, False)
                    resultFraction.Normalize(True)

                    volumeN = CInt(resultFraction.Numerator)
                    volumeD = CInt(resultFraction.Denominator)
                    volumeW = CInt(resultFraction.CardinalNumber)

            End Select

            Dim volumeLabel As New XFractionLabel
            volumeLabel.SetValues(volumeN, volumeD, volumeW)

            Return volumeLabel
        End Function

        ''' <summary>
        ''' Both labels get the same fonts and colours, so diameter and height text match.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
            Me.LineColor = lineColor
            Me.Color = color
            m_fractionDiameter.Update(font, reducedFont, color, keyColor)
            m_fractionHeight.Update(font, reducedFont, color, keyColor)
        End Sub

#End Region

#Region " Protected Overrides Methods "

        ''' <summary>
        ''' Both labels are measured first, because the location methods use their sizes.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            m_fractionDiameter.CalculateDimensions()
            m_fractionHeight.CalculateDimensions()

            CalculateWidth()
            CalculateHeight()
        End Sub

#End Region

#Region " Private Methods "

        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            ' Width/8 is half the height of the base ellipse, which is drawn width/4 tall and
            ' centred on the base line, so its lower half fits inside the box. Another 10 units go
            ' below; width 80 and height 120 give 140.
            OuterHeight = Me.Height + CInt(Me.Width / 8) + 10 'argh for good measure
        End Sub

#End Region

#Region " Public Overrides Methods "

        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            ' The height label is drawn rotated 270° about its own centre, so on screen it is as
            ' wide as its Height. Subtracting half that brings the rotated label's right edge onto
            ' the axis. For example, cone left 0 and width 100 with a label 40 by 16 give left 22
            ' and centre 42, so the rotated label spans 34 to 50.
            m_fractionHeight.SetHorizontalLeft(left + Me.Width \ 2 - m_fractionHeight.Width \ 2 - m_fractionHeight.Height \ 2)
            ' The diameter label starts 2 units right of the axis, over the right-hand radius of
            ' the base.
            m_fractionDiameter.SetHorizontalLeft(left + Me.Width \ 2 + 2)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            ' The height label is centred on the cone's mid-height, and the diameter label's
            ' bottom rests on the base line.
            m_fractionHeight.SetLocationTop(Me.Top + Me.Height \ 2 - m_fractionHeight.Height \ 2)
            m_fractionDiameter.SetLocationTop(Me.Top + Me.Height - m_fractionDiameter.Height)
        End Sub

        ''' <summary>
        ''' Adjusts the left coordinate by a given amount.
        ''' </summary>
        ''' <param name="leftAdjustment">The value to add to Left property.</param>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Shape and both labels move together, keeping the offsets the location methods set.
            Me.Left += leftAdjustment
            m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            m_fractionDiameter.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Adjusts the top coordinate by a given amount.
        ''' </summary>
        ''' <param name="topAdjustment">The value to add to Top property.</param>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            m_fractionHeight.AdjustLocationTop(topAdjustment)
            m_fractionDiameter.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub SetColor(ByVal color As Color)
            Me.Color = color
            m_fractionHeight.SetColor(color)
            m_fractionDiameter.SetColor(color)
        End Sub

        Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim myPen As New Pen(Me.LineColor, 1 * zoom)

            Dim left As Single = Me.Left * zoom - offsetLeft
            Dim top As Single = Me.Top * zoom - offsetTop
            Dim width As Single = Me.Width * zoom
            Dim height As Single = Me.Height * zoom
            Dim radius As Single = width / 2

            'draw center of disk line
            Dim dashPattern() As Single = {4, 3}
            Dim normalDashPattern() As Single = {1}
            myPen.DashPattern = dashPattern

            ' A dashed vertical axis runs from the apex at the top centre down to the centre of
            ' the base; the height label sits beside it.
            Dim xs1 As Single = left + radius
            Dim ys1 As Single = top
            Dim xs2 As Single = left + radius
            Dim ys2 As Single = top + height
            myGraphics.DrawLine(myPen, xs1, ys1, xs2, ys2)

            myPen.DashPattern = normalDashPattern

            'draw side
            xs1 = left + radius
            ' Two solid slanted sides run from the apex to the two ends of the base.
            ys1 = top
            xs2 = left
            ys2 = top + height
            myGraphics.DrawLine(myPen, xs1, ys1, xs2, ys2)

            xs1 = left + radius
            ys1 = top
            xs2 = left + width
            ys2 = top + height
            myGraphics.DrawLine(myPen, xs1, ys1, xs2, ys2)

            'draw bottomside
            myPen.DashPattern = dashPattern

            ' A dashed base diameter runs along the base line, where the diameter label rests.
            xs1 = left
            ys1 = top + height
            xs2 = left + width
            ys2 = top + height
            myGraphics.DrawLine(myPen, xs1, ys1, xs2, ys2)

            myPen.DashPattern = normalDashPattern

            'draw equator - front
            myGraphics.DrawArc(myPen, left, top + height - width / 8, width, width / 4, 0, 180)
            ' The front half of the base ellipse is drawn solid. The back half is dotted and inset
            ' by 2 units on each side.
            dashPattern = {1, 2}
            myPen.DashPattern = dashPattern

            'draw equator - side
            myGraphics.DrawArc(myPen, left + 2, top + height - width / 8, width - 4, width / 4, 180, 180)

            myPen.DashPattern = normalDashPattern

            'draw fractions
            Dim translateX, translateY As Single
            Dim savedGraphicsState As Drawing2D.GraphicsState
            ' Only the printer path carries over the existing transform offset; on screen the
            ' translations are the offsets alone.
            If toPrinter Then
                translateX = myGraphics.Transform.OffsetX - offsetLeft
                translateY = myGraphics.Transform.OffsetY - offsetTop
            Else
                translateX = -offsetLeft
                translateY = -offsetTop
            End If
            ' The state is saved so that the rotation applies only to the height label; Restore
            ' brings back the earlier transform before the diameter label is drawn.
            savedGraphicsState = myGraphics.Save()

            ' Assigning this matrix replaces the whole Graphics transform, so the offset is built
            ' into it and the label is then drawn with offsets of 0.
            Dim myMatrix As New Drawing2D.Matrix
            myMatrix.Translate(translateX, translateY)
            ' The rotation point is the label's centre scaled by zoom, without the offset, because
            ' the translation is already in the matrix.
            Dim x As Single = (m_fractionHeight.Left + CSng(m_fractionHeight.Width / 2)) * zoom
            Dim y As Single = (m_fractionHeight.Top + CSng(m_fractionHeight.Height / 2)) * zoom
            ' With y pointing down, GDI+ angles run clockwise, so 270° here is a quarter turn
            ' counterclockwise and the text reads from bottom to top.
            myMatrix.RotateAt(270, New PointF(x, y))
            myGraphics.Transform = myMatrix
            m_fractionHeight.Draw(myGraphics, 0, 0, zoom, myStringFormat, drawKey, toPrinter)
            myGraphics.Restore(savedGraphicsState)
            myMatrix.Dispose()

            ' The diameter label is drawn without rotation, using the normal offsets.
            m_fractionDiameter.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'free resources
            myPen.Dispose()
        End Sub

        ''' <summary>
        ''' Both labels are cloned for the same reason as in Sphere.Clone, so the copy owns its own
        ''' labels.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim shape As Cone = DirectCast(MemberwiseClone(), Cone)

            'clone fraction labels
            shape.m_fractionDiameter = DirectCast(m_fractionDiameter.Clone(), XFractionLabel)
            shape.m_fractionHeight = DirectCast(m_fractionHeight.Clone(), XFractionLabel)

            Return shape
        End Function

#End Region
    End Class

#End Region

End Namespace
