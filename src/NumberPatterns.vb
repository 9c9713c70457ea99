Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of number patterns: each shows the first terms of a pattern that grows (or shrinks)
''' by the same step, and the student writes the next term. ValueSets(i) backs Items(i).
''' </summary>
Public Class NumberPatterns
    Inherits ExerciseSet

#Region " Class Variables "

    Private _valueSets As New TCollection(Of NumberPatternsValueSet)

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of NumberPatternsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property StartRangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property StartRangeLow As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property StepRangeHigh As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property StepRangeLow As Integer = 2

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 2, 10)>
    Public Property NumberOfTerms As Integer = 4

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator
        Dim visitor As PropertyEnumerator

        current = propGrid.AppendProperty(parent, 2, "Number of Terms", Me, "NumberOfTerms", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets how many terms of each pattern are shown. Valid values: 2 to 10."

        current = propGrid.AppendSubCategory(parent, 1, "First Term")
        visitor = propGrid.AppendProperty(current, 1, "Range High", Me, "StartRangeHigh", "")
        visitor.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 999."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        visitor = propGrid.AppendProperty(current, 1, "Range Low", Me, "StartRangeLow", "")
        visitor.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 999."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendSubCategory(parent, 1, "Step")
        visitor = propGrid.AppendProperty(current, 1, "Range High", Me, "StepRangeHigh", "")
        visitor.Property.Comment = "Sets the high end of the step range; a negative step counts down. Valid values: -99 to 99."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        visitor = propGrid.AppendProperty(current, 1, "Range Low", Me, "StepRangeLow", "")
        visitor.Property.Comment = "Sets the low end of the step range; a negative step counts down. Valid values: -99 to 99."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "NumberPatterns"
        Name = "Number Patterns"
        Instructions.Text = "Write the next number in each pattern."
        HasAnswerBank = True
        NumberOfExercises = 10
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
    ''' Each pattern starts at a number from the first-term range and moves by a step from the step
    ''' range (never 0 while the range holds another step). Start 3, step 4 and four terms give
    ''' "3, 7, 11, 15," with 19 as the answer.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim startLow As Integer = MyMath.Utilities.CheckMinValue(StartRangeLow, StartRangeHigh)
        Dim stepLow As Integer = MyMath.Utilities.CheckMinValue(StepRangeLow, StepRangeHigh)

        ValueSets.Clear()
        For i As Integer = 0 To NumberOfExercises - 1
            Dim start As Integer = MyRandom.Next(startLow, StartRangeHigh + 1)
            Dim increment As Integer = MyRandom.Next(stepLow, StepRangeHigh + 1)
            Dim tries As Integer = 0
            Do While increment = 0 AndAlso tries < 100
                increment = MyRandom.Next(stepLow, StepRangeHigh + 1)
                tries += 1
            Loop
            Dim terms As New List(Of String)
            For term As Integer = 0 To NumberOfTerms - 1
                terms.Add((start + term * increment).ToString("N0", CultureInfo.CurrentCulture))
            Next
            Dim valueSet As New NumberPatternsValueSet
            valueSet.Pattern = String.Join(", ", terms) & ","
            valueSet.Solution = (start + NumberOfTerms * increment).ToString("N0", CultureInfo.CurrentCulture)
            ValueSets.Add(valueSet)
        Next
    End Sub

    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New NumberPatternsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        For Each exercise As NumberPatternsExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As NumberPatternsExercise In Items
            exercise.CalculateDimensions()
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
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As NumberPatternsValueSet In ValueSets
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
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Do While iter.MoveNext
            Dim valueSet As New NumberPatternsValueSet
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
            Dim exercise As NumberPatternsExercise = TryCast(item, NumberPatternsExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As NumberPatterns = CType(MemberwiseClone(), NumberPatterns)
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of NumberPatternsValueSet))
        cln = CType(MyBase.Clone(cln), NumberPatterns)
        Return cln
    End Function

#End Region

End Class
