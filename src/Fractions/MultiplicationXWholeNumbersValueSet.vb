Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
''' <summary>
''' One multiplication exercise: Fraction1 times Fraction2, and its Solution. The whole number is
''' held as a Fraction with only its whole part. Task 0 puts the fraction first ("3/4 of 8"), 1
''' puts the whole number first.
''' </summary>
Public Class MultiplicationXWholeNumbersValueSet
    Implements ICloneable

    Public Property Task As Integer
    Public Property Fraction1 As Fraction
    Public Property Fraction2 As Fraction
    Public Property Solution As Fraction

    ''' <summary>
    ''' The product in lowest terms as a mixed number: 3/4 of 8 gives 6, 2/3 of 5 gives 3 1/3.
    ''' </summary>
    Public Sub CalculateSolution()
        Solution = Fraction1 * Fraction2
        Solution.Normalize(True)
    End Sub

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString()
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("task", CStr(Task))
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
                Case "task"
                    Task = CInt(iterator.Current.Value)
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
        Dim c As MultiplicationXWholeNumbersValueSet = CType(MemberwiseClone(), MultiplicationXWholeNumbersValueSet)
        c.Fraction1 = CType(Fraction1.Clone(), Fraction)
        c.Fraction2 = CType(Fraction2.Clone(), Fraction)
        If Solution IsNot Nothing Then c.Solution = CType(Solution.Clone(), Fraction)
        Return c
    End Function

End Class
End Namespace
