Imports System.Xml

Namespace Geometry
    ''' <summary>
    ''' A value set saved and loaded as its properties under the "General" group, inside a
    ''' ValueSet element.
    ''' </summary>
    Public MustInherit Class GeneralValueSet
        Implements ICloneable, IWriteRead

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
            writer.WriteStartElement("ValueSet")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' The iterator must be on the ValueSet element.
        ''' </summary>
        Public Overridable Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class
End Namespace
