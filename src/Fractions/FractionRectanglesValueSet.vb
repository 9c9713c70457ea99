' Holds the fraction behind one exercise, its task kind and whether the answer must be in lowest
' terms, and derives ReducedFraction from them. CalculateSolution has to run after Fraction or
' LowestTerms changes; ReadXml calls it itself because only Task, LowestTerms and Fraction are
' serialized. WriteXml and ReadXml depend on the same attribute order, and Clone gives the copy
' the result of Fraction.Clone instead of the original reference.
Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
''' <summary>Represents data required to generate an exercise.</summary>
Public Class FractionRectanglesValueSet
    Implements ICloneable

#Region "Properties"
    Public Property Fraction As Fraction
    Public Property ReducedFraction As Fraction
    Public Property Task As FractionRectanglesTaskEnumeration = FractionRectanglesTaskEnumeration.IdentifyFraction
    Public Property LowestTerms As Boolean
#End Region

#Region "Methods"
    Sub CalculateSolution()
        If LowestTerms = True Then
            ' Cloning before reducing leaves Fraction as entered; without LowestTerms both
            ' properties refer to one object, so a change to either shows in the other.
            ReducedFraction = CType(Fraction.Clone(), Fraction)
            ReducedFraction.ToLowestTerms()
        Else
            ReducedFraction = Fraction
        End If
    End Sub

    Function AcquireFormattedSolution() As String
        Select Case Task
            Case FractionRectanglesTaskEnumeration.IdentifyFraction
                Return ReducedFraction.ToString()
            Case FractionRectanglesTaskEnumeration.ShadeFraction
                Return ReducedFraction.ToString()
        End Select
        Return ReducedFraction.ToString()
    End Function

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer writes nothing and is handed back unchanged.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("task", CStr(CInt(Task)))
            writer.WriteAttributeString("lowestTerms", CStr(LowestTerms))
            writer = Fraction.WriteXml(writer)
            'write end valueset tag
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, so task must stay first and lowestTerms second, as
            ' WriteXml emits them.
            iterator.Current.MoveToFirstAttribute()
            Task = CType(CInt(iterator.Current.Value), FractionRectanglesTaskEnumeration)
            iterator.Current.MoveToNextAttribute()
            LowestTerms = CType(iterator.Current.Value, Boolean)
            ' Go back to the element node
            iterator.Current.MoveToParent()
            Fraction = New Fraction()
            Fraction.ReadXml(iterator)
            ' Only Fraction is written, so the answer is worked out again from it.
            CalculateSolution()
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim c As FractionRectanglesValueSet = CType(MemberwiseClone(), FractionRectanglesValueSet)
        c.Fraction = CType(Fraction.Clone(), Fraction)
        Return c
    End Function
#End Region
End Class

End Namespace
