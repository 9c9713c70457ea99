' Draws a right triangle with its right angle at the bottom-left corner of a Width-by-Height box
' and labels the base, the vertical side and the hypotenuse. SetValues derives the hypotenuse with
' Pythagoras, scales all three lengths and rounds them by display mode into the labels.
' AcquirePerimeter and AcquireArea then read those labels back. Each edge gets its X coordinates
' from SetLocationLeft and its Y coordinates from SetLocationTop, so both must run before the
' edges are drawn in place.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry
Public Class ShapeTriangleRight
    Inherits Shape

#Region "Fields"

    ''' <summary>
    ''' Three labels: the base along the bottom edge, the height beside the left side, and the
    ''' hypotenuse just outside its midpoint.
    ''' </summary>
    Private _fractionBase As New XFractionLabel
    Private _fractionHeight As New XFractionLabel
    Private _fractionHypotenuse As New XFractionLabel
    ''' <summary>
    ''' The three edges, whose endpoints come from Left, Top, Width and Height in the location
    ''' methods.
    ''' </summary>
    Private _lineBase As New XLine
    Private _lineSide As New XLine
    Private _lineHypotenuse As New XLine

#End Region

    Public Sub New()

        MyBase.New()
        Name = "triangleRight"

    End Sub

#Region "Methods"

