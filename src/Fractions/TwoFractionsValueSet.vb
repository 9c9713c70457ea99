Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
''' <summary>
''' One exercise on two fractions: Fraction1, Fraction2 and the Solution that CalculateSolution
''' works out from them. What tells the exercises of an activity apart (its task or operation) is
''' saved before the fractions, as one element named as the subclass says, holding KindText.
''' </summary>
Public MustInherit Class TwoFractionsValueSet
    Implements ICloneable

    Private ReadOnly _kindName As String

    Protected Sub New(kindName As String)
        _kindName = kindName
    End Sub

    Public Property Fraction1 As Fraction
    Public Property Fraction2 As Fraction
    Public Property Solution As Fraction

    ''' <summary>The text of the task or operation element, as saved.</summary>
    Protected MustOverride Property KindText As String

    Public MustOverride Sub CalculateSolution()

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString()
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteElementString(_kindName, KindText)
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
                Case _kindName
                    KindText = iterator.Current.Value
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
        Dim c As TwoFractionsValueSet = CType(MemberwiseClone(), TwoFractionsValueSet)
        c.Fraction1 = CType(Fraction1.Clone(), Fraction)
        c.Fraction2 = CType(Fraction2.Clone(), Fraction)
        If Solution IsNot Nothing Then c.Solution = CType(Solution.Clone(), Fraction)
        Return c
    End Function

End Class
End Namespace
