Imports ZallaLor.MathResourceStudio6.Components

Namespace Geometry.Pythagorean
    ''' <summary>
    ''' A right triangle with the right angle at bottom left: the height on the left, the base along
    ''' the bottom and the hypotenuse from top left to bottom right. The two given sides carry their
    ''' lengths; the missing side carries a question mark.
    ''' </summary>
    Public Class ShapeTriangleRight
        Inherits Shape

        ''' <summary>
        ''' The longer leg is drawn this long, in hundredths of an inch.
        ''' </summary>
        Private Const LongerLegSize As Integer = 150
        ''' <summary>
        ''' Side of the small square that marks the right angle, in the same units as LongerLegSize;
        ''' the mark is drawn inside the triangle at the corner.
        ''' </summary>
        Private Const MarkSize As Integer = 8

        ''' <summary>
        ''' Kept so SetSide, AcquireValueForMissingSide and SetMeasurementUnit can check
        ''' MissingSide, so SetValues must run before any of them.
        ''' </summary>
        Private m_valueSet As PythagoreanTheoremValueSet
        ''' <summary>
        ''' The drawn lengths of the two legs after scaling; only the longer leg comes out at
        ''' exactly LongerLegSize.
        ''' </summary>
        Private m_triangleWidth As Integer
        Private m_triangleHeight As Integer
        Private m_fractionBase As New XFractionLabel
        Private m_fractionHeight As New XFractionLabel
        Private m_fractionHypotenuse As New XFractionLabel
        Private m_lineBase As New XLine
        Private m_lineSide As New XLine
        Private m_lineHypotenuse As New XLine
        Private m_lineMarkVertical As New XLine
        Private m_lineMarkHorizontal As New XLine

        Public Sub New()
            Name = "triangleRight"
        End Sub

        ''' <summary>
        ''' True when the right angle stands at bottom right.
        ''' </summary>
        Protected Overridable ReadOnly Property Flipped As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Sub SetValues(valueSet As PythagoreanTheoremValueSet)
            m_valueSet = valueSet
            ' The scale makes the longer leg LongerLegSize whatever the real lengths. For example,
            ' Base 9 and Height 12 give 150 / 12 = 12.5, so the width is CInt(112.5) = 112
            ' (rounded to even) and the height is 150. Math.Max(1, ...) avoids dividing by zero
            ' when both legs are 0.
            Dim scale As Double = LongerLegSize / Math.Max(1, Math.Max(valueSet.Base, valueSet.Height))
            m_triangleWidth = CInt(valueSet.Base * scale)
            m_triangleHeight = CInt(valueSet.Height * scale)
            SetSide(m_fractionBase, valueSet.Base, PythagoreanTheoremValueSet.PythagoreanMissingSides.Base)
            SetSide(m_fractionHeight, valueSet.Height, PythagoreanTheoremValueSet.PythagoreanMissingSides.Height)
            ' The hypotenuse is worked out from the legs, so it is whole for the scaled triples
            ' the exercise set generates (6 and 8 give 10).
            SetSide(m_fractionHypotenuse, valueSet.Hypotenuse, PythagoreanTheoremValueSet.PythagoreanMissingSides.Hypotenuse)
        End Sub

        Private Sub SetSide(label As XFractionLabel, value As Decimal, side As PythagoreanTheoremValueSet.PythagoreanMissingSides)
            ' Numerator and denominator 0 give a plain number with no fraction part.
            label.SetValues(0, 0, value)
            ' Only the shown text changes; the label still holds the real length.
            If m_valueSet.MissingSide = side Then label.CardinalNumber.Text = "?"
        End Sub

        ''' <summary>
        ''' The missing side's length, rounded to hundredths when it is not whole.
        ''' </summary>
        Public Overrides Function AcquireValueForMissingSide() As XFractionLabel
            Dim value As Decimal
            ' Case Else covers Hypotenuse, the only side not stored as a whole number; rounding to
            ' 2 places clears any leftover digits from the square root.
            Select Case m_valueSet.MissingSide
                Case PythagoreanTheoremValueSet.PythagoreanMissingSides.Base : value = m_valueSet.Base
                Case PythagoreanTheoremValueSet.PythagoreanMissingSides.Height : value = m_valueSet.Height
                Case Else : value = Math.Round(m_valueSet.Hypotenuse, 2)
            End Select
            ' A new label, not one of the drawn ones, so the answer carries neither the question
            ' mark nor a unit.
            Dim answer As New XFractionLabel
            answer.SetValues(0, 0, value)
            Return answer
        End Function

        ''' <summary>
        ''' The missing side shows only its question mark, without a unit.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(measurementUnit As String)
            ' Each label is paired with the side it shows, so the missing one can be told apart.
            For Each pair In {(m_fractionBase, PythagoreanTheoremValueSet.PythagoreanMissingSides.Base),
                              (m_fractionHeight, PythagoreanTheoremValueSet.PythagoreanMissingSides.Height),
                              (m_fractionHypotenuse, PythagoreanTheoremValueSet.PythagoreanMissingSides.Hypotenuse)}
                pair.Item1.Unit.Text = If(m_valueSet.MissingSide = pair.Item2, String.Empty, measurementUnit)
            Next
        End Sub

        ''' <summary>
        ''' Lines take lineColor while labels take the text and key colors, so the outline and the
        ''' numbers can differ in color.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
            Me.Color = color
            Me.LineColor = lineColor
            For Each line As XLine In {m_lineBase, m_lineSide, m_lineHypotenuse, m_lineMarkVertical, m_lineMarkHorizontal}
                line.Color = lineColor
            Next
            m_fractionBase.Update(font, reducedFont, color, keyColor)
            m_fractionHeight.Update(font, reducedFont, color, keyColor)
            m_fractionHypotenuse.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The triangle with room for the height label beside its vertical side, the hypotenuse
        ''' label beyond its slope and the base label below.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            ' The labels are measured first because Width and Height below depend on their sizes,
            ' so the fonts from RefreshStructureFormat must already be set.
            m_fractionBase.CalculateDimensions()
            m_fractionHeight.CalculateDimensions()
            m_fractionHypotenuse.CalculateDimensions()
            ' The same sum holds when flipped, with the two margins swapped. For example, a height
            ' label 30 wide, a triangle 112 wide and a hypotenuse label 40 wide give 30 + 4 + 112
            ' + 20 + 4 = 170.
            Width = m_fractionHeight.Width + 4 + m_triangleWidth + m_fractionHypotenuse.Width \ 2 + 4
            ' The hypotenuse label sits above the triangle's top, and the base label sits 2 below
            ' the base.
            Height = m_fractionHypotenuse.Height + m_triangleHeight + m_fractionBase.Height + 2
            OuterWidth = Width
            OuterHeight = Height
        End Sub

        ''' <summary>
        ''' The left edge of the triangle itself.
        ''' </summary>
        Private Function TriangleLeft() As Integer
            ' When flipped, the left margin holds the half of the hypotenuse label that reaches
            ' past the slope, and the height label moves to the right side.
            If Flipped Then Return Left + m_fractionHypotenuse.Width \ 2 + 4
            Return Left + m_fractionHeight.Width + 4
        End Function

        Public Overrides Sub SetLocationLeft(left As Integer)
            Me.Left = left
            Dim x0 As Integer = TriangleLeft()
            Dim x1 As Integer = x0 + m_triangleWidth
            ' The right angle's corner, and the far end of the base.
            Dim corner As Integer = If(Flipped, x1, x0)
            ' The right-angle mark is drawn from the corner toward the inside of the triangle:
            ' rightward normally, leftward when flipped.
            Dim direction As Integer = If(Flipped, -1, 1)
            m_lineBase.X1 = x0 : m_lineBase.X2 = x1
            m_lineSide.X1 = corner : m_lineSide.X2 = corner
            ' With Y1 = y0 and Y2 = y1 from SetLocationTop, the hypotenuse runs from the top of
            ' the vertical leg down to the far end of the base.
            m_lineHypotenuse.X1 = corner : m_lineHypotenuse.X2 = If(Flipped, x0, x1)
            ' This vertical stroke and the horizontal one, with the tops set in SetLocationTop,
            ' close a MarkSize square against the two legs.
            m_lineMarkVertical.X1 = corner + direction * MarkSize : m_lineMarkVertical.X2 = m_lineMarkVertical.X1
            m_lineMarkHorizontal.X1 = corner : m_lineMarkHorizontal.X2 = corner + direction * MarkSize

            ' The base label is centred under the base.
            m_fractionBase.SetHorizontalLeft(x0 + m_triangleWidth \ 2 - m_fractionBase.Width \ 2)
            If Flipped Then
                m_fractionHeight.SetHorizontalLeft(x1 + 4)
                ' The label's right edge is on the slope's midpoint, and its bottom edge is there
                ' too (see SetLocationTop), so it sits up and to the left, outside the triangle.
                m_fractionHypotenuse.SetHorizontalLeft(x0 + m_triangleWidth \ 2 - m_fractionHypotenuse.Width)
            Else
                m_fractionHeight.SetHorizontalLeft(x0 - 4 - m_fractionHeight.Width)
                ' Unflipped, the label starts at the slope's midpoint and rises above it, so it
                ' stays outside the triangle on the right.
                m_fractionHypotenuse.SetHorizontalLeft(x0 + m_triangleWidth \ 2)
            End If
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            Me.Top = top
            ' The triangle starts below the hypotenuse label's height, which matches the room
            ' reserved in CalculateDimensions.
            Dim y0 As Integer = top + m_fractionHypotenuse.Height
            Dim y1 As Integer = y0 + m_triangleHeight
            m_lineBase.Y1 = y1 : m_lineBase.Y2 = y1
            m_lineSide.Y1 = y0 : m_lineSide.Y2 = y1
            m_lineHypotenuse.Y1 = y0 : m_lineHypotenuse.Y2 = y1
            m_lineMarkVertical.Y1 = y1 - MarkSize : m_lineMarkVertical.Y2 = y1
            m_lineMarkHorizontal.Y1 = y1 - MarkSize : m_lineMarkHorizontal.Y2 = y1 - MarkSize

            m_fractionBase.SetLocationTop(y1 + 2)
            ' The height label is centred vertically beside the vertical leg.
            m_fractionHeight.SetLocationTop(y0 + m_triangleHeight \ 2 - m_fractionHeight.Height \ 2)
            m_fractionHypotenuse.SetLocationTop(y0 + m_triangleHeight \ 2 - m_fractionHypotenuse.Height)
        End Sub

        ''' <summary>
        ''' The pieces are shifted by the offset, not laid out again, so their places relative to
        ''' each other are kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            Left += leftAdjustment
            For Each line As XLine In {m_lineBase, m_lineSide, m_lineHypotenuse, m_lineMarkVertical, m_lineMarkHorizontal}
                line.AdjustLocationLeft(leftAdjustment)
            Next
            m_fractionBase.AdjustLocationLeft(leftAdjustment)
            m_fractionHeight.AdjustLocationLeft(leftAdjustment)
            m_fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            Top += topAdjustment
            For Each line As XLine In {m_lineBase, m_lineSide, m_lineHypotenuse, m_lineMarkVertical, m_lineMarkHorizontal}
                line.AdjustLocationTop(topAdjustment)
            Next
            m_fractionBase.AdjustLocationTop(topAdjustment)
            m_fractionHeight.AdjustLocationTop(topAdjustment)
            m_fractionHypotenuse.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Only the labels change here; the lines keep the color from RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetColor(color As Color)
            Me.Color = color
            m_fractionBase.SetColor(color)
            m_fractionHeight.SetColor(color)
            m_fractionHypotenuse.SetColor(color)
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' The lines are drawn first so the labels appear over them.
            For Each line As XLine In {m_lineBase, m_lineSide, m_lineHypotenuse, m_lineMarkVertical, m_lineMarkHorizontal}
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
            m_fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares the lines and labels, so each one is cloned to let the copy
            ' be moved without moving the original; m_valueSet stays shared.
            Dim triangle As ShapeTriangleRight = CType(MemberwiseClone(), ShapeTriangleRight)
            triangle.m_lineBase = CType(m_lineBase.Clone(), XLine)
            triangle.m_lineSide = CType(m_lineSide.Clone(), XLine)
            triangle.m_lineHypotenuse = CType(m_lineHypotenuse.Clone(), XLine)
            triangle.m_lineMarkVertical = CType(m_lineMarkVertical.Clone(), XLine)
            triangle.m_lineMarkHorizontal = CType(m_lineMarkHorizontal.Clone(), XLine)
            triangle.m_fractionBase = CType(m_fractionBase.Clone(), XFractionLabel)
            triangle.m_fractionHeight = CType(m_fractionHeight.Clone(), XFractionLabel)
            triangle.m_fractionHypotenuse = CType(m_fractionHypotenuse.Clone(), XFractionLabel)
            Return triangle
        End Function

    End Class

    ''' <summary>
    ''' The same right triangle with the right angle at bottom right.
    ''' </summary>
    Public Class ShapeTriangleRightFlip
        Inherits ShapeTriangleRight

        Public Sub New()
            Name = "triangleRightFlip"
        End Sub

        Protected Overrides ReadOnly Property Flipped As Boolean
            Get
                ' Returning True mirrors TriangleLeft and SetLocationLeft, so the right angle and
                ' the height label move to the right.
                Return True
            End Get
        End Property

    End Class
End Namespace
