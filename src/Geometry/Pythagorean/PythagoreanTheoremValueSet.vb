Imports System.Xml

Namespace Geometry.Pythagorean
    ''' <summary>
    ''' One right triangle: its two legs, the side the student finds and the unit. Saved and loaded
    ''' as properties under the "General" group.
    ''' </summary>
    Public Class PythagoreanTheoremValueSet
        Inherits GeneralValueSet

        ''' <summary>
        ''' Where the right angle stands: bottom left (RightTriangle) or bottom right.
        ''' </summary>
        Public Enum PythagoreanShapeTypes
            RightTriangle
            RightTriangleFlip
        End Enum

        ''' <summary>
        ''' The side left for the student to find.
        ''' </summary>
        Public Enum PythagoreanMissingSides
            Base
            Height
            Hypotenuse
        End Enum

        <ComponentModel.Browsable(True)>
        Public Property ShapeType As PythagoreanShapeTypes

        ''' <summary>
        ''' The horizontal leg.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Base As Integer

        ''' <summary>
        ''' The vertical leg.
        ''' </summary>
        <ComponentModel.Browsable(True)>
        Public Property Height As Integer

        <ComponentModel.Browsable(True)>
        Public Property MissingSide As PythagoreanMissingSides

        <ComponentModel.Browsable(True)>
        Public Property MeasurementUnit As String = String.Empty

        ''' <summary>
        ''' The side opposite the right angle, from the two legs.
        ''' </summary>
        Public ReadOnly Property Hypotenuse As Decimal
            Get
                Return CDec(Math.Sqrt(CDbl(Base) * Base + CDbl(Height) * Height))
            End Get
        End Property

    End Class
End Namespace
