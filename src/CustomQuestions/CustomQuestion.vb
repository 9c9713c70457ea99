' Represents one custom question with plain and RTF text for the question and its answer, an
' Active flag and two pictures. The Update methods regenerate RTF from the current plain text
' through RichTextUtilities. The font applies to both sides, while the two colors are split
' between question and answer. WriteXml nests a properties block named Options and the two
' pictures' own XML under one CustomQuestion element. ReadXml reads those three children back
' strictly by position.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components

Namespace CustomQuestions
Public Class CustomQuestion
    Implements ICloneable
    Implements IWriteRead

    Private _index As Integer
    Private _questionText As String = String.Empty
    Private _questionRtf As String = String.Empty
    Private _answerText As String = String.Empty
    Private _answerRtf As String = String.Empty
    Private _active As Boolean
    Private _questionPicture As New HqPicture
    Private _answerPicture As New HqPicture

    <System.ComponentModel.Browsable(True)>
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property QuestionText() As String
        Get
            Return _questionText
        End Get
        Set(ByVal value As String)
            _questionText = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property QuestionRtf() As String
        Get
            Return _questionRtf
        End Get
        Set(ByVal value As String)
            _questionRtf = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property AnswerText() As String
        Get
            Return _answerText
        End Get
        Set(ByVal value As String)
            _answerText = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property AnswerRtf() As String
        Get
            Return _answerRtf
        End Get
        Set(ByVal value As String)
            _answerRtf = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property QuestionPicture() As HqPicture
        Get
            Return _questionPicture
        End Get
        Set(ByVal value As HqPicture)
            _questionPicture = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property AnswerPicture() As HqPicture
        Get
            Return _answerPicture
        End Get
        Set(ByVal value As HqPicture)
            _answerPicture = value
        End Set
    End Property

    ''' <summary>
    ''' Both RTF strings are rebuilt from their plain text with the new font, so question and answer
    ''' stay in the same typeface.
    ''' </summary>
    Public Sub UpdateFont(ByVal newFont As Font)
        ' Update both the question and answer RTF
        QuestionRtf = RichTextUtilities.UpdateFont(QuestionRtf, QuestionText, newFont)
        AnswerRtf = RichTextUtilities.UpdateFont(AnswerRtf, AnswerText, newFont)
    End Sub
    ''' <summary>
    ''' Only the question RTF takes the normal color; the answer color changes separately through
    ''' UpdateKeyColor.
    ''' </summary>
    Public Sub UpdateColor(ByVal newColor As Color)
        QuestionRtf = RichTextUtilities.UpdateColor(QuestionRtf, QuestionText, newColor)
    End Sub
    Public Sub UpdateKeyColor(ByVal newColor As Color)
        AnswerRtf = RichTextUtilities.UpdateColor(AnswerRtf, AnswerText, newColor)
    End Sub
    ''' <summary>
    ''' Apart from the pictures, the fields are value types or immutable strings, so only the
    ''' pictures need their own Clone results.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As CustomQuestion = Me.MemberwiseClone()

        copy.QuestionPicture = Me.QuestionPicture.Clone()
        copy.AnswerPicture = Me.AnswerPicture.Clone()

        Return copy
    End Function

#Region "Custom XML Reader and Writer"

    ''' <summary>
    ''' Expects myIterator.Current on the CustomQuestion element; child elements are taken in
    ''' written order: properties, question picture, answer picture.
    ''' </summary>
    Public Sub ReadXml(myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator Is Nothing Then
            Return
        End If

        Dim myChildIterator As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)

        ' Each MoveNext advances to the next element child, so reordering these steps or
        ' WriteXml's writes would hand the wrong element to each reader.
        myChildIterator.MoveNext()
        XmlUtilities.ReadProperties(myChildIterator, Me)

        myChildIterator.MoveNext()
        QuestionPicture.ReadXml(myChildIterator)

        myChildIterator.MoveNext()
        AnswerPicture.ReadXml(myChildIterator)

    End Sub

    ''' <summary>
    ''' Each helper returns the writer, which is reassigned so the same writer flows through every
    ''' step; Nothing is returned unchanged.
    ''' </summary>
    Public Function WriteXml(myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        If myWriter Is Nothing Then
            Return myWriter
        End If

        myWriter.WriteStartElement("CustomQuestion")

        ' The Options block must come before the pictures because ReadXml reads it as the first
        ' child.
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "Options")

        myWriter = QuestionPicture.WriteXml(myWriter)
        myWriter = AnswerPicture.WriteXml(myWriter)

        myWriter.WriteEndElement()

        Return myWriter

    End Function
#End Region
End Class
End Namespace
