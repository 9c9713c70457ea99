Imports System.Xml
Imports System.Xml.XPath

Namespace BasicNumberOperations
''' <summary>
''' The two values of one fact family and their result. FactFamilyType 0 joins them by addition
''' (the family's facts are the sums and differences), 1 by multiplication (products and quotients).
''' </summary>
Public Class FactFamiliesValueSet
    Implements ICloneable

    Public Property FactFamilyType As Integer
    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property ValueResult As Integer

    Public Sub CalculateSolution()
        If FactFamilyType = 1 Then
            ValueResult = Value1 * Value2
        Else
            ValueResult = Value1 + Value2
        End If
    End Sub

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("factFamilyType", CStr(FactFamilyType))
        writer.WriteElementString("value1", CStr(Value1))
        writer.WriteElementString("value2", CStr(Value2))
        writer.WriteElementString("valueResult", CStr(ValueResult))
        writer.WriteEndElement() 'valueSet
        Return writer
    End Function

    ''' <summary>
    ''' Reads the child elements of one valueSet element, by name.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        While iterator.MoveNext()
            Select Case iterator.Current.Name
                Case "factFamilyType"
                    FactFamilyType = CInt(iterator.Current.Value)
                Case "value1"
                    Value1 = CInt(iterator.Current.Value)
                Case "value2"
                    Value2 = CInt(iterator.Current.Value)
                Case "valueResult"
                    ValueResult = CInt(iterator.Current.Value)
            End Select
        End While
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
