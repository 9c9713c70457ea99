' Holds a line graph's value set (grid line count, scale start and end, and a collection of
' LineGraphValue items) and moves it to and from XML. WriteXml emits a valueSet element with three
' attributes and a nested values element, and each item writes its own child element. ReadXml
' expects that same layout and fills this instance from it. Clone copies the settings and gives
' the copy its own cloned Values collection.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class LineGraphsValueSet
    Implements ICloneable

    Public Property Values As New TCollection(Of LineGraphValue)
    Public Property GridLines As Integer
    Public Property ScaleStart As Integer
    Public Property ScaleEnd As Integer

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        '[March 05, 2022]

        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("gridLines", CStr(GridLines))
            writer.WriteAttributeString("scaleStart", CStr(ScaleStart))
            writer.WriteAttributeString("scaleEnd", CStr(ScaleEnd))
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
        '[March 05, 2022]

        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name, so they must stay in the order
            ' WriteXml writes them: gridLines, scaleStart, scaleEnd; CType throws if a value is
            ' not an integer string.
            iterator.Current.MoveToFirstAttribute()
            GridLines = CType(iterator.Current.Value, Integer)
            iterator.Current.MoveToNextAttribute()
            ScaleStart = CType(iterator.Current.Value, Integer)
            iterator.Current.MoveToNextAttribute()
            ScaleEnd = CType(iterator.Current.Value, Integer)

            ' After returning to the element, the caller's iterator is advanced to its next node,
            ' whose element children are read as values, so the caller sees its iterator moved.
            iterator.Current.MoveToParent()
            iterator.MoveNext()

            Dim data = iterator.Current.SelectChildren(XPathNodeType.Element)
            While data.MoveNext()
                Dim pair = New LineGraphValue
                pair.ReadXml(data)
                Values.Add(pair)
            End While

            ' The minimum of 3 applies only to what was read; a stored value of 0 or 2 becomes 3
            ' here and is written that way on the next WriteXml.
            If GridLines < 3 Then
                GridLines = 3
            End If
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        '[March 10, 2022]
        Dim [set] = CType(MemberwiseClone(), LineGraphsValueSet)
        ' MemberwiseClone alone would leave both objects sharing one Values reference, so it is
        ' replaced with the result of Values.Clone.
        [set].Values = CType(Values.Clone(), TCollection(Of LineGraphValue))
        Return [set]
    End Function
End Class
