Imports ZallaLor.MathResourceStudio6.Components

Namespace Geometry

''' <summary>
''' The common part of the parallelogram and the trapezoid: four corners inside the Width by Height
''' box, a base, a top, slanted sides and a dashed height. Base, top and height are the pixel sizes
''' times ValuesAdjustment, rounded to whole numbers (None) or tenths; the slanted sides follow by
''' Pythagoras and so are rounded to 2 or 3 places.
''' </summary>
Public MustInherit Class ShapeQuadrilateral
    Inherits Shape

    Private _labelBase As New XFractionLabel
    Private _labelTop As New XFractionLabel
    Private _labelSide1 As New XFractionLabel
    Private _labelSide2 As New XFractionLabel
    Private _labelHeight As New XFractionLabel
    ''' <summary>
    ''' Corners from the box's top left: bottom left, top left, top right, bottom right.
    ''' </summary>
    Private _corners(3) As Point
    Protected BaseValue As Decimal
    Protected TopValue As Decimal
    Protected SideValue As Decimal
    Protected HeightValue As Decimal

    ''' <summary>
    ''' How far in from the left the top edge starts and how long it is, in pixels of a box of
    ''' the given size.
    ''' </summary>
    Protected MustOverride Function GetTopEdge(ByVal width As Integer, ByVal height As Integer) As Point
    ''' <summary>
    ''' Whether the top edge is labelled (it differs from the base).
    ''' </summary>
    Protected MustOverride ReadOnly Property ShowsTop As Boolean

    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))
        Width = valueSet.ShapeWidth
        Height = valueSet.ShapeHeight
        FractionalValues = valueSet.FractionalValues

        Dim topEdge As Point = GetTopEdge(Width, Height)
        Dim bottomLength As Integer = If(ShowsTop, Width, Width - topEdge.X)
        _corners(0) = New Point(0, Height)
        _corners(1) = New Point(topEdge.X, 0)
        _corners(2) = New Point(topEdge.X + topEdge.Y, 0)
        _corners(3) = New Point(bottomLength, Height)

        Dim places As Integer = If(FractionalValues = PerimeterAreaFractionalEnumeration.None, 0, 1)
        Dim slantPlaces As Integer = If(FractionalValues = PerimeterAreaFractionalEnumeration.None, 2, 3)
        BaseValue = Math.Round(bottomLength * valueSet.ValuesAdjustment, places)
        TopValue = Math.Round(topEdge.Y * valueSet.ValuesAdjustment, places)
        HeightValue = Math.Round(Height * valueSet.ValuesAdjustment, places)
        Dim run As Decimal = Math.Round(topEdge.X * valueSet.ValuesAdjustment, places)
        ' The legs of the trapezoid each take half of what the base has over the top.
        If ShowsTop Then run = (BaseValue - TopValue) / 2
        SideValue = Math.Round(CDec(Math.Sqrt(CDbl(HeightValue * HeightValue + run * run))), slantPlaces)

        SetLabel(_labelBase, BaseValue)
        SetLabel(_labelTop, TopValue)
        SetLabel(_labelSide1, SideValue)
        SetLabel(_labelSide2, SideValue)
        SetLabel(_labelHeight, HeightValue)
    End Sub

    ''' <summary>
    ''' Decimals as they are, or as a whole number and fraction in Common mode.
    ''' </summary>
    Private Sub SetLabel(ByVal label As XFractionLabel, ByVal value As Decimal)
        If FractionalValues = PerimeterAreaFractionalEnumeration.Common Then
            Dim fraction As New Fractions.Fraction(value, False)
            fraction.Normalize(True)
            label.SetValues(fraction.Numerator, fraction.Denominator, fraction.CardinalNumber)
        Else
            label.SetValues(0, 0, value)
        End If
    End Sub

    Protected Function MakeLabel(ByVal value As Decimal) As XFractionLabel
        Dim label As New XFractionLabel
        SetLabel(label, value)
        Return label
    End Function

    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        For Each label As XFractionLabel In Labels()
            label.Unit.Text = measurementUnit
        Next
    End Sub

    Private Function Labels() As XFractionLabel()
        Return New XFractionLabel() {_labelBase, _labelTop, _labelSide1, _labelSide2, _labelHeight}
    End Function

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        Me.LineColor = lineColor
        Me.Color = color
        For Each label As XFractionLabel In Labels()
            label.Update(font, reducedFont, color, keyColor)
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        For Each label As XFractionLabel In Labels()
            label.CalculateDimensions()
        Next
        OuterWidth = Width
        OuterHeight = Height
    End Sub

    ''' <summary>
    ''' Base label inside the bottom edge, top label inside the top edge, side labels outside the
    ''' middles of the slanted edges and the height label beside the dashed height, which drops from
    ''' the top left corner.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        _labelBase.SetHorizontalLeft(left + (_corners(0).X + _corners(3).X) \ 2 - _labelBase.Width \ 2)
        _labelTop.SetHorizontalLeft(left + (_corners(1).X + _corners(2).X) \ 2 - _labelTop.Width \ 2)
        _labelSide1.SetHorizontalLeft(left + (_corners(0).X + _corners(1).X) \ 2 - _labelSide1.Width)
        _labelSide2.SetHorizontalLeft(left + (_corners(2).X + _corners(3).X) \ 2 + 4)
        _labelHeight.SetHorizontalLeft(left + _corners(1).X + 2)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        _labelBase.SetLocationTop(top + Height - _labelBase.Height - 2)
        _labelTop.SetLocationTop(top + 2)
        _labelSide1.SetLocationTop(top + Height \ 2 - _labelSide1.Height \ 2)
        _labelSide2.SetLocationTop(top + Height \ 2 - _labelSide2.Height \ 2)
        _labelHeight.SetLocationTop(top + Height \ 2 - _labelHeight.Height \ 2)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
        For Each label As XFractionLabel In Labels()
            label.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
        For Each label As XFractionLabel In Labels()
            label.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    Public Overrides Sub SetColor(ByVal color As Color)
        Me.Color = color
        For Each label As XFractionLabel In Labels()
            label.SetColor(color)
        Next
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim points(3) As PointF
        For i As Integer = 0 To 3
            points(i) = New PointF((Left + _corners(i).X) * zoom - offsetLeft, (Top + _corners(i).Y) * zoom - offsetTop)
        Next
        Using myPen As New Pen(LineColor, 1.0F * zoom)
            graphics.DrawPolygon(myPen, points)
        End Using
        _labelBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _labelSide1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If ShowsTop Then
            _labelTop.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _labelSide2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
        ' The height is needed for the area only.
        If IsAreaTask AndAlso ShowHeightForArea Then
            Using dashPen As New Pen(LineColor, 1.0F * zoom)
                dashPen.DashStyle = Drawing2D.DashStyle.Dash
                graphics.DrawLine(dashPen, points(1).X, points(1).Y, points(1).X, points(0).Y)
            End Using
            _labelHeight.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    Public Overrides Function Clone() As Object
        Dim shape As ShapeQuadrilateral = DirectCast(MemberwiseClone(), ShapeQuadrilateral)
        shape._corners = CType(_corners.Clone, Point())
        shape._labelBase = DirectCast(_labelBase.Clone, XFractionLabel)
        shape._labelTop = DirectCast(_labelTop.Clone, XFractionLabel)
        shape._labelSide1 = DirectCast(_labelSide1.Clone, XFractionLabel)
        shape._labelSide2 = DirectCast(_labelSide2.Clone, XFractionLabel)
        shape._labelHeight = DirectCast(_labelHeight.Clone, XFractionLabel)
        Return shape
    End Function

End Class

''' <summary>
''' A parallelogram leaning right by half its height: base times height for the area, twice base
''' plus side for the perimeter.
''' </summary>
Public Class ShapeParallelogram
    Inherits ShapeQuadrilateral

    Public Sub New()
        Name = "parallelogram"
    End Sub

    Protected Overrides Function GetTopEdge(ByVal width As Integer, ByVal height As Integer) As Point
        Return New Point(height \ 2, width - height \ 2)
    End Function

    Protected Overrides ReadOnly Property ShowsTop As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Return MakeLabel(2 * BaseValue + 2 * SideValue)
    End Function

    Public Overrides Function AcquireArea() As XFractionLabel
        Return MakeLabel(BaseValue * HeightValue)
    End Function

End Class

''' <summary>
''' An isosceles trapezoid whose top is half the base: half the sum of the parallel sides times
''' the height for the area, both bases and both legs for the perimeter.
''' </summary>
Public Class ShapeTrapezoid
    Inherits ShapeQuadrilateral

    Public Sub New()
        Name = "trapezoid"
    End Sub

    Protected Overrides Function GetTopEdge(ByVal width As Integer, ByVal height As Integer) As Point
        Return New Point(width \ 4, width - 2 * (width \ 4))
    End Function

    Protected Overrides ReadOnly Property ShowsTop As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function AcquirePerimeter() As XFractionLabel
        Return MakeLabel(BaseValue + TopValue + 2 * SideValue)
    End Function

    Public Overrides Function AcquireArea() As XFractionLabel
        Return MakeLabel((BaseValue + TopValue) / 2 * HeightValue)
    End Function

End Class

End Namespace
