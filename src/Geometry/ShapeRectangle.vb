' Draws a rectangle labeled with its side lengths and works out its perimeter and area in whole,
' decimal or common-fraction form. SetValues turns the pixel size from a value set into the two
' side labels. AcquirePerimeter and AcquireArea later read those labels' text back, so their
' results reflect the last SetValues. The labels sit inside the rectangle: the height label on the
' right edge and the width label along the bottom. The Adjust methods shift the rectangle and
' labels together, and Draw paints them.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry
Public Class ShapeRectangle
    Inherits Shape

#Region "Fields"

    ''' <summary>
    ''' Label for the width side, centered along the bottom edge by SetLocationLeft and
    ''' SetLocationTop.
    ''' </summary>
    Private _fractionWidth As New XFractionLabel

    ''' <summary>
    ''' Label for the height side, placed against the right edge halfway down.
    ''' </summary>
    Private _fractionHeight As New XFractionLabel

#End Region

    Public Sub New()

        MyBase.New()
        Name = "rectangle"

    End Sub

#Region "Methods"

#Region "Public Methods"

    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

        If valueSet Is Nothing Then _
            Throw New ArgumentNullException("valueSet")

        Dim numerator1, numerator2 As Integer
        Dim denominator1, denominator2 As Integer
        Dim adjustment As Decimal
        Dim largeUnit1, largeUnit2 As Decimal : Dim l As Decimal : Dim w As Decimal

        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight
        FractionalValues = valueSet.FractionalValues

        adjustment = valueSet.ValuesAdjustment
        numerator1 = valueSet.Numerator1 : numerator2 = valueSet.Numerator2
        denominator1 = valueSet.Denominator1 : denominator2 = valueSet.Denominator2

        ' Pixel sizes become displayed lengths through the value set's scale factor: Width 120
        ' with adjustment 0.05 gives 6.
        l = CDec(Width) * adjustment
        w = CDec(Height) * adjustment

        Select Case FractionalValues

            Case PerimeterAreaFractionalEnumeration.None

                ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4. Common mode rounds
                ' the whole part the same way.
                largeUnit1 = CInt(l)
                largeUnit2 = CInt(w)

            Case PerimeterAreaFractionalEnumeration.Decimals

                ' Decimal mode keeps the full scaled value without rounding.
                largeUnit1 = l
                largeUnit2 = w

            Case PerimeterAreaFractionalEnumeration.Common

                largeUnit1 = CInt(l)
                largeUnit2 = CInt(w)

        End Select

        ' In every mode the numerators and denominators come straight from the value set. Only the
        ' whole part depends on the mode.
        _fractionWidth.SetValues(numerator1, denominator1, largeUnit1)
        _fractionHeight.SetValues(numerator2, denominator2, largeUnit2)

    End Sub

    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)

        _fractionWidth.Unit.Text = measurementUnit
        _fractionHeight.Unit.Text = measurementUnit

    End Sub

    Public Overrides Function AcquirePerimeter() As XFractionLabel

        Dim denominator, numerator As Integer
        Dim intergerPart As Decimal

        Select Case FractionalValues

            Case PerimeterAreaFractionalEnumeration.None

                ' The perimeter is 2 × (width + height), read back from the label text with CDec,
                ' which parses using the current culture. numerator and denominator stay 0 here, so the returned
                ' label carries only the whole or decimal value.
                intergerPart = CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + _
                               CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text)

            Case PerimeterAreaFractionalEnumeration.Decimals

                ' Same sum as the whole-number case. The label texts now hold decimals, so the
                ' perimeter can be fractional: 2.5 and 1.2 give 7.4. Numerator and denominator
                ' again stay 0.
                intergerPart = CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text) + _
                               CDec(_fractionWidth.CardinalNumber.Text) + CDec(_fractionHeight.CardinalNumber.Text)

            Case PerimeterAreaFractionalEnumeration.Common

                Dim sideDenominator, sideCardinal, sideNumerator As Integer
                Dim fracComp1, fracComp2, fracComp3 As Fraction
                ' The Fraction arguments go in as numerator, denominator and whole part.
                sideCardinal = CInt(_fractionWidth.CardinalNumber.Text)
                sideNumerator = CInt(_fractionWidth.Numerator.Text)
                sideDenominator = CInt(_fractionWidth.Denominator.Text)
                fracComp1 = New Fraction(sideNumerator, sideDenominator, sideCardinal)
                sideCardinal = CInt(_fractionHeight.CardinalNumber.Text)
                sideNumerator = CInt(_fractionHeight.Numerator.Text)
                sideDenominator = CInt(_fractionHeight.Denominator.Text)
                fracComp2 = New Fraction(sideNumerator, sideDenominator, sideCardinal)
                ' Width and height are each added twice, giving 2 × (w + h). For sides 2 1/2 and 1
                ' 1/4 that is 7 1/2.
                fracComp3 = fracComp1 + fracComp2 + fracComp1 + fracComp2
                fracComp3.Normalize(True)
                numerator = fracComp3.Numerator
                denominator = fracComp3.Denominator
                intergerPart = CDec(fracComp3.CardinalNumber)

        End Select

        ' The result is a fresh label that is not attached to the shape and is not positioned by
        ' it.
        Dim xfl As New XFractionLabel
        xfl.SetValues(numerator, denominator, intergerPart)

        Return xfl

    End Function

    Public Overrides Function AcquireArea() As XFractionLabel

        Dim denominator, numerator As Integer
        Dim intergerPart As Decimal

        Select Case FractionalValues

            Case PerimeterAreaFractionalEnumeration.None

                ' Area uses only the whole parts in the label texts, so 6 by 4 gives 24. Numerator
                ' and denominator stay 0, as in the decimal case.
                intergerPart = CDec(_fractionWidth.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)

            Case PerimeterAreaFractionalEnumeration.Decimals

                intergerPart = CDec(_fractionWidth.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)

            Case PerimeterAreaFractionalEnumeration.Common

                Dim sideDenominator, sideCardinal, sideNumerator As Integer
                Dim fracComp1, fracComp2 As Fraction
                sideCardinal = CInt(_fractionWidth.CardinalNumber.Text)
                sideNumerator = CInt(_fractionWidth.Numerator.Text)
                sideDenominator = CInt(_fractionWidth.Denominator.Text)
                fracComp1 = New Fraction(sideNumerator, sideDenominator, sideCardinal)
                sideCardinal = CInt(_fractionHeight.CardinalNumber.Text)
                sideNumerator = CInt(_fractionHeight.Numerator.Text)
                sideDenominator = CInt(_fractionHeight.Denominator.Text)
                fracComp2 = New Fraction(sideNumerator, sideDenominator, sideCardinal)
                ' Both sides bring their fraction parts into the product: 2 1/2 × 1 1/4 = 3 1/8.
                Dim fracComp3 As Fraction = fracComp1 * fracComp2
                fracComp3.Normalize(True)
                numerator = fracComp3.Numerator
                denominator = fracComp3.Denominator
                intergerPart = CDec(fracComp3.CardinalNumber)

        End Select

        Dim xfl As New XFractionLabel
        xfl.SetValues(numerator, denominator, intergerPart)

        Return xfl

    End Function

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, _
                                                ByVal color As Color, ByVal keyColor As Color, _
                                                ByVal lineColor As Color)

        ' The line and shape colors are stored on the shape itself. Only the labels receive the
        ' fonts and the key color.
        Me.LineColor = lineColor
        Me.Color = color
        _fractionWidth.Update(font, reducedFont, color, keyColor)
        _fractionHeight.Update(font, reducedFont, color, keyColor)

    End Sub

    Public Overrides Sub CalculateDimensions()

        ' The labels size themselves first. The outer extent is only the rectangle's own width and
        ' height, so labels inside it do not enlarge it.
        _fractionWidth.CalculateDimensions()
        _fractionHeight.CalculateDimensions()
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
        ' The height label is right-aligned to the right edge and the width label is centered.
        ' With left 10, Width 100 and label widths 30, they start at 80 and 45. Integer division
        ' drops halves.
        _fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
        _fractionWidth.SetHorizontalLeft(left + Width \ 2 - _fractionWidth.Width \ 2)

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        Me.Top = top
        ' The height label is centered vertically and the width label is bottom-aligned inside the
        ' rectangle. With top 0, Height 60 and label heights 20, they start at 20 and 40.
        _fractionHeight.SetLocationTop(top + Height \ 2 - _fractionHeight.Height \ 2)
        _fractionWidth.SetLocationTop(top + Height - _fractionWidth.Height)

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' Shifting moves the shape and both labels by the same amount, so their relative layout is
        ' kept without repositioning.
        Left += leftAdjustment
        _fractionHeight.AdjustLocationLeft(leftAdjustment)
        _fractionWidth.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Top += topAdjustment
        _fractionHeight.AdjustLocationTop(topAdjustment)
        _fractionWidth.AdjustLocationTop(topAdjustment)

    End Sub

    Public Overrides Sub SetColor(ByVal color As Color)

        Me.Color = color
        _fractionHeight.SetColor(color)
        _fractionWidth.SetColor(color)

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, ByVal zoom As Single, _
                              ByVal myStringFormat As StringFormat, _
                              ByVal drawKey As Boolean, ByVal toPrinter As Boolean)


        If graphics Is Nothing Then _
            Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then _
            Throw New ArgumentNullException("stringFormat")

        ' Pen width grows with zoom so the outline keeps its proportion. Positions use the same
        ' scaling and offset that the labels' Draw calls receive.
        Dim myPen As New Pen(LineColor, 1F * zoom)
        Dim left As Single = Me.Left * zoom - offsetLeft
        Dim top As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom

        ' draw rectangle
        graphics.DrawRectangle(myPen, left, top, width, height)

        ' The labels are drawn after the outline so their text lies on top of it.
        _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        myPen.Dispose()

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone would leave both copies sharing the two labels, so each label is
        ' replaced by its own clone. Moving or recoloring the copy then leaves the original
        ' untouched.
        Dim rect As ShapeRectangle = CType(MemberwiseClone(), ShapeRectangle)
        rect._fractionHeight = CType(_fractionHeight.Clone(), XFractionLabel)
        rect._fractionWidth = CType(_fractionWidth.Clone(), XFractionLabel)

        Return rect

    End Function

#End Region

#End Region

End Class
End Namespace
