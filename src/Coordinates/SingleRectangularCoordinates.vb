Namespace Coordinates
''' <summary>
''' Exercise set of single-quadrant coordinate grids: each exercise shows lettered points on a grid
''' with a table of their coordinates, to identify (the table asks) or to plot (the table gives).
''' </summary>
Public Class SingleRectangularCoordinates
    Inherits CoordinatePointsSet(Of SingleRectangularCoordinatesValueSet, SingleRectangularCoordinate, SingleRectangularCoordinatesExercise)

    Public Sub New()
        MyBase.New("Coordinates.SingleRectangularCoordinates", "Single Rectangular Coordinates", False)
    End Sub

End Class
End Namespace
