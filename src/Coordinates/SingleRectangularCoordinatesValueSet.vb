Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Coordinates
    ''' <summary>
    ''' The points of one single-quadrant exercise and its axis limits, saved and loaded as a
    ''' valueSet element.
    ''' </summary>
    Public Class SingleRectangularCoordinatesValueSet
        Implements ICloneable, IWriteRead

        Public Property XAxisMaxValue As Integer
        Public Property YAxisMaxValue As Integer
        Public Property Coordinates As New TCollection(Of SingleRectangularCoordinate)

        ''' <summary>
        ''' Sets each point's answer text and its letter label (A for the first point).
        ''' </summary>
        Public Sub CalculateSolution()
            For index As Integer = 0 To Coordinates.Count - 1
                Coordinates(index).CalculateSolution()
                Coordinates(index).Label = GetLetterForNumber(index + 1)
            Next
        End Sub

        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
            If writer Is Nothing Then Return writer

            writer.WriteStartElement("valueSet")
            ' ReadXml takes the attributes by position: x limit first, y limit second.
            writer.WriteAttributeString("xAxisMaxValue", CStr(XAxisMaxValue))
            writer.WriteAttributeString("yAxisMaxValue", CStr(YAxisMaxValue))
            writer.WriteStartElement("coordinates")
            For Each coordinate As SingleRectangularCoordinate In Coordinates
                writer = coordinate.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' The iterator must be on the valueSet element, with the coordinates element as its next
        ''' node.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator Is Nothing Then Return

            iterator.Current.MoveToFirstAttribute()
            XAxisMaxValue = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            YAxisMaxValue = CInt(iterator.Current.Value)
            iterator.Current.MoveToParent()
            iterator.MoveNext()

            Dim iteratorCoordinates As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            While iteratorCoordinates.MoveNext()
                Dim newCoordinate As New SingleRectangularCoordinate
                newCoordinate.ReadXml(iteratorCoordinates)
                Coordinates.Add(newCoordinate)
                iteratorCoordinates.Current.MoveToParent()
            End While
        End Sub

        ''' <summary>
        ''' A shallow copy: the clone shares the Coordinates collection.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class
End Namespace