#Region "Public Methods"

    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

        If valueSet Is Nothing Then _
            Throw New ArgumentNullException("valueSet")

        Dim numerator1, numerator2, numerator3 As Integer
        Dim denominator1, denominator2, denominator3 As Integer
        Dim adjustment As Decimal
        Dim largeUnit1, largeUnit2, largeUnit3 As Decimal

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight

        FractionalValues = valueSet.FractionalValues
        adjustment = valueSet.ValuesAdjustment
        numerator1 = valueSet.Numerator1 : numerator2 = valueSet.Numerator2 : numerator3 = valueSet.Numerator3
        denominator1 = valueSet.Denominator1 : denominator2 = valueSet.Denominator2 : denominator3 = valueSet.Denominator3

        Dim base As Double = CDbl(Width)
        Dim height2 As Double = CDbl(Height)
        Dim base2 As Double = Math.Pow(base, 2.0)
        Dim height22 As Double = Math.Pow(height2, 2.0)
        ' The hypotenuse is computed from the pixel legs before scaling: Width 30 and Height 40
        ' give 50, and adjustment 0.1 then gives 3, 4 and 5.
        Dim hypotenuse As Double = Math.Sqrt(base2 + height22)
        Dim lBase As Decimal = CDec(base * CDbl(adjustment))
        Dim lHeight As Decimal = CDec(height2 * CDbl(adjustment))
        Dim lHypotenuse As Decimal = CDec(hypotenuse * CDbl(adjustment))

        Select Case FractionalValues

            Case PerimeterAreaFractionalEnumeration.None

                ' Math.Round on Decimal rounds half to even. The legs become whole, but the
                ' hypotenuse keeps two decimals because it is rarely whole: legs 3 and 5 give
                ' 5.83.
                largeUnit1 = Math.Round(lBase, 0)
                largeUnit2 = Math.Round(lHeight, 0)
                largeUnit3 = Math.Round(lHypotenuse, 2)

            Case PerimeterAreaFractionalEnumeration.Decimals

                ' Legs keep one decimal and the hypotenuse keeps two.
                largeUnit1 = Math.Round(lBase, 1)
                largeUnit2 = Math.Round(lHeight, 1)
                largeUnit3 = Math.Round(lHypotenuse, 2)

            Case PerimeterAreaFractionalEnumeration.Common

                largeUnit1 = Math.Round(lBase, 1)
                largeUnit2 = Math.Round(lHeight, 1)
                largeUnit3 = Math.Round(lHypotenuse, 2)

                Dim fc1, fc2, fc3 As Fraction
                ' Each rounded length becomes a Fraction. Its normalized whole part, numerator and
                ' denominator replace the fraction parts taken from the value set.
                fc1 = New Fraction(largeUnit1, False)
                fc1.Normalize(True)
                fc2 = New Fraction(largeUnit2, False)
                fc2.Normalize(True)
                fc3 = New Fraction(largeUnit3, False)
                fc3.Normalize(True)
                largeUnit1 = CDec(fc1.CardinalNumber)
                numerator1 = fc1.Numerator : denominator1 = fc1.Denominator
                largeUnit2 = CDec(fc2.CardinalNumber)
                numerator2 = fc2.Numerator : denominator2 = fc2.Denominator
                largeUnit3 = CDec(fc3.CardinalNumber)
                numerator3 = fc3.Numerator : denominator3 = fc3.Denominator

        End Select

        ' In whole and decimal modes, the numerators and denominators passed here are the value
        ' set's own.
        _fractionBase.SetValues(numerator1, denominator1, largeUnit1)
        _fractionHeight.SetValues(numerator2, denominator2, largeUnit2)
        _fractionHypotenuse.SetValues(numerator3, denominator3, largeUnit3)

    End Sub

    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)

        _fractionBase.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit
        _fractionHypotenuse.Unit.Text = measurementUnit

    End Sub

    Public Overrides Function AcquirePerimeter() As XFractionLabel

        Dim denominator, numerator As Integer
        Dim intergerPart As Decimal

        Select Case FractionalValues

            ' In these modes the perimeter is the sum of the label texts. It can carry the
            ' hypotenuse's two decimals even in whole-number mode: 3 + 5 + 5.83 = 13.83. Numerator
            ' and denominator stay 0.
            Case PerimeterAreaFractionalEnumeration.None, _
                 PerimeterAreaFractionalEnumeration.Decimals

                Dim base As Decimal = CDec(_fractionBase.CardinalNumber.Text)
                Dim height As Decimal = CDec(_fractionHeight.CardinalNumber.Text)
                Dim hypotenuse As Decimal = CDec(_fractionHypotenuse.CardinalNumber.Text)
                intergerPart = base + height + hypotenuse

            Case PerimeterAreaFractionalEnumeration.Common

                ' The Fractions are built directly from the labels rather than from parsed texts.
                Dim fracComp1 As New Fraction(_fractionBase)
                Dim fracComp2 As New Fraction(_fractionHeight)
                Dim fracComp3 As New Fraction(_fractionHypotenuse)
                Dim fracComp4 As Fraction = fracComp1 + fracComp2 + fracComp3
                fracComp4.Normalize(True)
                numerator = fracComp4.Numerator
                denominator = fracComp4.Denominator
                intergerPart = CDec(fracComp4.CardinalNumber)

        End Select

        Dim xfl As New XFractionLabel
        xfl.SetValues(numerator, denominator, intergerPart)

        Return xfl

    End Function

    Public Overrides Function AcquireArea() As XFractionLabel

        Dim denominator, numerator As Integer
        Dim intergerPart As Decimal

        Select Case FractionalValues

            Case PerimeterAreaFractionalEnumeration.None

                ' Half the base times the height, using whole parts only: 3 and 4 give 6.
                intergerPart = CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5

            Case PerimeterAreaFractionalEnumeration.Decimals

                intergerPart = CDec(_fractionBase.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text) * 0.5

            Case PerimeterAreaFractionalEnumeration.Common

                Dim fracComp1 As New Fraction(_fractionBase)
                Dim fracComp2 As New Fraction(_fractionHeight)
                ' One half as a Fraction (numerator 1, denominator 2, no whole part), so the area
                ' stays in fraction form.
                Dim fracComp3 As New Fraction(1, 2, 0)
                Dim fracComp4 As Fraction = fracComp1 * fracComp2 * fracComp3
                fracComp4.Normalize(True)
                numerator = fracComp4.Numerator
                denominator = fracComp4.Denominator
                intergerPart = CDec(fracComp4.CardinalNumber)

        End Select

        Dim xfl As New XFractionLabel
        xfl.SetValues(numerator, denominator, intergerPart)

        Return xfl

    End Function

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, _
                                                ByVal color As Color, ByVal keyColor As Color, _
                                                ByVal lineColor As Color)
        ' A missing font falls back to 12-point regular Arial from FontUtilities, so the labels
        ' always get a font. reducedFont is passed on as given.
        If font Is Nothing Then _
            font = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)

        Me.LineColor = lineColor
        Me.Color = color
        ' Edges use the line color and labels use the text color.
        _lineBase.Color = lineColor
        _lineSide.Color = lineColor
        _lineHypotenuse.Color = lineColor
        _fractionBase.Update(font, reducedFont, color, keyColor)
        _fractionHeight.Update(font, reducedFont, color, keyColor)
        _fractionHypotenuse.Update(font, reducedFont, color, keyColor)

    End Sub

    Public Overrides Sub CalculateDimensions()

        ' The labels are sized, but the outer size is only the triangle's box, so the labels do
        ' not enlarge it.
        _fractionBase.CalculateDimensions()
        _fractionHeight.CalculateDimensions()
        _fractionHypotenuse.CalculateDimensions()
        CalculateWidth()
        CalculateHeight()

    End Sub

    Private Sub CalculateWidth()

        OuterWidth = Width

    End Sub

    Private Sub CalculateHeight()

        OuterHeight = Height

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer)

        Me.Left = left

        ' triangle base
        _lineBase.X1 = left
        _lineBase.X2 = left + Width
        ' triangle side
        _lineSide.X1 = left
        _lineSide.X2 = left
        ' triangle hypotenuse
        _lineHypotenuse.X1 = left
        _lineHypotenuse.X2 = left + Width

        ' The height label starts at the left edge and the base label is centered (left 10, Width
        ' 100 and label width 30 give 45). The hypotenuse label starts at the horizontal midpoint.
        _fractionHeight.SetHorizontalLeft(left)
        _fractionBase.SetHorizontalLeft(left + Width \ 2 - _fractionBase.Width \ 2)
        _fractionHypotenuse.SetHorizontalLeft(left + Width \ 2)

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        Me.Top = top

        ' triangle base
        _lineBase.Y1 = top + Height
        _lineBase.Y2 = top + Height
        ' triangle side
        _lineSide.Y1 = top
        _lineSide.Y2 = top + Height
        ' triangle hypotenuse
        _lineHypotenuse.Y1 = top : _lineHypotenuse.Y2 = top + Height

        ' The height label's top sits at mid-height. CInt rounds the half from an odd Height to
        ' even, so top 10 and Height 41 give 30.
        _fractionHeight.SetLocationTop(CInt(top + _
            Height * 0.5))
        ' The base label is bottom-aligned inside the box.
        _fractionBase.SetLocationTop(top + Height - _fractionBase.Height)
        ' The hypotenuse label ends at mid-height and starts at mid-width, so it sits up and to
        ' the right of the hypotenuse's midpoint, outside the triangle.
        _fractionHypotenuse.SetLocationTop(top + Height \ 2 - _fractionHypotenuse.Height)

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' All edges and labels shift by the same amount, so the layout is kept without recomputing
        ' endpoints.
        Left += leftAdjustment
        _lineBase.AdjustLocationLeft(leftAdjustment)
        _lineSide.AdjustLocationLeft(leftAdjustment)
        _lineHypotenuse.AdjustLocationLeft(leftAdjustment)
        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionBase.AdjustLocationLeft(leftAdjustment)
        _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Top += topAdjustment
        _lineBase.AdjustLocationTop(topAdjustment)
        _lineSide.AdjustLocationTop(topAdjustment)
        _lineHypotenuse.AdjustLocationTop(topAdjustment)
        _fractionHeight.AdjustLocationTop(topAdjustment)
        _fractionBase.AdjustLocationTop(topAdjustment)
        _fractionHypotenuse.AdjustLocationTop(topAdjustment)

    End Sub

    Public Overrides Sub SetColor(ByVal color As Color)

        Me.Color = color
        _fractionHeight.SetColor(color)
        _fractionBase.SetColor(color)
        _fractionHypotenuse.SetColor(color)

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, ByVal zoom As Single, _
                              ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean, ByVal toPrinter As Boolean)


        ' Edges are drawn first so the labels paint over them.
        _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
        _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

        _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

    Public Overrides Function Clone() As Object

        ' Lines and labels are cloned one by one because MemberwiseClone would leave the copy
        ' sharing them with the original.
        Dim triangle As ShapeTriangleRight = CType(MemberwiseClone(), ShapeTriangleRight)
        triangle._lineBase = CType(_lineBase.Clone(), XLine)
        triangle._lineSide = CType(_lineSide.Clone(), XLine)
        triangle._lineHypotenuse = CType(_lineHypotenuse.Clone(), XLine)
        triangle._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
        triangle._fractionBase = CType(_fractionBase.Clone(), XFractionLabel)
        triangle._fractionHypotenuse = CType(_fractionHypotenuse.Clone(), XFractionLabel)

        Return triangle

    End Function

#End Region

#End Region

End Class
End Namespace
