Namespace Components

    ''' <summary>
    ''' The outline of a box in page units, drawn in Color with a pen one unit wide.
    ''' </summary>
    Public Class XRectangle
        Implements ICloneable

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Color As Color = Color.Black

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            Using myPen As New Pen(Me.Color, zoom)
                graphics.DrawRectangle(myPen, Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)
            End Using
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

    End Class

End Namespace
