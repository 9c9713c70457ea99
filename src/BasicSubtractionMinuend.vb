''' <summary>
''' Settings for the minuend of a basic subtraction: the same value range (0 to 99999, default 1 to 9)
''' and distribution as the first addend of a basic addition.
''' </summary>
Public Class BasicSubtractionMinuend : Inherits BasicAdditionAddend1
End Class
