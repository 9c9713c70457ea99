''' <summary>
''' One distinct value of a MeanMedianMode set and how many times it repeats after its first
''' occurrence (0 for a value that occurs once).
''' </summary>
Public Class ModeValue
    Implements ICloneable

    Public Property Value As Decimal
    Public Property Occurrences As Integer

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
