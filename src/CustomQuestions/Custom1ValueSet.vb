' Supplies starter content for custom questions and a value-set record that round-trips through
' XML. GetDefaultQuestions builds three active CustomQuestion items whose RTF is generated from
' their plain text, with questions in the normal color and answers in the key color.
' GetSafetyCustomQuestion returns a text-only item with no RTF. Custom1ValueSet stores one item's
' text, RTF and two pictures. WriteXml emits them as attributes of a single valueSet element with
' ItemIndex first, and ReadXml depends on that order when reading them back.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components

Namespace CustomQuestions
Module Custom1Utilities
    ''' <summary>
    ''' Each question's RTF comes from RichTextUtilities.TextToRtf on the text just set, so
    ''' QuestionText and QuestionRtf start out with the same content; the caller's font applies to
    ''' both sides, defaultColor to questions and defaultKeyColor to answers.
    ''' </summary>
    Public Function GetDefaultQuestions(defaultFont As Font, defaultColor As Color, defaultKeyColor As Color) As MyCollections.TCollection(Of CustomQuestion)
        Dim newCollection As New MyCollections.TCollection(Of CustomQuestion)
        Dim myCustomQuestion As CustomQuestion

        ' Question #1
        myCustomQuestion = New CustomQuestion
        myCustomQuestion.QuestionText = "Jane has five cats. She gives away two of the cats to her friend Lisa. " &
                            "How many cats does Jane have left?"
        myCustomQuestion.QuestionRtf = RichTextUtilities.TextToRtf(myCustomQuestion.QuestionText, defaultFont, defaultColor)

        myCustomQuestion.AnswerText = "5 - 2 = 3"
        myCustomQuestion.AnswerRtf = RichTextUtilities.TextToRtf(myCustomQuestion.AnswerText, defaultFont, defaultKeyColor)
        myCustomQuestion.Active = True

        newCollection.Add(myCustomQuestion)

        ' Question #2
        myCustomQuestion = New CustomQuestion
        myCustomQuestion.QuestionText = "Which property would you use to simplify the following expression? 3(y + 7)"
        myCustomQuestion.QuestionRtf = RichTextUtilities.TextToRtf(myCustomQuestion.QuestionText, defaultFont, defaultColor)

        myCustomQuestion.AnswerText = "distributive property"
        myCustomQuestion.AnswerRtf = RichTextUtilities.TextToRtf(myCustomQuestion.AnswerText, defaultFont, defaultKeyColor)
        myCustomQuestion.Active = True

        newCollection.Add(myCustomQuestion)


        ' Question #3
        myCustomQuestion = New CustomQuestion
        myCustomQuestion.QuestionText = "Write the fraction for the shaded area of the circle, then simplify if needed."
        myCustomQuestion.QuestionRtf = RichTextUtilities.TextToRtf(myCustomQuestion.QuestionText, defaultFont, defaultColor)
        ' The display dimensions are set only after Image is assigned, the same order ReadXml
        ' follows when loading a picture.
        myCustomQuestion.QuestionPicture.Image = My.Resources.imageForCustomQuestion
        myCustomQuestion.QuestionPicture.SetImageDisplayDimensions()

        myCustomQuestion.AnswerText = "4/6 = 2/3"
        myCustomQuestion.AnswerRtf = RichTextUtilities.TextToRtf(myCustomQuestion.AnswerText, defaultFont, defaultKeyColor)
        myCustomQuestion.Active = True

        newCollection.Add(myCustomQuestion)


        ' The caller receives the collection's Clone, not newCollection itself.
        Return newCollection.Clone
    End Function
    ''' <summary>
    ''' Same wording as question #2 but built without a font or colors: QuestionRtf and AnswerRtf
    ''' keep CustomQuestion's empty-string defaults, and no picture image is set.
    ''' </summary>
    Public Function GetSafetyCustomQuestion() As CustomQuestion
        Dim mySafetyQuestion As New CustomQuestion

        mySafetyQuestion.QuestionText = "Which property would you use to simplify the following expression? 3(y + 7)"
        mySafetyQuestion.AnswerText = "distributive property"
        mySafetyQuestion.Active = True

        Return mySafetyQuestion.Clone
    End Function

End Module
Public Class Custom1ValueSet
    Implements ICloneable, IWriteRead

    ''' <summary>
    ''' Text and RTF fields start as empty strings, and each instance creates its own pictures, so
    ''' WriteXml can test QuestionPicture.Image unless a setter has assigned Nothing.
    ''' </summary>
    Private _itemIndex As Integer
    Private _questionText As String = String.Empty
    Private _questionRtf As String = String.Empty
    Private _answerText As String = String.Empty
    Private _answerRtf As String = String.Empty
    Private _questionPicture As New HqPicture
    Private _answerPicture As New HqPicture

#Region "Public Properties"
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(value As Integer)
            _itemIndex = value
        End Set
    End Property
    Public Property QuestionText() As String
        Get
            Return _questionText
        End Get
        Set(ByVal value As String)
            _questionText = value
        End Set
    End Property
    Public Property QuestionRtf() As String
        Get
            Return _questionRtf
        End Get
        Set(value As String)
            _questionRtf = value
        End Set
    End Property
    Public Property AnswerText() As String
        Get
            Return _answerText
        End Get
        Set(ByVal value As String)
            _answerText = value
        End Set
    End Property
    Public Property AnswerRtf() As String
        Get
            Return _answerRtf
        End Get
        Set(value As String)
            _answerRtf = value
        End Set
    End Property
    Public Property QuestionPicture() As HqPicture
        Get
            Return _questionPicture
        End Get
        Set(ByVal value As HqPicture)
            _questionPicture = value
        End Set
    End Property
    Public Property AnswerPicture() As HqPicture
        Get
            Return _answerPicture
        End Get
        Set(ByVal value As HqPicture)
            _answerPicture = value
        End Set
    End Property
#End Region


#Region "Public Methods"
#Region "Custom XML Reader and Writer"
    ''' <summary>
    ''' Returns the writer it was given, including Nothing when passed Nothing, so calls can be
    ''' chained; the valueSet element is closed before returning.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        If writer Is Nothing Then Return writer

        With writer
            .WriteStartElement("valueSet")
            ' ItemIndex must stay the first attribute written, because ReadXml takes the first
            ' attribute as ItemIndex without checking its name; invariant culture keeps the text
            ' independent of regional settings.
            .WriteAttributeString("ItemIndex", ItemIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
            .WriteAttributeString("QuestionText", QuestionText)
            .WriteAttributeString("AnswerText", AnswerText)
            .WriteAttributeString("QuestionRtf", QuestionRtf)
            .WriteAttributeString("AnswerRtf", AnswerRtf)
            ' A picture without an image writes no attribute at all, so on reading that picture is
            ' left as it was.
            If QuestionPicture.Image IsNot Nothing Then
                .WriteAttributeString("QuestionPicture", ImageUtilities.ImageToBase64String(QuestionPicture.Image))
            End If

            If AnswerPicture.Image IsNot Nothing Then
                .WriteAttributeString("AnswerPicture", ImageUtilities.ImageToBase64String(AnswerPicture.Image))
            End If

            .WriteEndElement()

        End With

        Return writer

    End Function
    ''' <summary>
    ''' Expects iterator.Current to be on a valueSet element; it moves that navigator onto the
    ''' element's attributes.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If iterator Is Nothing Then
            Return
        End If

        ' Read by position: <valueSet ItemIndex="3" QuestionText=...> gives 3, but a file with a
        ' different first attribute would pass that value to the integer conversion.
        iterator.Current.MoveToFirstAttribute()
        ItemIndex = IntegerStringToInvariantInteger(iterator.Current.Value)

        Do While iterator.Current.MoveToNextAttribute()
            ' Names are compared in lower case, so QUESTIONTEXT and questiontext both match;
            ' attributes with other names are skipped, leaving those properties unchanged.
            Select Case iterator.Current.Name.ToLowerInvariant
                Case "QuestionText".ToLowerInvariant
                    QuestionText = iterator.Current.Value
                Case "AnswerText".ToLowerInvariant
                    AnswerText = iterator.Current.Value
                Case "QuestionRtf".ToLowerInvariant
                    QuestionRtf = iterator.Current.Value
                Case "AnswerRtf".ToLowerInvariant
                    AnswerRtf = iterator.Current.Value
                Case "QuestionPicture".ToLowerInvariant
                    ' The Base64 text is turned back into an image, then the display dimensions
                    ' are recomputed from it.
                    QuestionPicture.Image = ImageUtilities.ImageFromBase64String(iterator.Current.Value)
                    QuestionPicture.SetImageDisplayDimensions()
                Case "AnswerPicture".ToLowerInvariant
                    AnswerPicture.Image = ImageUtilities.ImageFromBase64String(iterator.Current.Value)
                    AnswerPicture.SetImageDisplayDimensions()
            End Select
        Loop

    End Sub
#End Region
#Region "Standard Object Cloning"
    ''' <summary>
    ''' MemberwiseClone copies the index and strings, then each picture is replaced with its own
    ''' Clone so the copy does not keep the original's HqPicture references.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As Custom1ValueSet = Me.MemberwiseClone()

        copy.QuestionPicture = Me.QuestionPicture.Clone()
        copy.AnswerPicture = Me.AnswerPicture.Clone()

        Return copy
    End Function
#End Region
#End Region

End Class
End Namespace
