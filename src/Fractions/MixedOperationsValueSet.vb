Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
''' <summary>
''' One exercise with two mixed numbers: Fraction1, the Operation ("addition", "subtraction",
''' "multiplication" or "division"), Fraction2, and the Solution.
''' </summary>
Public Class MixedOperationsValueSet
    Implements ICloneable

    Public Property Fraction1 As Fraction
    Public Property Fraction2 As Fraction
    Public Property Operation As String = "addition"
    Public Property Solution As Fraction

    ''' <summary>
    ''' The result in lowest terms as a mixed number: 2 2/3 + 1 2/3 gives 4 1/3.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case Operation
            Case "subtraction"
                Solution = Fraction1 - Fraction2
            Case "multiplication"
                Solution = Fraction1 * Fraction2
            Case "division"
                Solution = Fraction1 / Fraction2
            Case Else
                Solution = Fraction1 + Fraction2
        End Select
        Solution.Normalize(True)
    End Sub

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString()
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("operation", Operation)
        writer.WriteStartElement("fraction1")
        Fraction1.WriteXml(writer)
        writer.WriteEndElement()
        writer.WriteStartElement("fraction2")
        Fraction2.WriteXml(writer)
        writer.WriteEndElement()
        writer.WriteEndElement() 'valueSet
        Return writer
    End Function

    ''' <summary>
    ''' Reads the child elements of one valueSet element, by name, and works out the solution.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        While iterator.MoveNext()
            Select Case iterator.Current.Name
                Case "operation"
                    Operation = iterator.Current.Value
                Case "fraction1"
                    Fraction1 = New Fraction
                    Fraction1.ReadXml(iterator)
                Case "fraction2"
                    Fraction2 = New Fraction
                    Fraction2.ReadXml(iterator)
            End Select
        End While
        CalculateSolution()
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As MixedOperationsValueSet = CType(MemberwiseClone(), MixedOperationsValueSet)
        c.Fraction1 = CType(Fraction1.Clone(), Fraction)
        c.Fraction2 = CType(Fraction2.Clone(), Fraction)
        If Solution IsNot Nothing Then c.Solution = CType(Solution.Clone(), Fraction)
        Return c
    End Function

End Class
End Namespace
