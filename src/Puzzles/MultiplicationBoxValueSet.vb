' Holds a multiplication box's values table and size, and moves them to and from a valueSet
' element with a boxSize attribute. ReadXml builds the table at the stored size before filling it,
' then recomputes its answers.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath

Namespace Puzzles
    Public Class MultiplicationBoxValueSet
        Implements ICloneable

        Public Property ValuesTable As New MultiplicationBoxValuesTable

        Public Property BoxSize As Integer = 4

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("boxSize", BoxSize)
                writer = ValuesTable.WriteXml(writer)
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing
                ' Reads the first attribute as boxSize, which WriteXml writes as the only
                ' attribute. The string converts to Integer implicitly, and the navigator then
                ' returns to the element.
                iterator.Current.MoveToFirstAttribute()
                BoxSize = iterator.Current.Value
                iterator.Current.MoveToParent()

                Dim it As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                it.MoveNext()
                If it.Count > 0
                    ' Build must come before reading so the table has BoxSize rows and columns.
                    ' Answers are recalculated afterwards from the values that were read.
                    ValuesTable.Build(BoxSize)
                    ValuesTable.ReadXml(it)
                    ValuesTable.CalculateAnswers()
                End If
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim newVS As MultiplicationBoxValueSet = Me.MemberwiseClone

            ' Cloned, so a copy does not share its table with the original.
            newVS.ValuesTable = ValuesTable.Clone

            Return newVS
        End Function

    End Class
End Namespace
