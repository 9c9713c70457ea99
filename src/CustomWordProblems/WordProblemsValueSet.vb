' Holds the question, answer and solution strings generated for one word problem, plus the number
' format used to write it. XML saving and loading keep the three strings as attributes of a
' "valueSet" element. NumberFormat is neither written nor read, so a loaded set keeps its default
' format.
Imports System.Xml.XPath

Namespace CustomWordProblems
Public Class WordProblemsValueSet
    Implements ICloneable

    Private _questionText As String = String.Empty
    Public Property QuestionText() As String
        Get
            Return _questionText
        End Get
        Set(ByVal value As String)
            _questionText = value
        End Set
    End Property

    Private _answerText As String = String.Empty
    Public Property AnswerText() As String
        Get
            Return _answerText
        End Get
        Set(ByVal value As String)
            _answerText = value
        End Set
    End Property

    Private _solutionValue As String = String.Empty
    Public Property SolutionValue() As String
        Get
            Return _solutionValue
        End Get
        Set(ByVal value As String)
            _solutionValue = value
        End Set
    End Property

    ''' <summary>
    ''' The default NumbersLessThanTenAsWords stays in place after ReadXml, because the format is
    ''' not serialised.
    ''' </summary>
    Private _numberFormat As ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType = ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType.NumbersLessThanTenAsWords
    Public Property NumberFormat() As ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing writer returns Nothing without writing; otherwise the same writer is returned
    ''' after the element is closed.
    ''' </summary>
    Public Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Return Nothing

        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("questionText", QuestionText)
        writer.WriteAttributeString("answerText", AnswerText)
        writer.WriteAttributeString("solutionValue", SolutionValue)

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Expects the iterator's current node to be the valueSet element. The first attribute is
    ''' handled before the loop because MoveToFirstAttribute moves onto it and MoveToNextAttribute
    ''' only moves past it. Unknown attributes are ignored, and when a name repeats, the last value
    ''' wins. The iterator's current navigator is moved, not copied, so afterwards it rests on an
    ''' attribute.
    ''' </summary>
    Public Sub ReadXml(myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator Is Nothing Then Return
        myIterator.Current.MoveToFirstAttribute()
        Dim tempString As String = myIterator.Current.Name
        Dim myName As String = tempString.ToLowerInvariant
        ' Comparing lowercase forms lets "QuestionText" and "questiontext" both match.
        If myName = "questionText".ToLowerInvariant Then
            QuestionText = myIterator.Current.Value
        Else
            If myName = "answerText".ToLowerInvariant Then
                AnswerText = myIterator.Current.Value
            Else
                If myName = "solutionValue".ToLowerInvariant Then
                    SolutionValue = myIterator.Current.Value
                End If
            End If
        End If
        Do While myIterator.Current.MoveToNextAttribute
            Dim tempString2 As String = myIterator.Current.Name
            Dim myName2 As String = tempString2.ToLowerInvariant
            If myName2 = "questionText".ToLowerInvariant Then
                QuestionText = myIterator.Current.Value
            Else
                If myName2 = "answerText".ToLowerInvariant Then
                    AnswerText = myIterator.Current.Value
                Else
                    If myName2 = "solutionValue".ToLowerInvariant Then
                        SolutionValue = myIterator.Current.Value
                    End If
                End If
            End If
        Loop

    End Sub

    ''' <summary>
    ''' A shallow copy is enough here because every field is an immutable string or an enum.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function

End Class
End Namespace
