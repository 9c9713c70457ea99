''' <summary>
''' Empty class with no members, state or behavior.
''' </summary>
Public Class MagicSquaresEditor

End Class
