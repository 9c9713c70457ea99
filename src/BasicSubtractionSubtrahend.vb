''' <summary>
''' Settings for the subtrahend of a basic subtraction: the same value range (0 to 9999, default 1 to 9)
''' and distribution as the second addend of a basic addition.
''' </summary>
Public Class BasicSubtractionSubtrahend : Inherits BasicAdditionAddend2
End Class
