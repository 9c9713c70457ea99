Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace Fractions
''' <summary>
''' One grid exercise: the Fraction shown or shaded, and the Task.
''' </summary>
Public Class FractionGridsValueSet
    Implements ICloneable

    Public Property Fraction As Fraction
    Public Property Task As FractionGridsTaskEnumeration = FractionGridsTaskEnumeration.IdentifyFraction

    ''' <summary>
    ''' Both tasks answer with the fraction itself, e.g. "27/100".
    ''' </summary>
    Public Function AcquireFormattedSolution() As String
        Return Fraction.ToString()
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteElementString("task", CStr(CInt(Task)))
        writer.WriteStartElement("fraction1")
        Fraction.WriteXml(writer)
        writer.WriteEndElement()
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
                Case "task"
                    Task = CType(CInt(iterator.Current.Value), FractionGridsTaskEnumeration)
                Case "fraction1"
                    Fraction = New Fraction
                    Fraction.ReadXml(iterator)
            End Select
        End While
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As FractionGridsValueSet = CType(MemberwiseClone(), FractionGridsValueSet)
        c.Fraction = CType(Fraction.Clone(), Fraction)
        Return c
    End Function

End Class
End Namespace
