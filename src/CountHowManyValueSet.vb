''' <summary>
''' One counting exercise: how many copies of the picture the table shows.
''' </summary>
Public Class CountHowManyValueSet
    Implements ICloneable

    Public Property CountHowManyValue As Integer
    Public Property MyImage As Image

    ''' <summary>The picture is shared with the copy; it is never changed in place.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
