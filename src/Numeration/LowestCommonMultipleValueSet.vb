Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Numeration
''' <summary>
''' Two numbers, the multiples of each up to their lowest common multiple, and that multiple.
''' </summary>
Public Class LowestCommonMultipleValueSet
    Implements ICloneable

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Multiples1 As String = String.Empty
    Public Property Multiples2 As String = String.Empty
    Public Property Solution As String = String.Empty

    Public Sub CalculateSolution()
        Dim a As Integer = Math.Abs(Value1), b As Integer = Math.Abs(Value2)
        Do While b <> 0
            Dim r As Integer = a Mod b
            a = b
            b = r
        Loop
        ' a is now the greatest common factor; with a zero value there is no common multiple.
        Dim lcm As Integer = If(a = 0, 0, (Math.Abs(Value1) \ a) * Math.Abs(Value2))
        Multiples1 = If(lcm = 0, String.Empty, Utilities.GetMultiples(Value1, lcm \ Math.Abs(Value1)))
        Multiples2 = If(lcm = 0, String.Empty, Utilities.GetMultiples(Value2, lcm \ Math.Abs(Value2)))
        Solution = Utilities.NumberToCurrentCultureFormat(lcm)
    End Sub

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("value1", CStr(Value1))
        writer.WriteElementString("value2", CStr(Value2))
        writer.WriteEndElement() 'valueSet
        Return writer
    End Function

    ''' <summary>
    ''' Reads the child elements of one valueSet element, by name.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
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
