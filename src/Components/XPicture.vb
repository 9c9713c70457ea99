Namespace Components

    ''' <summary>
    ''' An image drawn into the box Left, Top, Width, Height (page units), stretched to fit.
    ''' Alignment ("Left", "Center", "Right") records how the owner placed it.
    ''' </summary>
    Public Class XPicture
        Implements ICloneable, IDisposable

        Public Property Image As Image
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Visible As Boolean = True
        Public Property Alignment As String = "Left"

        ''' <summary>
        ''' Zoom comes before the offsets here, unlike XLabel.Draw.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If Me.Image Is Nothing Then Exit Sub
            graphics.DrawImage(Me.Image, Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)
        End Sub

        ''' <summary>
        ''' The copy gets its own image, so disposing one leaves the other intact.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As XPicture = CType(Me.MemberwiseClone(), XPicture)
            If Me.Image IsNot Nothing Then myClone.Image = CType(Me.Image.Clone(), Image)
            Return myClone
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Me.Image IsNot Nothing Then
                Me.Image.Dispose()
                Me.Image = Nothing
            End If
        End Sub

    End Class

End Namespace
