' Holds a bar graph's values, grid-line count and scale bounds, and round-trips them through XML.
' WriteXml emits a valueSet element with three attributes and a values child, passing each value
' to BarGraphValue.WriteXml. ReadXml expects that same layout and attribute order.
Imports System.Xml.XPath

Namespace MakeABarGraph
Public Class BarGraphsValueSet
Implements ICloneable

    Public Property Values() As MyCollections.TCollection(Of BarGraphValue) = New MyCollections.TCollection(Of BarGraphValue)
    Public Property GridLines As Integer
    Public Property ScaleStart As Integer
    Public Property ScaleEnd As Integer

    Public Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("gridLines", GridLines)
            writer.WriteAttributeString("scaleStart", ScaleStart)
            writer.WriteAttributeString("scaleEnd", ScaleEnd)

            writer.WriteStartElement("values")
            For i = 0 To Values.Count - 1
                Values(i).WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name, so they must come in the order
            ' WriteXml writes them; CInt throws on non-numeric text.
            iterator.Current.MoveToFirstAttribute()
            GridLines = CInt(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            ScaleStart = CInt(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            ScaleEnd = CInt(iterator.Current.Value)
            iterator.Current.MoveToParent()
            ' The caller's iterator must yield the values element right after valueSet, because
            ' each element child of that element is read as one value.
            iterator.MoveNext()

            Dim childIter = iterator.Current.SelectChildren(XPathNodeType.Element)
            Do While childIter.MoveNext
                Dim value As New BarGraphValue
                value.ReadXml(childIter)
                ' Values are appended, so any values already held are kept.
                Values.Add(value)
            Loop
            ' Counts below 3 are raised only when read; WriteXml writes them unchanged.
            If GridLines < 3 Then GridLines = 3
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim btval As BarGraphsValueSet = DirectCast(MemberwiseClone(), BarGraphsValueSet)
        ' MemberwiseClone would share the same Values reference, so the copy is given a cloned
        ' collection.
        btval.Values = CType(Me.Values.Clone, MyCollections.TCollection(Of BarGraphValue))
        Return btval
    End Function
End Class
End Namespace
