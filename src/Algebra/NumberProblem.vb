Namespace Algebra

''' <summary>
''' One number problem form: its text, with [a] for the given number and [b] for the result, and
''' whether worksheets draw from it. The unknown number x makes Multiplier * x + Sign * a = b.
''' </summary>
Public Class NumberProblem
    Implements ICloneable

    Public Property Value As String = String.Empty
    Public Property Active As Boolean
    Public Property Multiplier As Integer = 1
    Public Property Sign As Integer = 1

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class

''' <summary>
''' One number problem on the page: the problem text with its numbers filled in, and the number
''' that solves it, saved as the attributes of a valueSet element.
''' </summary>
Public Class NumberProblemsValueSet
    Implements ICloneable, IWriteRead

    Public Property ProblemText As String = String.Empty
    Public Property ProblemSolution As String = String.Empty

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("problem", ProblemText)
        writer.WriteAttributeString("solution", ProblemSolution)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        ProblemText = iterator.Current.GetAttribute("problem", String.Empty)
        ProblemSolution = iterator.Current.GetAttribute("solution", String.Empty)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class

End Namespace
