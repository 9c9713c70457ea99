Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems
    ''' <summary>
    ''' Worksheet of division word problems: each fills one of the default templates with two
    ''' numbers and their quotient, names and an object, and asks for the number it leaves out.
    ''' </summary>
    Public Class ProblemsDivision
        Inherits ExerciseSet

        Private _valueSets As New TCollection(Of ProblemsDivisionValueSet)

        Public ReadOnly Property ValueSets() As TCollection(Of ProblemsDivisionValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Property FirstValueMin As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Property FirstValueMax As Integer = 10

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Property SecondValueMin As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Property SecondValueMax As Integer = 10

        <Browsable(True), PropertyValueDisplayedAs("All Numbers as Numerals", "Numbers Less Than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words")>
        Public Property NumberFormat As NumberFormatType = NumberFormatType.AllNumbersAsNumerals

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            Dim format As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 3, "Number Format", Me, "NumberFormat", "")
            format.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            format.Property.Value.Look = New PropertyRadioButtonLook
            format.Property.HeightMultiplier = format.Property.Value.GetDisplayedValues.Length
            format.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            format.Property.Comment = "Sets whether the numbers in the problems are written as numerals or as words."
            AppendRange(propGrid, initialProperty, "Quotient", "FirstValueMin", "FirstValueMax")
            AppendRange(propGrid, initialProperty, "Divisor", "SecondValueMin", "SecondValueMax")
            GetFinalProperties(propGrid)
        End Sub

        Private Sub AppendRange(propGrid As PropertyGrid, parent As PropertyEnumerator, category As String, minName As String, maxName As String)
            Dim currentCategory As PropertyEnumerator = propGrid.AppendSubCategory(parent, 1, category)
            Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, minName, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the smallest " & category.ToLowerInvariant() & ". Valid values: 1 to 9999"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, maxName, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the largest " & category.ToLowerInvariant() & ". Valid values: 1 to 9999"
        End Sub

        Public Sub New()
            ElementName = "WordProblems.ProblemsDivision"
            Name = "Word Problems - Division"
            Instructions.Text = "Solve each problem."
            HasAnswerBank = True
            NumberOfExercises = 5
        End Sub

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
        ''' Each problem takes a random active template (the safety template when none is), two
        ''' different names of either gender, two male and two female names, an object, and
        ''' numbers from the ranges (a minimum above its maximum comes down to it): the dividend is the divisor times the quotient, so it divides without remainder.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim templates As TCollection(Of BasicOpsProblemTemplate) = ProblemUtilities.GetActiveTemplatesCollection(ProblemsDivisionUtilities.GetDefaultTemplates())
            If templates.Count = 0 Then templates.Add(ProblemsDivisionUtilities.GetSafetyProblemTemplate())
            Dim defaultNames As TCollection(Of ProblemName) = ProblemUtilities.GetDefaultNames()
            Dim names As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(defaultNames, "mixed")
            Dim maleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(defaultNames, "male")
            Dim femaleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(defaultNames, "female")
            Dim objects As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemUtilities.GetDefaultObjects())
            Dim firstMin As Integer = CheckMinValue(FirstValueMin, FirstValueMax)
            Dim secondMin As Integer = CheckMinValue(SecondValueMin, SecondValueMax)

            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New ProblemsDivisionValueSet
                valueSet.ProblemTemplate = templates(MyRandom.Next(templates.Count)).Text
                Dim pair As Integer() = TwoIndexes(names.Count)
                valueSet.Name1 = names(pair(0)).Name
                valueSet.Name2 = names(pair(1)).Name
                pair = TwoIndexes(maleNames.Count)
                valueSet.NameMale1 = maleNames(pair(0)).Name
                valueSet.NameMale2 = maleNames(pair(1)).Name
                pair = TwoIndexes(femaleNames.Count)
                valueSet.NameFemale1 = femaleNames(pair(0)).Name
                valueSet.NameFemale2 = femaleNames(pair(1)).Name
                Dim problemObject As ProblemObject = objects(MyRandom.Next(objects.Count))
                valueSet.SingularObject = problemObject.Singular
                valueSet.PluralObject = problemObject.Plural
                valueSet.NumberFormat = NumberFormat
                Dim first As Integer = MyRandom.Next(firstMin, FirstValueMax + 1)
                Dim second As Integer = MyRandom.Next(secondMin, SecondValueMax + 1)
                ' Value1 is the divisor and Value2 the dividend, as GetProblemText reads them.
                valueSet.Value1 = second
                valueSet.Value2 = first * second
                valueSet.Result = first
                valueSet.CreateQuestion()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' Two different positions below count (count is at least 2, as the name lists are).
        ''' </summary>
        Private Function TwoIndexes(count As Integer) As Integer()
            Dim first As Integer = MyRandom.Next(count)
            Dim second As Integer = (first + 1 + MyRandom.Next(count - 1)) Mod count
            Return {first, second}
        End Function

        Public Sub CreateExercises()
            Me.Items.Clear()
            For i As Integer = 0 To Me.ValueSets.Count - 1
                Dim exercise As New ProblemsDivisionExercise(Me.ValueSets(i))
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        Public Sub RefreshStructure()
            For Each exercise As ProblemsDivisionExercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As ProblemsDivisionExercise In Items
                exercise.CalculateDimensions()
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' Each problem's text wraps to the width of its column.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim itemColumnWidth As Integer = If(numberOfItemColumns > 1, columnWidth - 8, columnWidth)
            For Each exercise As ProblemsDivisionExercise In Items
                exercise.ReCalculateDimensions(itemColumnWidth)
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
            Dim scrambledValueSets As New TCollection(Of ProblemsDivisionValueSet)
            For i As Integer = 0 To Me.ValueSets.Count - 1
                scrambledValueSets.Add(Me.ValueSets(scrambledIntegers(i)))
            Next
            _valueSets = scrambledValueSets
            CreateExercises()
            CreateStructure()
        End Sub

        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As ProblemsDivisionValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Every child element of ValueSets is one value set: its problem text and solution.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            If Not valueSetsIterator.MoveNext() Then Exit Sub
            Dim childIterator As XPathNodeIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
            Me.ValueSets.Clear()
            Do While childIterator.MoveNext()
                ' ReadXml leaves its iterator on an attribute, so it gets one of its own.
                Dim valueSetIterator As XPathNodeIterator = childIterator.Current.Select(".")
                valueSetIterator.MoveNext()
                Dim valueSet As New ProblemsDivisionValueSet
                valueSet.ReadXml(valueSetIterator)
                Me.ValueSets.Add(valueSet)
            Loop
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            Dim exercise As ProblemsDivisionExercise = TryCast(item, ProblemsDivisionExercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim activity As ProblemsDivision = CType(Me.MemberwiseClone, ProblemsDivision)
            activity._valueSets = CType(Me.ValueSets.Clone, TCollection(Of ProblemsDivisionValueSet))
            activity = CType(MyBase.Clone(activity), ProblemsDivision)
            Return activity
        End Function

    End Class
End Namespace
