Imports ZallaLor.MathResourceStudio6.Measurement

''' <summary>
''' Writes a ConversionItem to XML and reads it back. The iterator is placed on the conversionItem
''' element before ReadXml. The last assertion checks that ReadXml leaves the iterator on that
''' element.
''' </summary>
Public Class MeasurementTests

    <Fact>
    Public Sub ConversionItemReadsBackWhatItWrites()
        Dim sw As New StringWriter()
        Dim writer As New XmlTextWriter(sw)
        Dim item As New ConversionItem With {.UnitMetric = "kilometers", .UnitUS = "miles"}
        item.WriteXml(writer)
        writer.Flush()

        Dim nav As XPathNavigator = New XPathDocument(New StringReader(sw.ToString())).CreateNavigator()
        Dim iterator As XPathNodeIterator = nav.Select("conversionItem")
        iterator.MoveNext()
        Dim readBack As New ConversionItem()
        readBack.ReadXml(iterator)

        Assert.Equal("kilometers", readBack.UnitMetric)
        Assert.Equal("miles", readBack.UnitUS)
        Assert.Equal("conversionItem", iterator.Current.Name)
    End Sub

End Class
