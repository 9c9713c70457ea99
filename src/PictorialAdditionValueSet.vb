''' <summary>
''' One pictorial addition: two groups of the same picture, Value1 and Value2 copies, and their sum.
''' </summary>
Public Class PictorialAdditionValueSet
    Implements ICloneable, IWriteRead

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property MyImage As Image

    Public ReadOnly Property Solution As Integer
        Get
            Return Value1 + Value2
        End Get
    End Property

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString(Globalization.CultureInfo.CurrentCulture)
    End Function

    ''' <summary>Only the two addends are saved; the picture is the set's.</summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("value1", Value1.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("value2", Value2.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        Value1 = Integer.Parse(iterator.Current.GetAttribute("value1", String.Empty), Globalization.CultureInfo.InvariantCulture)
        Value2 = Integer.Parse(iterator.Current.GetAttribute("value2", String.Empty), Globalization.CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>The picture is shared with the copy; it is never changed in place.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
