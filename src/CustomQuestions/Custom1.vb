Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid

Namespace CustomQuestions
''' <summary>
''' Worksheet of the teacher's own questions: each exercise shows one active question of Questions,
''' in order, with its answer on the key. A new set starts from the sample questions.
''' </summary>
Public Class Custom1
    Inherits DocData.ExerciseSet

#Region " Class Variables "

    Private _questions As TCollection(Of CustomQuestion)
    Private _valueSets As New TCollection(Of Custom1ValueSet)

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

    Public ReadOnly Property ValueSets() As TCollection(Of Custom1ValueSet)
        Get
            Return _valueSets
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
        NumberOfExercises = 3
        _questions = GetDefaultQuestions(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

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

    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New Custom1Exercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Each text stands above its picture (picture alignment 0).
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As Custom1Exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, 0, 0)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As Custom1Exercise In Items
            exercise.CalculateDimensions()
        Next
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

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer = Questions.WriteXml(writer, "Questions")
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As Custom1ValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        Questions.Clear()
        Questions.ReadXml(iterator, "Questions", "CustomQuestions.CustomQuestion")
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Do While iter.MoveNext
            Dim valueSet As New Custom1ValueSet
            ' ReadXml reads the attributes of the valueSet element itself.
            valueSet.ReadXml(iter.Clone())
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As Custom1Exercise = TryCast(item, Custom1Exercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As Custom1 = CType(MemberwiseClone(), Custom1)
        cln._questions = CType(Questions.Clone(), TCollection(Of CustomQuestion))
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of Custom1ValueSet))
        cln = CType(MyBase.Clone(cln), Custom1)
        Return cln
    End Function

#End Region

End Class
End Namespace
