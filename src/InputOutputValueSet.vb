' Saves and restores a collection of input/output values as XML. WriteXml nests each value's own
' XML inside valueSet and inputOutputValues elements, and ReadXml walks the same structure back,
' creating one value per child element.
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.Xml
Imports System.Xml.XPath

Public Class InputOutputValueSet
    Implements System.ICloneable
    Public Sub New()

    End Sub

    Friend Property InputOutputValues As New TCollection(Of InputOutputValue)

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter

        ' A missing writer is returned unchanged and nothing is written.
        If writer Is Nothing Then Return writer

        writer.WriteStartElement("valueSet")

        writer.WriteStartElement("inputOutputValues")

        For Each value In InputOutputValues
            writer = value.WriteXml(writer)
        Next

        writer.WriteEndElement() 'inputOutputValues

        writer.WriteEndElement() 'valueSet

        Return writer

    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Expects the iterator to be on the valueSet element, and moves to its first child
        ' element, the inputOutputValues container.
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        iterator.MoveNext()

        Dim iteratorValues = iterator.Current.SelectChildren(XPathNodeType.Element)
        If iteratorValues.Count > 0 Then

            While iteratorValues.MoveNext()

                Dim value As New InputOutputValue()
                Dim valueIterator = iteratorValues.Current.SelectChildren(XPathNodeType.Element)
                value.ReadXml(valueIterator)

                ' Values are appended, so reading into a set that already holds values adds to
                ' them.
                InputOutputValues.Add(value)

            End While

        End If

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy: the clone shares the same InputOutputValues collection.
        Return MemberwiseClone()
    End Function
End Class
