''' <summary>
''' One counting exercise: how many copies of the picture the table shows.
''' </summary>
Public Class CountHowManyValueSet
    Implements ICloneable, IWriteRead

    Public Property CountHowManyValue As Integer
    Public Property MyImage As Image

    ''' <summary>Only the count is saved; the picture is the set's.</summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("value", CountHowManyValue.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        CountHowManyValue = Integer.Parse(iterator.Current.GetAttribute("value", String.Empty), Globalization.CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>The picture is shared with the copy; it is never changed in place.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
