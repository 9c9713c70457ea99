Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' One Sudoku cell as saved: its digit (Value) and whether it is hidden and shown only on the
''' answer key (IsAnswer). TCollection.ReadXml creates it by the name "SudokuDataItem".
''' </summary>
Public Class SudokuDataItem
    Implements IWriteRead, ICloneable

    Public Property Value As String = String.Empty
    Public Property IsAnswer As Boolean

    Public Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        myWriter.WriteStartElement("item")
        myWriter.WriteAttributeString("value", Value)
        myWriter.WriteAttributeString("isAnswer", IsAnswer.ToString())
        myWriter.WriteEndElement()
        Return myWriter
    End Function

    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        Value = myIterator.Current.GetAttribute("value", String.Empty)
        IsAnswer = CBool(myIterator.Current.GetAttribute("isAnswer", String.Empty))
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class
