''' <summary>
''' The right-hand side of a Cube. Nothing draws it: Cube.Draw draws the face and the top only.
''' </summary>
Public Class CubeSide
End Class
