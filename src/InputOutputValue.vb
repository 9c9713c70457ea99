Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' One row of an input/output table: Input1 combined with Input2 by Operation gives Output.
''' Saved as an inputOutputValue element with one child element per value.
''' </summary>
Public Class InputOutputValue

    Public Property Input1 As Integer
    Public Property Input2 As Integer
    Public Property Output As Integer
    Public Property Operation As InputOutputOperationEnumeration

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("inputOutputValue")
        writer.WriteElementString("input1", Input1.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteElementString("input2", Input2.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteElementString("output", Output.ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteElementString("operation", Operation.ToString())
        writer.WriteEndElement() 'inputOutputValue
        Return writer
    End Function

    ''' <summary>
    ''' Reads the child elements of one inputOutputValue element, by name.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        While iterator.MoveNext()
            Select Case iterator.Current.Name
                Case "input1"
                    Input1 = CInt(iterator.Current.Value)
                Case "input2"
                    Input2 = CInt(iterator.Current.Value)
                Case "output"
                    Output = CInt(iterator.Current.Value)
                Case "operation"
                    Operation = CType([Enum].Parse(GetType(InputOutputOperationEnumeration), iterator.Current.Value), InputOutputOperationEnumeration)
            End Select
        End While
    End Sub

End Class
