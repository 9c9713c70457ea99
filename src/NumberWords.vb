' Wraps a NumberWord collection, delegating XML save and load to it and cloning it so that copies
' don't share the list.
Imports System.Xml
Imports System.Xml.XPath

Public Class NumberWords
    Implements System.ICloneable

    Public Numbers As New MyCollections.TCollection(Of NumberWord)

#Region "File"
    Public Function WriteProperties(myWriter As XmlTextWriter, prefix As String) As XmlTextWriter
        ' A missing writer yields Nothing, with nothing written.
        If myWriter Is Nothing Then Return Nothing
        myWriter = Numbers.WriteXml(myWriter, prefix)
        Return myWriter
    End Function

    Public Sub ReadProperties(myIterator As XPathNodeIterator, prefix As String)
        If myIterator Is Nothing Then Exit Sub
        Numbers.ReadXml(myIterator, prefix, "NumberWord")
    End Sub
#End Region
#Region "Clone"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim numWordsClone As NumberWords = CType(Me.MemberwiseClone, NumberWords)
        ' MemberwiseClone shares the Numbers reference, so assigning a cloned collection keeps
        ' changes to the copy's list out of the original.
        numWordsClone.Numbers = CType(Numbers.Clone, MyCollections.TCollection(Of NumberWord))
        Return numWordsClone
    End Function
#End Region
End Class
