''' <summary>
''' One pictorial addition: two groups of the same picture, Value1 and Value2 copies, and their sum.
''' </summary>
Public Class PictorialAdditionValueSet
    Implements ICloneable

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property MyImage As Image

    Public ReadOnly Property Solution As Integer
        Get
            Return Value1 + Value2
        End Get
    End Property

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString(Globalization.CultureInfo.CurrentCulture)
    End Function

    ''' <summary>The picture is shared with the copy; it is never changed in place.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
