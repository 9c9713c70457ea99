' A named label that can be copied and saved to or loaded from XML as a single "dataLabel" element
' holding a "name" attribute.
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeALineGraph
Public Class DataLabel
    Implements ICloneable

    Private _name As String = String.Empty

    Public Property Name() As String
        Get
            Return Me._name
        End Get

        Set(ByVal value As String)
            Me._name = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because the only field is an immutable string.
        Dim b As DataLabel = DirectCast(Me.MemberwiseClone, DataLabel)
        Return b
    End Function

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("dataLabel")
            writer.WriteAttributeString("name", Me.Name)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' The name comes from the current node's first attribute, which is where WriteXml puts
            ' "name". A null iterator leaves the name unchanged.
            iterator.Current.MoveToFirstAttribute()
            Me.Name = iterator.Current.Value
        End If
    End Sub
End Class
End Namespace
