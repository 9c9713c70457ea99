Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace CustomQuestions
''' <summary>
''' Worksheet of the teacher's own questions: each exercise shows one active question of Questions,
''' in order, with its answer on the key. A new set starts from the sample questions.
''' </summary>
Public Class Custom1
    Inherits DocData.ValueSetExerciseSet(Of Custom1ValueSet, Custom1Exercise)

#Region " Class Variables "

    Private _questions As TCollection(Of CustomQuestion)

#End Region

#Region " Properties "

    ''' <summary>
    ''' The questions the exercises are taken from; saved with the document.
    ''' </summary>
    Public ReadOnly Property Questions() As TCollection(Of CustomQuestion)
        Get
            Return _questions
        End Get
    End Property

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        GetInitialProperties(propGrid)
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "CustomQuestions.Custom1"
        Name = "Custom Questions"
        Instructions.Text = "Answer each question."
        HasAnswerBank = False
        KeepsOrder = True
        NumberOfExercises = 3
        _questions = GetDefaultQuestions(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' The active questions in order, as many as there are exercises (each question once). With no
    ''' active question the set falls back to the safety question.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim active As New List(Of CustomQuestion)
        For Each question As CustomQuestion In Questions
            If question.Active Then active.Add(question)
        Next
        If active.Count = 0 Then active.Add(GetSafetyCustomQuestion())

        ValueSets.Clear()
        For i As Integer = 0 To Math.Min(NumberOfExercises, active.Count) - 1
            Dim valueSet As New Custom1ValueSet
            valueSet.ItemIndex = i
            valueSet.QuestionText = active(i).QuestionText
            valueSet.QuestionRtf = active(i).QuestionRtf
            valueSet.AnswerText = active(i).AnswerText
            valueSet.AnswerRtf = active(i).AnswerRtf
            valueSet.QuestionPicture = CType(active(i).QuestionPicture.Clone(), Components.HqPicture)
            valueSet.AnswerPicture = CType(active(i).AnswerPicture.Clone(), Components.HqPicture)
            ValueSets.Add(valueSet)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal valueSet As Custom1ValueSet) As Custom1Exercise
        Return New Custom1Exercise(valueSet)
    End Function

    ''' <summary>
    ''' Each text stands above its picture (picture alignment 0).
    ''' </summary>
    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As Custom1Exercise)
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, 0, 0)
    End Sub

    ''' <summary>The answer lines come when the exercises are fitted to the column.</summary>
    Protected Overrides Sub MeasureExercise(ByVal exercise As Custom1Exercise)
        exercise.CalculateDimensions()
    End Sub

    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim maxPictureWidth As Integer
        For Each valueSet As Custom1ValueSet In ValueSets
            maxPictureWidth = Math.Max(maxPictureWidth, Math.Max(valueSet.QuestionPicture.DisplayWidth, valueSet.AnswerPicture.DisplayWidth))
        Next
        For Each exercise As Custom1Exercise In Items
            exercise.ReCalculateDimensions(columnWidth, maxPictureWidth)
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

#End Region

#Region " Xml "

    ''' <summary>The questions stand before the value sets.</summary>
    Protected Overrides Function WriteValueSets(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer = Questions.WriteXml(writer, "Questions")
        Return MyBase.WriteValueSets(writer)
    End Function

    Protected Overrides Sub ReadValueSets(ByVal iterator As XPathNodeIterator)
        Questions.Clear()
        Questions.ReadXml(iterator, "Questions", "CustomQuestions.CustomQuestion")
        MyBase.ReadValueSets(iterator)
    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As Custom1 = CType(MyBase.Clone(), Custom1)
        cln._questions = CType(Questions.Clone(), TCollection(Of CustomQuestion))
        Return cln
    End Function

#End Region

End Class
End Namespace
