' Defines the abstract shape used by the Pythagorean exercise. Subclasses take a value set, supply
' the answer for the missing side, then format, measure, position, move, recolour, clone and draw
' themselves. The exercise calls SetValues before AcquireValueForMissingSide, and it calls
' CalculateDimensions before reading Width and Height for its own layout.
Imports ZallaLor.MathResourceStudio6.Components

Namespace Geometry.Pythagorean
    Public MustInherit Class Shape
        Implements ICloneable

        Public Property Name As String
        Public Property OuterWidth As Integer
        Public Property OuterHeight As Integer

        ''' <summary>
        ''' The exercise reads Width for its content width and Height for stacking the answer row
        ''' beneath the shape.
        ''' </summary>
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer

        ''' <summary>
        ''' Both colours default to black until RefreshStructureFormat or SetColor changes them.
        ''' </summary>
        Public Property Color As Color = Color.Black
        Public Property LineColor As Color = Color.Black

        Public MustOverride Sub SetValues(valueSet As PythagoreanTheoremValueSet)
        Public MustOverride Function AcquireValueForMissingSide() As Components.XFractionLabel

        Public MustOverride Sub SetMeasurementUnit(measurementUnit As String)
        Public MustOverride Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
        Public MustOverride Sub CalculateDimensions()
        Public MustOverride Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Public MustOverride Function Clone() As Object Implements ICloneable.Clone
        Public MustOverride Sub SetLocationLeft(ByVal left As Integer)
        Public MustOverride Sub SetLocationTop(ByVal top As Integer)
        Public MustOverride Sub AdjustLocationLeft(leftAdjustment As Integer)
        Public MustOverride Sub AdjustLocationTop(topAdjustment As Integer)
        Public MustOverride Sub SetColor(color As Color)

    End Class
End Namespace
