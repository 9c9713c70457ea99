Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
''' <summary>
''' One division exercise: Fraction1 divided by Fraction2, and its Solution. The whole number is
''' held as a Fraction with only its whole part; Task tells which operand it is.
''' </summary>
Public Class DivisionWholeNumbersValueSet
    Implements ICloneable

    ''' <summary>
    ''' RemoveWholePart (0) puts the whole number first, in Fraction1; 1 puts the fraction first.
    ''' </summary>
    Public Enum Tasks
        RemoveWholePart
    End Enum

    Public Property Task As Tasks
    Public Property Fraction1 As Fraction
    Public Property Fraction2 As Fraction
    Public Property Solution As Fraction

    ''' <summary>
    ''' The quotient in lowest terms as a mixed number: 3 divided by 2/5 gives 7 1/2.
    ''' </summary>
    Public Sub CalculateSolution()
        Solution = Fraction1 / Fraction2
        Solution.Normalize(True)
    End Sub

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString()
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("task", CStr(CInt(Task)))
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
                    Task = CType(CInt(iterator.Current.Value), Tasks)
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
        Dim c As DivisionWholeNumbersValueSet = CType(MemberwiseClone(), DivisionWholeNumbersValueSet)
        c.Fraction1 = CType(Fraction1.Clone(), Fraction)
        c.Fraction2 = CType(Fraction2.Clone(), Fraction)
        If Solution IsNot Nothing Then c.Solution = CType(Solution.Clone(), Fraction)
        Return c
    End Function

End Class
End Namespace
