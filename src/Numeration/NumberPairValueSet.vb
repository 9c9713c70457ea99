Namespace Numeration
''' <summary>
''' The two numbers of one Greatest Common Factor or Lowest Common Multiple exercise and its
''' solution. Only the two numbers are saved, as a valueSet element.
''' </summary>
Public MustInherit Class NumberPairValueSet
    Implements ICloneable, IWriteRead

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Solution As String = String.Empty

    Public MustOverride Sub CalculateSolution()

    ''' <summary>
    ''' The greatest common factor of the two numbers' sizes; 0 when both are 0.
    ''' </summary>
    Protected Function CommonFactor() As Integer
        Dim a As Integer = Math.Abs(Value1), b As Integer = Math.Abs(Value2)
        Do While b <> 0
            Dim r As Integer = a Mod b
            a = b
            b = r
        Loop
        Return a
    End Function

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("value1", CStr(Value1))
        writer.WriteElementString("value2", CStr(Value2))
        writer.WriteEndElement() 'valueSet
        Return writer
    End Function

    ''' <summary>
    ''' Reads the elements inside one valueSet element, by name.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        While iterator.MoveNext()
            Select Case iterator.Current.Name
                Case "value1"
                    Value1 = CInt(iterator.Current.Value)
                Case "value2"
                    Value2 = CInt(iterator.Current.Value)
            End Select
        End While
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
