' Models an equilateral triangle shape for perimeter and area exercises: three sides, a dotted
' height line, and a fraction label for each side and for the height. SetValues turns the value
' set into the drawn size and into the displayed side and height values, as whole numbers, as
' decimals, or as common fractions. The perimeter and area are computed afterwards from those
' labels. RefreshStructureFormat and CalculateDimensions have to measure the labels before
' SetLocationLeft and SetLocationTop use their sizes, and Draw shows the height only for area
' tasks.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Fractions

Namespace Geometry
#Region "Equilateral Triangle"
    Public Class ShapeTriangleEquilateral
        Inherits Shape

        Private _fractionSide1 As New XFractionLabel
        Private _fractionSide2 As New XFractionLabel
        Private _fractionSide3 As New XFractionLabel
        Private _fractionHeight As New XFractionLabel

        Private _lineSide1 As New XLine
        Private _lineSide2 As New XLine
        Private _lineSide3 As New XLine
        Private _lineHeight As New XLine



        ''' <summary>
        ''' The unrounded drawn height, Width × √3 / 2; the vertices use it, while the height line
        ''' uses the rounded Height.
        ''' </summary>
        Dim m_triangleHeight As Decimal
        Sub New()
            MyBase.New()
            Name = "triangleEquilateral"
        End Sub

        ''' <summary>
        ''' Width comes from the value set, and Height is overwritten later with the rounded
        ''' triangle height. The side length shown is Width × ValuesAdjustment, rounded per
        ''' FractionalValues, and the shown height is √3 / 2 of that side, rounded to 3 places. For
        ''' None and Decimals, the numerators and denominators stay as the value set supplies them.
        ''' </summary>
        Public Overrides Sub SetValues(valueSet As PerimeterAreaValueSet)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If

            ' the height set here is the height to be drawn ...
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            FractionalValues = valueSet.FractionalValues

            ' all further calcs have to be done relative to the width (the length of the sides)
            Dim myLength As Decimal = valueSet.ValuesAdjustment
            Dim myNumerator1 As Integer = valueSet.Numerator1
            Dim myNumerator2 As Integer = valueSet.Numerator2
            Dim myDenominator1 As Integer = valueSet.Denominator1
            Dim myDenominator2 As Integer = valueSet.Denominator2

            ' the height of the triangle in inches
            Dim myWidth As Decimal = Width
            Dim myHeight As Decimal = Height
            ' For example, a Width of 100 gives a drawn height of about 86.6.
            m_triangleHeight = Math.Sqrt(3) / 2 * myWidth

            Dim mySideValue As Decimal
            Dim myHeightValue As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' Whole numbers: for example, 100 × 0.05 gives a side of 5 and a height of
                    ' 4.330.
                    Dim myTempLength As Decimal = myWidth * myLength ' the length (aka the side) of the triangle in inches
                    myTempLength = Math.Round(myTempLength, 0)
                    Dim myTempHeight As Decimal = Math.Sqrt(3) / 2 * myTempLength
                    myTempHeight = Math.Round(myTempHeight, 3)
                    mySideValue = myTempLength
                    myHeightValue = myTempHeight
                Case PerimeterAreaFractionalEnumeration.Decimals

                    ' One decimal place: for example, 100 × 0.123 gives a side of 12.3, and 0.866…
                    ' × 12.3 gives a height of 10.652.
                    Dim myTempLength As Decimal = myWidth * myLength ' the length (aka the side) of the triangle in inches
                    myTempLength = Math.Round(myTempLength, 1)
                    Dim myTempHeight As Decimal = Math.Sqrt(3) / 2 * myTempLength
                    myTempHeight = Math.Round(myTempHeight, 3)
                    mySideValue = myTempLength
                    myHeightValue = myTempHeight
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim myTempLength As Decimal = myWidth * myLength ' the length (aka the side) of the triangle in inches
                    myTempLength = Math.Round(myTempLength, 1)
                    Dim myTempHeight As Decimal = Math.Sqrt(3) / 2 * myTempLength
                    myTempHeight = Math.Round(myTempHeight, 3)
                    ' The rounded side and height are turned into normalized fractions, whose
                    ' CardinalNumber, Numerator and Denominator feed the labels in place of the
                    ' value set's fraction parts.
                    Dim myFract As New Fraction(myTempLength, False)
                    myFract.Normalize(True)
                    Dim myFract2 As New Fraction(myTempHeight, False)
                    myFract2.Normalize(True)

                    mySideValue = myFract.CardinalNumber
                    myNumerator1 = myFract.Numerator
                    myDenominator1 = myFract.Denominator
                    myHeightValue = myFract2.CardinalNumber
                    myNumerator2 = myFract2.Numerator
                    myDenominator2 = myFract2.Denominator
            End Select
            ' Height now becomes the triangle height rounded to an integer (87 for a Width of
            ' 100), replacing ShapeHeight; OuterHeight and the height line use this value.
            Height = Convert.ToInt32(m_triangleHeight)

            ' All three side labels get the same value, since the sides are equal; the height
            ' label gets the second set of fraction parts.
            _fractionSide1.SetValues(myNumerator1, myDenominator1, mySideValue)
            _fractionSide2.SetValues(myNumerator1, myDenominator1, mySideValue)
            _fractionSide3.SetValues(myNumerator1, myDenominator1, mySideValue)
            _fractionHeight.SetValues(myNumerator2, myDenominator2, myHeightValue)
        End Sub

        Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
            _fractionSide1.Unit.Text = measurementUnit
            _fractionSide2.Unit.Text = measurementUnit
            _fractionSide3.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' The perimeter is three times side 1. In decimal modes it parses the label's
        ''' CardinalNumber text (12.3 gives 36.9) and leaves the numerator and denominator at 0. In
        ''' Common mode it sums the fractions and normalizes the result.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As Components.XFractionLabel
            Dim myNumerator As Integer
            Dim myDenominator As Integer
            Dim myResult As Fraction
            Dim myCardinalNumber As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    Dim myFraction As Decimal = CDec(_fractionSide1.CardinalNumber.Text)
                    myCardinalNumber = myFraction + myFraction + myFraction
                Case PerimeterAreaFractionalEnumeration.Common
                    Dim myFraction As New Fraction(_fractionSide1)
                    myResult = myFraction + myFraction + myFraction
                    myResult.Normalize(True)
                    myNumerator = myResult.Numerator
                    myDenominator = myResult.Denominator
                    myCardinalNumber = myResult.CardinalNumber
            End Select
            Dim myPerimeter As New XFractionLabel
            myPerimeter.SetValues(myNumerator, myDenominator, myCardinalNumber)
            Return myPerimeter
        End Function

        ''' <summary>
        ''' The area is side × height × one half. In decimal modes it is rounded to 2 places: 12.3 ×
        ''' 10.652 = 131.0196, halved gives 65.5098, shown as 65.51. Common mode multiplies
        ''' fractions by Fraction(1, 2, 0) and normalizes.
        ''' </summary>
        Public Overrides Function AcquireArea() As Components.XFractionLabel
            Dim myNumerator As Integer
            Dim myDenominator As Integer
            Dim myCardinalNumber As Decimal
            Select Case FractionalValues
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    Dim myArea As Decimal
                    myArea = CDec(_fractionSide1.CardinalNumber.Text) * CDec(_fractionHeight.CardinalNumber.Text)
                    myCardinalNumber = (myArea * 0.5)
                    myCardinalNumber = Math.Round(myCardinalNumber, 2)

                Case PerimeterAreaFractionalEnumeration.Common
                    Dim myFractionSide1 As New Fraction(_fractionSide1)
                    Dim myFractionHeight As New Fraction(_fractionHeight)
                    Dim myFraction0_5 As New Fraction(1, 2, 0)
                    Dim myArea As Fraction
                    myArea = myFractionSide1 * myFractionHeight * myFraction0_5
                    myArea.Normalize(True)
                    myNumerator = myArea.Numerator
                    myDenominator = myArea.Denominator
                    myCardinalNumber = myArea.CardinalNumber
            End Select
            Dim myAreaValue As New XFractionLabel
            myAreaValue.SetValues(myNumerator, myDenominator, myCardinalNumber)
            Return myAreaValue
        End Function

        ''' <summary>
        ''' A Nothing font falls back to Arial 12 regular. The lines take lineColor, and the height
        ''' line is dotted to set it apart from the sides.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
            If font Is Nothing Then
                font = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
            End If

            Me.LineColor = lineColor
            Me.Color = color

            _lineSide1.Color = lineColor
            _lineSide2.Color = lineColor
            _lineSide3.Color = lineColor
            _lineHeight.Color = lineColor
            _lineHeight.DashStyle = Drawing2D.DashStyle.Dot

            _fractionSide1.Update(font, reducedFont, color, keyColor)
            _fractionSide2.Update(font, reducedFont, color, keyColor)
            _fractionSide3.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The labels are measured first, because SetLocationLeft and SetLocationTop use their
        ''' Width and Height to position them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionSide1.CalculateDimensions()
            _fractionSide2.CalculateDimensions()
            _fractionSide3.CalculateDimensions()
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

        ''' <summary>
        ''' The base runs from left to left + Width, and the apex and height line sit at left +
        ''' Width \ 2 (integer division). With left 10 and Width 100, the apex is at x 60. The
        ''' labels are placed at 25 %, 30 % and 75 % of the width, offset by their own widths.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer)
            MyBase.Left = left

            _lineHeight.X1 = left + Width \ 2 - 0
            _lineHeight.X2 = left + Width \ 2 - 0
            _lineSide1.X1 = left
            _lineSide1.X2 = left + Width
            _lineSide2.X1 = left
            _lineSide2.X2 = left + Width \ 2 - 0
            _lineSide3.X1 = left + Width \ 2 - 0
            _lineSide3.X2 = left + Width

            _fractionHeight.SetHorizontalLeft(left + Width \ 2 - 0)
            _fractionSide1.SetHorizontalLeft(CInt(left + Width * 0.25 - _fractionSide1.Width))
            _fractionSide2.SetHorizontalLeft(CInt(left + Width * 0.3 - _fractionSide2.Width \ 2))
            _fractionSide3.SetHorizontalLeft(CInt(left + Width * 0.75))
        End Sub

        ''' <summary>
        ''' The base and the lower ends of the sides use top + m_triangleHeight, and the apex uses
        ''' top. Two labels are centered at 40 % of the triangle height, one sits with its bottom
        ''' edge on the base, and the height label is centered at 70 % of Height.
        ''' </summary>
        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.Top = top

            _lineSide1.Y1 = top + m_triangleHeight
            _lineSide1.Y2 = top + m_triangleHeight
            _lineSide2.Y1 = top + m_triangleHeight
            _lineSide2.Y2 = top
            _lineHeight.Y1 = top
            _lineHeight.Y2 = top + Height
            _lineSide3.Y1 = top
            _lineSide3.Y2 = top + m_triangleHeight

            _fractionHeight.SetLocationTop(CInt(top + Height * 0.7 - _fractionHeight.Height \ 2))
            _fractionSide1.SetLocationTop(CInt(top + m_triangleHeight * 0.4 - _fractionSide1.Height \ 2))
            _fractionSide2.SetLocationTop(top + m_triangleHeight - CInt(_fractionSide2.Height))
            _fractionSide3.SetLocationTop(CInt(top + m_triangleHeight * 0.4 - _fractionSide3.Height \ 2))
        End Sub


        ''' <summary>
        ''' Shifts the base position and every line and label by the same amount, so the layout from
        ''' SetLocationLeft stays intact.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.Left = MyBase.Left + leftAdjustment
            _lineSide1.AdjustLocationLeft(leftAdjustment)
            _lineSide2.AdjustLocationLeft(leftAdjustment)
            _lineSide3.AdjustLocationLeft(leftAdjustment)
            _lineHeight.AdjustLocationLeft(leftAdjustment)
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionSide1.AdjustLocationLeft(leftAdjustment)
            _fractionSide2.AdjustLocationLeft(leftAdjustment)
            _fractionSide3.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving all parts together.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.Top = MyBase.Top + topAdjustment
            _lineSide1.AdjustLocationTop(topAdjustment)
            _lineSide2.AdjustLocationTop(topAdjustment)
            _lineSide3.AdjustLocationTop(topAdjustment)
            _lineHeight.AdjustLocationTop(topAdjustment)
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionSide1.AdjustLocationTop(topAdjustment)
            _fractionSide2.AdjustLocationTop(topAdjustment)
            _fractionSide3.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Recolors the shape and all four labels; the lines keep lineColor.
        ''' </summary>
        Public Overrides Sub SetColor(color As Color)
            MyBase.Color = color
            _fractionHeight.SetColor(color)
            _fractionSide1.SetColor(color)
            _fractionSide2.SetColor(color)
            _fractionSide3.SetColor(color)
        End Sub

        ''' <summary>
        ''' The sides and their labels are always drawn; the height line and height label appear
        ''' only when this is an area task and ShowHeightForArea is set.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide3.Draw(graphics, offsetLeft, offsetTop, zoom)

            _fractionSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _fractionSide3.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)


            If IsAreaTask AndAlso ShowHeightForArea Then
                _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
                _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End Sub

        Public Overrides Function Clone() As Object
            ' Each line and label is cloned so that the copy can be repositioned or recolored
            ' without changing the original shape.
            Dim copy As ShapeTriangleEquilateral = DirectCast(MemberwiseClone(), ShapeTriangleEquilateral)

            copy._lineSide1 = DirectCast(_lineSide1.Clone(), XLine)
            copy._lineSide2 = DirectCast(_lineSide2.Clone(), XLine)
            copy._lineSide3 = DirectCast(_lineSide3.Clone(), XLine)
            copy._lineHeight = DirectCast(_lineHeight.Clone(), XLine)

            copy._fractionHeight = DirectCast(_fractionHeight.Clone(), XFractionLabel)
            copy._fractionSide1 = DirectCast(_fractionSide1.Clone(), XFractionLabel)
            copy._fractionSide2 = DirectCast(_fractionSide2.Clone(), XFractionLabel)
            copy._fractionSide3 = DirectCast(_fractionSide3.Clone(), XFractionLabel)

            Return copy
        End Function

    End Class
#End Region

End Namespace
