' Models an isosceles triangle for perimeter and area exercises. SetValues derives the drawn size
' and the labelled measurements from a PerimeterAreaValueSet. It treats the value-set Height as
' the length of each equal slanted side and finds the altitude by Pythagoras. The four fraction
' labels hold the base, the altitude and the two equal sides, and AcquirePerimeter and AcquireArea
' read those labels back, so SetValues must run before either. RefreshStructureFormat and
' CalculateDimensions prepare fonts and label sizes, SetLocationLeft and SetLocationTop place the
' lines and labels from m_triangleWidth and m_triangleHeight, and Draw renders them, showing the
' altitude only for area tasks that ask for it.
Namespace Geometry
Public Class ShapeTriangleIsosceles
    Inherits Shape

    ''' <summary>
    ''' Labels for the base, the altitude and the two equal sides; SetValues gives _fractionSide1
    ''' and _fractionSide2 identical values.
    ''' </summary>
    Private _fractionBase As New Components.XFractionLabel
    Private _fractionHeight As New Components.XFractionLabel
    Private _fractionSide1 As New Components.XFractionLabel
    Private _fractionSide2 As New Components.XFractionLabel
    ''' <summary>
    ''' _lineHeight is the altitude from the apex down to the middle of the base; the other three
    ''' lines are the triangle's edges.
    ''' </summary>
    Private _lineBase As New Components.XLine
    Private _lineHeight As New Components.XLine
    Private _lineSide1 As New Components.XLine
    Private _lineSide2 As New Components.XLine
    ''' <summary>
    ''' Drawn altitude and base length in the same units as Width and Height. SetValues sets them,
    ''' and SetLocationLeft and SetLocationTop use them. They can differ from Height and Width
    ''' because the base may be capped and the altitude is derived.
    ''' </summary>
    Private m_triangleHeight As Integer
    Private m_triangleWidth As Integer

    Public Sub New()
        MyBase.New()
        Name = "triangleIsosceles"
    End Sub

    ''' <summary>
    ''' Scales and rounds the base, slanted side and altitude into the four labels according to
    ''' FractionalValues. In the None and Decimals branches, the numerators and denominators passed
    ''' to the labels are the ones carried in from valueSet unchanged; only the Common branch
    ''' replaces them with fraction parts.
    ''' </summary>
    Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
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

        'need to adjust width and height to account for the the triangle construction
        Dim adjustedHeight As Decimal = Height    'will not change
        Dim adjustedWidth As Decimal = Width    'adjusted below
        ' Caps the base at 80% of the slanted side whenever Width exceeds Height, keeping the base
        ' shorter than twice the side so the two sides can meet at an apex; Width 200 and Height
        ' 150 give a base of 120.
        If adjustedWidth > Height Then
            adjustedWidth = Height * 0.8
        End If

        Dim decimal1 As Decimal
        Dim decimal3 As Decimal
        Dim adjustedSide As Decimal
        Dim adjustedBase As Decimal
        Dim adjustedHeightTriangle As Decimal
        Dim newBase As Fractions.Fraction
        Dim newHeight As Fractions.Fraction
        Dim newSides As Fractions.Fraction
        Dim cardinalBase As Decimal
        Dim cardinalHeight As Decimal
        Dim cardinalSide As Decimal

        'do the math to get the size of the drawn triangle
        Dim x1 As Decimal = Math.Pow(adjustedWidth / 2, 2)
        Dim x2 As Decimal = Math.Pow(adjustedHeight, 2)
        Dim x3 As Decimal = Math.Abs(x2 - x1)
        Dim x4 As Decimal = Math.Sqrt(x3)
        m_triangleHeight = CInt(x4)
        m_triangleWidth = CInt(adjustedWidth)

        ' Each branch repeats the Pythagoras step on the scaled, rounded values, so the labelled
        ' altitude matches the labelled base and side rather than the drawing sizes.
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                ' Whole-number case: adjusted base 120, side 150 and valuesAdjustment 0.1 give
                ' base 12 and side 15, and an altitude of sqrt(225 - 36), about 13.7477, rounded
                ' to 13.75.
                decimal1 = adjustedWidth * valuesAdjustment
                decimal1 = Math.Round(decimal1, 0)
                decimal3 = adjustedHeight * valuesAdjustment
                decimal3 = Math.Round(decimal3, 0)

                'do the math to get a nice number for the triangle Height
                x1 = Math.Pow(decimal1 / 2, 2)
                x2 = Math.Pow(decimal3, 2)
                x3 = Math.Abs(x2 - x1)
                x4 = Math.Sqrt(x3)
                adjustedSide = x4
                adjustedSide = Math.Round(adjustedSide, 2)

                ' cardinalHeight carries the altitude and cardinalSide the slanted side, matching
                ' the labels they are passed to below.
                cardinalBase = decimal1
                cardinalHeight = adjustedSide
                cardinalSide = decimal3
            Case PerimeterAreaFractionalEnumeration.Decimals
                ' One decimal place for base and side and three for the altitude; the Common
                ' branch starts from the same rounding.
                decimal1 = adjustedWidth * valuesAdjustment
                decimal1 = Math.Round(decimal1, 1)
                decimal3 = adjustedHeight * valuesAdjustment
                decimal3 = Math.Round(decimal3, 1)

                'do the math to get a nice number for the triangle Height
                x1 = Math.Pow(decimal1 / 2, 2)
                x2 = Math.Pow(decimal3, 2)
                x3 = Math.Abs(x2 - x1)
                x4 = Math.Sqrt(x3)
                adjustedSide = x4
                adjustedSide = Math.Round(adjustedSide, 3)

                cardinalBase = decimal1
                cardinalHeight = adjustedSide
                cardinalSide = decimal3
            Case PerimeterAreaFractionalEnumeration.Common
                decimal1 = adjustedWidth * valuesAdjustment
                decimal1 = Math.Round(decimal1, 1)
                decimal3 = adjustedHeight * valuesAdjustment
                decimal3 = Math.Round(decimal3, 1)

                'do the math to get a nice number for the triangle Height
                x1 = Math.Pow(decimal1 / 2, 2)
                x2 = Math.Pow(decimal3, 2)
                x3 = Math.Abs(x2 - x1)
                x4 = Math.Sqrt(x3)
                adjustedSide = x4
                adjustedSide = Math.Round(adjustedSide, 3)

                ' Converts base, side and altitude to normalized Fraction objects. newHeight holds
                ' the slanted side and newSides holds the altitude, so the assignments below take
                ' the altitude label from newSides and the side labels from newHeight.
                newBase = New Fractions.Fraction(decimal1, False)
                newBase.Normalize(True)
                If newBase.Denominator = 0 OrElse newBase.Numerator = 0 Then
                    adjustedBase = newBase.CardinalNumber
                Else
                    adjustedBase = (newBase.CardinalNumber * newBase.Denominator + newBase.Numerator) / newBase.Denominator
                End If
                newHeight = New Fractions.Fraction(decimal3, False)
                newHeight.Normalize(True)
                If newHeight.Denominator = 0 OrElse newHeight.Numerator = 0 Then
                    adjustedHeightTriangle = newHeight.CardinalNumber
                Else
                    adjustedHeightTriangle = (newHeight.CardinalNumber * newHeight.Denominator + newHeight.Numerator) / newHeight.Denominator
                End If
                newSides = New Fractions.Fraction(adjustedSide, False)
                newSides.Normalize(True)

                'Fractions
                cardinalBase = newBase.CardinalNumber
                numerator1 = newBase.Numerator
                denominator1 = newBase.Denominator

                cardinalHeight = newSides.CardinalNumber
                numerator2 = newSides.Numerator
                denominator2 = newSides.Denominator

                cardinalSide = newHeight.CardinalNumber
                numerator3 = newHeight.Numerator
                denominator3 = newHeight.Denominator
        End Select

        ' Both side labels get the third set of values, which keeps the two legs equal.
        _fractionBase.SetValues(numerator1, denominator1, cardinalBase)
        _fractionHeight.SetValues(numerator2, denominator2, cardinalHeight)
        _fractionSide1.SetValues(numerator3, denominator3, cardinalSide)
        _fractionSide2.SetValues(numerator3, denominator3, cardinalSide)
    End Sub

    ''' <summary>
    ''' Applies one unit text to all four labels.
    ''' </summary>
    Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
        _fractionBase.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit
        _fractionSide1.Unit.Text = measurementUnit
        _fractionSide2.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Sums the base plus twice the slanted side from the label contents, so the result reflects
    ''' whatever SetValues last stored. The None and Decimals branch parses the label text with CDec
    ''' and leaves numerator and denominator at zero: 12 + 15 + 15 = 42. The Common branch adds
    ''' Fraction objects built from the labels instead.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As Components.XFractionLabel
        Dim numerator As Integer
        Dim denominator As Integer
        Dim cardinalNumber As Decimal
        Select Case Me.FractionalValues
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim d1 As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim d2 As Decimal = CDec(_fractionSide1.CardinalNumber.Text)
                cardinalNumber = d1 + d2 + d2
            Case PerimeterAreaFractionalEnumeration.Common
                Dim b1 As New Fractions.Fraction(_fractionBase)
                Dim b2 As New Fractions.Fraction(_fractionSide1)
                Dim b3 As Fractions.Fraction = b1 + b2 + b2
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
    ''' Computes half the base times the altitude, taking the altitude label rather than a side
    ''' label: 12 * 13.75 * 0.5 = 82.5. The None and Decimals branches round to two places. The
    ''' Common branch multiplies fractions by bHalf and takes numerator, denominator and whole part
    ''' from the normalized product.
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
                cardinalNumber = Decimal.Round(cardinalNumber, 2)
            Case PerimeterAreaFractionalEnumeration.Decimals
                Dim d1 As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim d2 As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
                cardinalNumber = d1 * d2 * 0.5
                cardinalNumber = Decimal.Round(cardinalNumber, 2)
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
    ''' Only font gets a fallback; reducedFont is passed to the labels as given. The altitude line
    ''' is dotted so it reads differently from the three edges.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
        If font Is Nothing Then
            font = FontUtilities.GetSafeFont("Arial", 12.0F, FontStyle.Regular)
        End If

        Me.LineColor = lineColor
        Me.Color = color

        _lineBase.Color = lineColor
        _lineHeight.Color = lineColor
        _lineHeight.DashStyle = Drawing2D.DashStyle.Dot
        _lineSide1.Color = lineColor
        _lineSide2.Color = lineColor

        _fractionBase.Update(font, reducedFont, color, keyColor)
        _fractionHeight.Update(font, reducedFont, color, keyColor)
        _fractionSide1.Update(font, reducedFont, color, keyColor)
        _fractionSide2.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' Sizes the labels first because SetLocationLeft and SetLocationTop read their Width and
    ''' Height to position them. The outer box stays at the full Width and Height, even when the
    ''' drawn base was capped to a narrower m_triangleWidth.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _fractionBase.CalculateDimensions()
        _fractionHeight.CalculateDimensions()
        _fractionSide1.CalculateDimensions()
        _fractionSide2.CalculateDimensions()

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
    ''' Lays out x coordinates from m_triangleWidth. With left 10 and width 120, the base runs from
    ''' 10 to 130, and the apex and altitude sit at 70; integer division keeps the apex on a whole
    ''' unit.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer)
        Me.Left = left

        _lineBase.X1 = left
        _lineBase.X2 = left + Me.m_triangleWidth

        _lineHeight.X1 = left + Me.m_triangleWidth \ 2
        _lineHeight.X2 = left + Me.m_triangleWidth \ 2

        _lineSide1.X1 = left
        _lineSide1.X2 = left + Me.m_triangleWidth \ 2

        _lineSide2.X1 = left + Me.m_triangleWidth \ 2
        _lineSide2.X2 = left + Me.m_triangleWidth

        _fractionHeight.SetHorizontalLeft(left + Me.m_triangleWidth \ 2)

        ' Centres the base label at 30% of the base. Each side label goes beside the midpoint of a
        ' slanted edge, which lies at 75% or 25% of the base width at half height; _fractionSide2
        ' ends at its point rather than starting there.
        _fractionBase.SetHorizontalLeft(CInt(left + Me.m_triangleWidth * 0.3 - _fractionBase.Width \ 2))

        _fractionSide1.SetHorizontalLeft(CInt(left + Me.m_triangleWidth * 0.75))
        _fractionSide2.SetHorizontalLeft(CInt(left + Me.m_triangleWidth * 0.25 - _fractionSide2.Width))
    End Sub

    ''' <summary>
    ''' Puts the apex at top and the base at top plus m_triangleHeight. _lineSide1 runs from the
    ''' bottom-left corner to the apex and _lineSide2 from the apex to the bottom-right corner.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        Me.Top = top

        _lineBase.Y1 = top + Me.m_triangleHeight
        _lineBase.Y2 = top + Me.m_triangleHeight

        _lineHeight.Y1 = top
        _lineHeight.Y2 = top + Me.m_triangleHeight

        _lineSide1.Y1 = top + Me.m_triangleHeight
        _lineSide1.Y2 = top

        _lineSide2.Y1 = top
        _lineSide2.Y2 = top + Me.m_triangleHeight


        ' Centres the altitude label 70% of the way down, and places the base label so its bottom
        ' sits 2 units below the base line. Both side labels end at half height, where the slanted
        ' edges pass 25% and 75% of the base.
        _fractionHeight.SetLocationTop(CInt(top + Me.m_triangleHeight * 0.7 - _fractionHeight.Height \ 2))
        _fractionBase.SetLocationTop(top + Me.m_triangleHeight - _fractionBase.Height + 2)

        _fractionSide1.SetLocationTop(CInt(top + Me.m_triangleHeight * 0.5 - _fractionSide1.Height))
        _fractionSide2.SetLocationTop(CInt(top + Me.m_triangleHeight * 0.5 - _fractionSide1.Height))
    End Sub

    ''' <summary>
    ''' Shifts the shape and every line and label by the same amount without recomputing the layout,
    ''' so the relative positions set by SetLocationLeft are kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left += leftAdjustment

        _lineBase.AdjustLocationLeft(leftAdjustment)
        _lineHeight.AdjustLocationLeft(leftAdjustment)
        _lineSide1.AdjustLocationLeft(leftAdjustment)
        _lineSide2.AdjustLocationLeft(leftAdjustment)

        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionBase.AdjustLocationLeft(leftAdjustment)
        _fractionSide1.AdjustLocationLeft(leftAdjustment)
        _fractionSide2.AdjustLocationLeft(leftAdjustment)
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, preserving the positions from SetLocationTop.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment

        _lineBase.AdjustLocationTop(topAdjustment)
        _lineHeight.AdjustLocationTop(topAdjustment)
        _lineSide1.AdjustLocationTop(topAdjustment)
        _lineSide2.AdjustLocationTop(topAdjustment)

        _fractionHeight.AdjustLocationTop(topAdjustment)
        _fractionBase.AdjustLocationTop(topAdjustment)
        _fractionSide1.AdjustLocationTop(topAdjustment)
        _fractionSide2.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Recolors the labels only; line colors stay as RefreshStructureFormat set them.
    ''' </summary>
    Public Overrides Sub SetColor(color As Color)
        Me.Color = color

        _fractionHeight.SetColor(color)
        _fractionBase.SetColor(color)
        _fractionSide1.SetColor(color)
        _fractionSide2.SetColor(color)
    End Sub

    ''' <summary>
    ''' The three edges and their labels are always drawn; the altitude line and its label are drawn
    ''' only when both IsAreaTask and ShowHeightForArea are true.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
        _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        If Me.IsAreaTask AndAlso Me.ShowHeightForArea Then
            _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the two size integers but would share the line and label objects, so
    ''' each one is cloned and reassigned to give the copy its own instances.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim triangle As ShapeTriangleIsosceles = DirectCast(Me.MemberwiseClone, ShapeTriangleIsosceles)

        triangle._lineBase = DirectCast(_lineBase.Clone, Components.XLine)
        triangle._lineHeight = DirectCast(_lineHeight.Clone, Components.XLine)
        triangle._lineSide1 = DirectCast(_lineSide1.Clone, Components.XLine)
        triangle._lineSide2 = DirectCast(_lineSide2.Clone, Components.XLine)

        triangle._fractionHeight = DirectCast(_fractionHeight.Clone, Components.XFractionLabel)
        triangle._fractionBase = DirectCast(_fractionBase.Clone, Components.XFractionLabel)
        triangle._fractionSide1 = DirectCast(_fractionSide1.Clone, Components.XFractionLabel)
        triangle._fractionSide2 = DirectCast(_fractionSide2.Clone, Components.XFractionLabel)

        Return triangle
    End Function

End Class
End Namespace
