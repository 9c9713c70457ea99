Namespace Fractions
''' <summary>
''' One conversion exercise: the MixedNumber and the direction. With MixedToImproper the mixed
''' number is given and the improper fraction is the answer, otherwise the other way round.
''' </summary>
Public Class MixedToImproperValueSet
    Implements ICloneable, IWriteRead

    Public Property MixedNumber As Fraction
    Public Property MixedToImproper As Boolean

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("mixedToImproper", MixedToImproper.ToString())
        writer = MixedNumber.WriteXml(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        MixedToImproper = CBool(iterator.Current.GetAttribute("mixedToImproper", String.Empty))
        MixedNumber = New Fraction
        MixedNumber.ReadXml(iterator)
    End Sub

    ''' <summary>The copy gets its own mixed number.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New MixedToImproperValueSet With {.MixedNumber = CType(MixedNumber.Clone(), Fraction), .MixedToImproper = MixedToImproper}
    End Function

End Class
End Namespace
