' Holds one cell's integer value and whether it is a hint.
Imports System.Xml.XPath
Public Class MagicSquaresNumber

    Public Property Value As Integer

    Public Property IsHint As Boolean
End Class
