Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' An object that saves itself as XML and reads itself back from the element WriteXml wrote.
''' </summary>
Public Interface IWriteRead
    Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter
    Sub ReadXml(ByVal myIterator As XPathNodeIterator)
End Interface
