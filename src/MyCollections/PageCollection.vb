Imports System.Collections.ObjectModel

''' <summary>
''' The laid-out pages of a document, first page first.
''' </summary>
Public Class PageCollection
    Inherits Collection(Of Page)
End Class
