Namespace Coordinates
''' <summary>
''' Exercise set of four-quadrant coordinate grids: each exercise shows lettered points on a grid
''' with a table of their coordinates, to identify (the table asks) or to plot (the table gives).
''' </summary>
Public Class RectangularCoordinates
    Inherits CoordinatePointsSet(Of RectangularCoordinatesValueSet, RectangularCoordinate, RectangularCoordinatesExercise)

    Public Sub New()
        MyBase.New("Coordinates.RectangularCoordinates", "Rectangular Coordinates", True)
    End Sub

End Class
End Namespace
