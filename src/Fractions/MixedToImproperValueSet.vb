Namespace Fractions
''' <summary>
''' One conversion exercise: the MixedNumber and the direction. With MixedToImproper the mixed
''' number is given and the improper fraction is the answer, otherwise the other way round.
''' </summary>
Public Class MixedToImproperValueSet

    Public Property MixedNumber As Fraction
    Public Property MixedToImproper As Boolean

End Class
End Namespace
