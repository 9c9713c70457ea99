Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.WordProblems
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters

Namespace CustomWordProblems

    ''' <summary>
    ''' Exercise set whose problems come from editable templates. ValueSets hold the generated
    ''' question and answer text and are what gets saved; Items holds the exercises, which are
    ''' always rebuilt from ValueSets.
    ''' </summary>
    Public Class MyWordProblems
        Inherits ExerciseSet

#Region "Declarations"

        ''' <summary>
        ''' Position matters: CreateExercises gives each exercise its index in this collection, and
        ''' the answer bank is updated by that index.
        ''' </summary>
        Private _valueSets As New TCollection(Of WordProblemsValueSet)
        'next collection will hold the problem templates which will store as xml file
        Private _problemTemplates As New TCollection(Of WordProblemTemplate)
        'next collection will hold the objects as objects but will store as xml document with objects element; no schema file needed
        Private _problemObjects As New TCollection(Of ProblemObject)
        'next collection will hold the names as objects but will store as xml document with names element; no schema file needed
        Private _problemNames As New TCollection(Of ProblemName)

        ''' <summary>
        ''' "Auto" is the default; the type converter supplies the other choices.
        ''' </summary>
        Private _exercisesPerRow As String = "Auto"

        Private _templateEditor As String = String.Empty
        Private _objectsEditor As String = String.Empty
        Private _namesEditor As String = String.Empty

        'Number Format
        Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#End Region 'Declarations

#Region "Properties"

        'child result collection
        Public ReadOnly Property ValueSets() As TCollection(Of WordProblemsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        'we will not allow for a physical clone of this collection. To clone you must copy the xml file
        Public ReadOnly Property ProblemTemplates() As TCollection(Of WordProblemTemplate)
            Get
                Return _problemTemplates
            End Get
        End Property

        Public ReadOnly Property ProblemObjects() As TCollection(Of ProblemObject)
            Get
                Return _problemObjects
            End Get
        End Property

        Public ReadOnly Property ProblemNames() As TCollection(Of ProblemName)
            Get
                Return _problemNames
            End Get
        End Property

        <System.ComponentModel.Browsable(True), System.ComponentModel.TypeConverter(GetType(ConverterQuestionsPerRowLimited2))> Overrides Property ExercisesPerRow() As String
            Get
                Return _exercisesPerRow
            End Get
            Set(ByVal value As String)
                _exercisesPerRow = value
            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Property TemplateEditor() As String
            Get
                Return _templateEditor
            End Get
            Set(ByVal value As String)
                ' Always stores an empty string. The property only exists to give the grid an edit
                ' button row, so any value the grid passes in is dropped.
                value = String.Empty
                _templateEditor = value
            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Property ObjectsEditor() As String
            Get
                Return _objectsEditor
            End Get
            Set(ByVal value As String)
                ' Always stores an empty string, for the same reason as TemplateEditor.
                value = String.Empty
                _objectsEditor = value
            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> Property NamesEditor() As String
            Get
                Return _namesEditor
            End Get
            Set(ByVal value As String)
                ' Always stores an empty string, for the same reason as TemplateEditor.
                value = String.Empty
                _namesEditor = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("All Numbers as Numerals", "Numbers Less than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words")> Property NumberFormat() As NumberFormatType
            Get
                Return _numberFormat
            End Get
            Set(ByVal value As NumberFormatType)
                _numberFormat = value
            End Set
        End Property

#End Region 'Properties

#Region "Methods"

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim pEnumerator As PropertyEnumerator = Nothing
            Dim pEnum2 As PropertyEnumerator = Nothing
            Dim pEnum3 As PropertyEnumerator = Nothing

            pEnumerator = GetInitialProperties(propGrid)

            'appended properties for my Custom Word Problems
            pEnum2 = propGrid.AppendProperty(pEnumerator, 12, "Edit Problem Templates", Me, "TemplateEditor", "")
            pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pEnum2.Property.ImageIndex = 0
            pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "Opens the problem templates editor."
            pEnum2 = propGrid.AppendProperty(pEnumerator, 13, "Edit Problem Objects", Me, "ObjectsEditor", "")
            pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pEnum2.Property.ImageIndex = 1
            pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "Opens the problem objects editor."
            pEnum2 = propGrid.AppendProperty(pEnumerator, 14, "Edit Problem Names", Me, "NamesEditor", "")
            pEnum2.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pEnum2.Property.ImageIndex = 2
            pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
            pEnum2.Property.Comment = "Opens the problem names editor."
            pEnum2 = propGrid.AppendProperty(pEnumerator, 3, "Number Format", Me, "NumberFormat", "")
            pEnum2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pEnum2.Property.Value.Look = New PropertyRadioButtonLook
            ' One row of height per displayed value, so each of the four radio options gets its
            ' own line.
            pEnum2.Property.HeightMultiplier = pEnum2.Property.Value.GetDisplayedValues.Length
            ' Number words are fixed into each value set when it is generated, so changing the
            ' format is tagged for regeneration, not just a refresh.
            pEnum2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            pEnum2.Property.Comment = "Sets the formatting for numbers in the problems. Note that currency, decimal, and fractional values are not currently included in number formatting as words."

            ' Runs after the custom rows are appended.
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Every new instance reads the template, object and name files. ValueSets stays empty
        ''' until GenerateNewData or ReadElement fills it.
        ''' </summary>
        Public Sub New()
            ElementName = "CustomWordProblems.MyWordProblems"
            Name = "Custom Word Problems"
            Instructions.Text = "Solve."
            HasAnswerBank = True
            HasDuplicateWarning = False

            'will need to load templates from data file; might be relative or full path
            LoadTemplates()
            'will need to load objects from data file; path may be relative or full path
            _problemObjects = ProblemUtilities.LoadObjects(FormWorkspace.AppSettings.MyFilePaths.ProblemObjectsFilePath)
            'will need to load names from data file; path may be relative or full path
            _problemNames = ProblemUtilities.LoadNames(FormWorkspace.AppSettings.MyFilePaths.ProblemNamesFilePath)
        End Sub

        ''' <summary>
        ''' Any failure falls back to the default templates: an unreadable file, the wrong data file
        ''' type, or zero templates read. Apart from an empty verified path, each failure also
        ''' clears the stored path, so later loads go straight to the defaults.
        ''' </summary>
        Private Sub LoadTemplates()
            'will need to load templates from data file; might be relative or full path
            Dim templatesPath As String = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.MyFilePaths.WordProblemTemplatesFilePath)
            If templatesPath = String.Empty Then
                'use default templates
                _problemTemplates = WordProblemsUtilities.GetDefaultTemplates()
            Else
                Dim xmlDoc As New XmlDocument
                xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(templatesPath)
                'if fail, use defaults
                If xmlDoc Is Nothing Then
                    _problemTemplates = WordProblemsUtilities.GetDefaultTemplates()
                    'now we need to replace path because bad xml document
                    FormWorkspace.AppSettings.MyFilePaths.WordProblemTemplatesFilePath = String.Empty
                    Exit Sub
                End If
                Dim nav As XPathNavigator = xmlDoc.CreateNavigator()
                If Not XmlUtilities.DataFileTypeIsMatch(nav, "CustomWordProblemTemplates") Then
                    'use defaults
                    _problemTemplates = WordProblemsUtilities.GetDefaultTemplates()
                    'now we need to replace path because bad xml document
                    FormWorkspace.AppSettings.MyFilePaths.WordProblemTemplatesFilePath = String.Empty
                    Exit Sub
                End If
                Dim mainIterator As XPathNodeIterator
                mainIterator = nav.SelectDescendants("WordProblemTemplates", "http://www.zallalor.com", True)
                mainIterator.MoveNext()
                ' ReadXml adds to the collection created with the field, which is still empty at
                ' this point.
                ProblemTemplates.ReadXml(mainIterator, "WordProblemTemplates", "CustomWordProblems.WordProblemTemplate")
                If ProblemTemplates.Count = 0 Then
                    'use defaults
                    _problemTemplates = WordProblemsUtilities.GetDefaultTemplates()
                    'now we need to replace path because bad xml document
                    FormWorkspace.AppSettings.MyFilePaths.WordProblemTemplatesFilePath = String.Empty
                    Exit Sub
                End If
            End If

        End Sub

        ''' <summary>
        ''' Order matters: exercises are built from the new value sets, and structures are built on
        ''' those exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            'must first GenerateNewData
            GenerateNewData()
            'second, must create exercises
            CreateExercises()
            'third, create necessary structures
            CreateStructure()
            'set tags appropriately
            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' No GenerateNewData here, because ValueSets was already read from the file.
            ' Regenerating would replace the saved problems.
            CreateExercises()
            'create necessary structures
            CreateStructure()
            'need to refresh structure and set exercise indexes
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            'need to refresh structure and set exercise indexes
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            'first, must update exercise set
            'mainly when number of exercises increase
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub GenerateNewData()
            'first, we must create a new collection of only active templates
            Dim activeTemplates As New TCollection(Of WordProblemTemplate)
            For Each pt As WordProblemTemplate In ProblemTemplates
                If pt.Active Then
                    ' Only active templates are copied, so changes made during generation never
                    ' touch the stored collection.
                    activeTemplates.Add(DirectCast(pt.Clone(), WordProblemTemplate))
                End If
            Next
            If activeTemplates.Count = 0 Then
                'must add one safe sample template
                activeTemplates.Add(WordProblemsUtilities.GetSafetyProblemTemplate())
            End If
            ' Same collection, not a copy. The safety template added above means there is always
            ' at least one template to pick from.
            Dim fullTemplatesCollection As TCollection(Of WordProblemTemplate) = activeTemplates

            Dim fullObjectCollection As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemObjects)

            Dim tempArray As ArrayList
            Dim tempArray2 As ArrayList
            Dim tempArray3 As ArrayList
            ' Index lists are six times the number of exercises long. For example, 20 exercises
            ' give 120 entries per list.
            tempArray = MyMath.Utilities.GetRandomIndexArray(fullObjectCollection.Count, NumberOfExercises * 6)

            'next, we gather the active names, as mixed, male and female collections, each with its own random index list
            Dim mixedNamesCollection As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
            tempArray2 = MyMath.Utilities.GetRandomIndexArray(mixedNamesCollection.Count, NumberOfExercises * 6)
            Dim maleNamesCollection As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
            tempArray3 = MyMath.Utilities.GetRandomIndexArray(maleNamesCollection.Count, NumberOfExercises * 6)
            Dim femaleNamesCollection As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
            Dim tempArray4 As ArrayList
            tempArray4 = MyMath.Utilities.GetRandomIndexArray(femaleNamesCollection.Count, NumberOfExercises * 6)
            'this temporary array is sufficient because it allows us to use the range of indexes for the collection as if
            'the result is random. We actually created a much larger index list then needed to prevent repetition

            'next we must collect the number of duplicate questions and answers
            DuplicateCount = 0

            ValueSets.Clear()

            Dim mainString As String = String.Empty
            Dim questionString As String = String.Empty
            Dim answerString As String = String.Empty
            Dim answerProblemString As String = String.Empty
            Dim objectString As String = String.Empty

            ' Each problem gets up to six tries, with attempts running 0 to 5. If the sixth try is
            ' still a duplicate, it is kept anyway and counted once in DuplicateCount.
            For i As Integer = 0 To NumberOfExercises - 1
                Dim valueSet As New WordProblemsValueSet
                Dim attempts As Integer = 0
                Do Until attempts > 5
                    'a random template index
                    Dim index As Integer = MyRandom.Next(0, fullTemplatesCollection.Count) 'returns a random number between 0 and 1 less than the count
                    'choose a random template
                    Dim referenceTemplate As New WordProblemTemplate
                    'these properties must be copied... they will not change
                    referenceTemplate.Formula = fullTemplatesCollection(index).Formula
                    'remove spaces from formula
                    referenceTemplate.Formula = WordProblemsUtilities.CleanFormula(referenceTemplate.Formula)
                    referenceTemplate.AnswerTemplate = fullTemplatesCollection(index).AnswerTemplate
                    referenceTemplate.QuestionTemplate = fullTemplatesCollection(index).QuestionTemplate
                    referenceTemplate.QuestionTemplate = WordProblemsUtilities.CleanTemplateText(referenceTemplate.QuestionTemplate)
                    'now set the values for the tags
                    'call parse template tags
                    referenceTemplate.ParseTemplateTags()
                    'now want to cycle through each parameter
                    Dim currentGroupNumber As Integer
                    ' A VB local declared inside a loop without an initializer keeps its value
                    ' from the previous pass. So these counters keep moving through the index
                    ' lists across attempts and across problems, instead of restarting at 0.
                    ' Adding "= 0" would make every problem draw the same names and object.
                    Dim mixedNamesIndex As Integer
                    Dim maleNamesIndex As Integer
                    Dim femaleNamesIndex As Integer
                    Dim usedArrayIndex As Integer
                    Dim namesArrayIndex As Integer
                    ' Wraps to the start once the object index list is used up.
                    If currentGroupNumber >= tempArray.Count Then currentGroupNumber = 0
                    ' The object is picked once per attempt, before the tags are read. Every
                    ' ProblemObject tag in one template gets the same object, yet the counter
                    ' moves on once per such tag.
                    usedArrayIndex = CInt(tempArray(currentGroupNumber))
                    For p As Integer = 0 To referenceTemplate.TemplateTags.Count - 1
                        'we are setting the numbers and names and objects first
                        objectString = referenceTemplate.TemplateTags(p).Tag
                        Select Case referenceTemplate.TemplateTags(p).TagType
                            Case TagTypeEnumeration.Number
                                Dim fromNum As Decimal = WordProblemsUtilities.GetValueFromTag(objectString, 0)
                                Dim toNum As Decimal = WordProblemsUtilities.GetValueFromTag(objectString, 1)
                                Dim grateatestDecimalPlaces As Integer = WordProblemsUtilities.GetGreatestNumberOfDecimalPlaces(fromNum, toNum)
                                'gets a random number, which can have decimal places
                                Dim numeralValue As Decimal = WordProblemsUtilities.GetRandomDecimal(fromNum, toNum, grateatestDecimalPlaces)
                                ' Value keeps the numeral for the formula. ValueFormatted is what
                                ' the question shows, and it may become words below.
                                referenceTemplate.TemplateTags(p).Value = CType(numeralValue, String)
                                referenceTemplate.TemplateTags(p).ValueFormatted = CType(numeralValue, String)
                                ' Ranges with any decimal places always keep the numeral, even
                                ' under "All Numbers as Words".
                                If grateatestDecimalPlaces = 0 Then
                                    'only whole numbers can be words
                                    referenceTemplate.TemplateTags(p).ValueFormatted = WordProblemsUtilities.NumberValueToWords(numeralValue, NumberFormat)
                                End If
                            Case TagTypeEnumeration.Name
                                'the name gender in the template determines which of three collections we use
                                'for mixed, we add the gender of the name pulled from the mixed collection to the tag itself
                                If mixedNamesIndex >= tempArray2.Count Then mixedNamesIndex = 0
                                namesArrayIndex = CInt(tempArray2(mixedNamesIndex))
                                referenceTemplate.TemplateTags(p).Value = mixedNamesCollection(namesArrayIndex).Name
                                referenceTemplate.TemplateTags(p).NameGender = mixedNamesCollection(namesArrayIndex).Gender
                                mixedNamesIndex += 1
                            Case TagTypeEnumeration.NameMale
                                If maleNamesIndex >= tempArray3.Count Then maleNamesIndex = 0
                                namesArrayIndex = CInt(tempArray3(maleNamesIndex))
                                referenceTemplate.TemplateTags(p).Value = maleNamesCollection(namesArrayIndex).Name
                                referenceTemplate.TemplateTags(p).NameGender = maleNamesCollection(namesArrayIndex).Gender
                                maleNamesIndex += 1
                            Case TagTypeEnumeration.NameFemale
                                If femaleNamesIndex >= tempArray4.Count Then femaleNamesIndex = 0
                                namesArrayIndex = CInt(tempArray4(femaleNamesIndex))
                                referenceTemplate.TemplateTags(p).Value = femaleNamesCollection(namesArrayIndex).Name
                                referenceTemplate.TemplateTags(p).NameGender = femaleNamesCollection(namesArrayIndex).Gender
                                femaleNamesIndex += 1
                            Case TagTypeEnumeration.ProblemObject
                                referenceTemplate.TemplateTags(p).Value = fullObjectCollection(usedArrayIndex).Plural
                                ' Kept for ProcessAnswer below. With more than one object tag, the
                                ' last one read wins.
                                answerProblemString = fullObjectCollection(usedArrayIndex).Plural
                                currentGroupNumber += 1
                        End Select
                    Next
                    'then set question text
                    referenceTemplate.ProcessQuestion()
                    valueSet.QuestionText = referenceTemplate.QuestionText

                    Dim answerText As String = String.Empty
                    Dim errorText As String = String.Empty
                    Dim valueText As String = String.Empty
                    Dim valueTextFormatted As String = String.Empty
                    Dim answerWarning As String = String.Empty

                    'now must work on answer
                    'then calculate answer, requires formula and values
                    If referenceTemplate.Formula.Trim = String.Empty Then
                        'need to handle error of no formula
                        errorText = "No formula."
                    Else
                        'this formula will have the ans tag for the solution
                        'this formula will also have tags of the type formula
                        referenceTemplate.ParseAnswerTags()

                        'for each tag of the type FormulaTag, we will process the formula
                        referenceTemplate.ParseFormulaTags()

                        'call calculate answer
                        referenceTemplate.CalculateAnswer()
                        'need to double-check for formula errors here
                        If referenceTemplate.Solution.Trim = String.Empty Then
                            'need to handle error of no formula
                            errorText = "Formula has error(s)."
                        Else
                            'check that the solution is not a string
                            If referenceTemplate.Solution.Trim.Substring(0, 1) = "#" Then
                                'handle as error
                                errorText = referenceTemplate.Solution.Trim.Substring(1)
                            Else
                                'this is the unformatted solution
                                valueText = referenceTemplate.Solution.Trim
                                ' Both the numeral and its word form are passed to the answer, so
                                ' the answer template can use either.
                                valueTextFormatted = WordProblemsUtilities.NumberValueToWords(referenceTemplate.Solution.Trim, NumberFormat)
                                ' Only set when there is a numeric solution. On a formula error,
                                ' SolutionValue stays at its default.
                                valueSet.SolutionValue = valueText
                            End If
                        End If
                        ' A missing <ans> tag still leaves SolutionValue set, but the answer text
                        ' becomes the warning.
                        If referenceTemplate.AnswerTags.Count = 0 Then
                            'need error here, missing answer tag
                            answerWarning = "Answer tag <ans> missing."
                        Else
                            ' need answer phrase with tags replaced
                            If valueText.Trim <> String.Empty Then
                                referenceTemplate.ProcessAnswer(valueText, valueTextFormatted, answerProblemString)
                            End If
                        End If
                    End If
                    ' Precedence: a formula error shows first, then the missing-tag warning, then
                    ' the processed answer. Problems with errors still reach the worksheet with
                    ' the message as their answer.
                    If errorText.Trim <> String.Empty Then
                        answerText += errorText
                    Else
                        If answerWarning.Trim <> String.Empty Then
                            answerText += answerWarning
                        Else
                            answerText += referenceTemplate.AnswerText
                        End If
                    End If

                    valueSet.AnswerText = answerText

                    'now need to confirm the problem is not a duplicate
                    If IsDuplicate(valueSet) = False Then
                        Exit Do
                    Else
                        If attempts = 5 Then DuplicateCount += 1
                    End If

                    attempts += 1
                Loop
                ' The format in use is recorded with each value set.
                valueSet.NumberFormat = NumberFormat
                ValueSets.Add(valueSet)

            Next
            ' Only ever set to True here. A run with no duplicates does not clear an earlier True.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        Private Function IsDuplicate(ByVal valueSet As WordProblemsValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1
                ' A duplicate needs both the answer and question text to match exactly. The same
                ' question with a different answer is not a duplicate.
                If ValueSets(i).AnswerText = valueSet.AnswerText AndAlso ValueSets(i).QuestionText = valueSet.QuestionText Then
                    'duplicate found
                    Return True
                End If
            Next
            Return False
        End Function

        Public Sub CreateExercises()
            Items.Clear()
            For i As Integer = 0 To ValueSets.Count - 1
                Dim wordProblemsExercise As New WordProblemsExercise(ValueSets(i))
                ' EditItem uses this index to update the matching answer bank entry.
                wordProblemsExercise.ExerciseIndex = i
                'add to data collection
                Items.Add(wordProblemsExercise)
            Next
        End Sub

        Public Sub CreateStructure()
            For Each exer As Exercise In Items
                exer.CreateStructure()
            Next
        End Sub

        Public Sub RefreshStructure()
            ' Every item must be a WordProblemsExercise, or the For Each cast throws. All
            ' formatting and numbering is finished before any dimensions are calculated in the
            ' second pass.
            For Each exer As WordProblemsExercise In Items

                exer.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
                exer.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next
            For Each exer As WordProblemsExercise In Items
                exer.CalculateDimensions()
            Next
        End Sub

        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            Dim itemColumnWidth As Integer
            If numberOfItemColumns > 1 Then
                ' With several item columns, 8 is kept as a gap. For example, a column width of
                ' 300 gives 292 per item.
                itemColumnWidth = columnWidth - 8
            Else
                itemColumnWidth = columnWidth
            End If
            For Each exer As WordProblemsExercise In Items
                exer.ReCalculateDimensions(itemColumnWidth)
            Next
            'this will set answer line options and answer line width
            SetAnswerLines()
        End Sub

        ''' <summary>
        ''' All answer lines share one width, the widest label, but never narrower than "99" drawn
        ''' in the current font.
        ''' </summary>
        Public Sub SetAnswerLines()
            'first, find the maximum width for answer line options
            Dim maxAnsLineWidth As Integer = Utilities.GetStringWidth("99", Appearance.MyFont)
            For Each exer As WordProblemsExercise In Items
                Dim tempLineWidth As Integer = exer.AcquireAnswerLabelWidth
                If tempLineWidth > maxAnsLineWidth Then
                    maxAnsLineWidth = tempLineWidth
                End If
            Next

            For Each exer As WordProblemsExercise In Items
                exer.AnswerLineWidth = maxAnsLineWidth
                exer.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim valueSetsTemp As New TCollection(Of WordProblemsValueSet)
            Dim exercisesTemp As New ItemCollection
            ' One permutation is applied to both collections, so each exercise stays paired with
            ' its value set. For example, the order 2,0,1 moves set 2 and exercise 2 to the front
            ' together.
            Dim tempArray As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            For i As Integer = 0 To ValueSets.Count - 1 'this indicates which index from used array to choose
                valueSetsTemp.Add(DirectCast(ValueSets(tempArray(i)).Clone, WordProblemsValueSet))
                exercisesTemp.Add(DirectCast(Items(tempArray(i)).Clone, Exercise))
            Next
            ' The copies are built first, because the originals are cleared before refilling.
            ValueSets.Clear()
            Items.Clear()
            For Each tempSet As WordProblemsValueSet In valueSetsTemp
                ValueSets.Add(DirectCast(tempSet.Clone, WordProblemsValueSet))
            Next
            CreateExercises()
            CreateStructure()
        End Sub

        ''' <summary>
        ''' Only the value sets are written with the document. Templates, objects and names live in
        ''' their own data files.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            'write declarations first
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            '1. parent attributes for class
            writer = MyBase.WriteElement(writer)
            '2. next the child collection of results
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each wps As WordProblemsValueSet In ValueSets
                writer = wps.WriteXml(writer)
            Next
            writer.WriteEndElement()
            'close first element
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
            'read declarations first
            XmlUtilities.ReadProperties(iterator, Me, "General")
            '1. parent attributes for class
            MyBase.ReadElement(iterator)
            '2. next the child collection of results
            Dim subIterator1 As XPathNodeIterator
            ' Takes the first ValueSets element found under the current node. Each child element
            ' is one value set, and its own child elements are that set's fields.
            subIterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            subIterator1.MoveNext()
            subIterator1 = subIterator1.Current.SelectChildren(XPathNodeType.Element)
            If subIterator1.Count > 0 Then
                Dim subIterator2 As XPathNodeIterator
                While subIterator1.MoveNext
                    Dim vs As New WordProblemsValueSet
                    subIterator2 = subIterator1.Current.SelectChildren(XPathNodeType.Element)
                    vs.ReadXml(subIterator2)
                    ' Appends without clearing, so this expects ValueSets to still be empty, as it
                    ' is on a newly constructed set.
                    ValueSets.Add(vs)
                End While
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            'read declarations first
            XmlUtilities.ReadProperties(iterator, Me, "General")
            '1. parent attributes for class
            MyBase.ReadOptions(iterator)
        End Sub

        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing Then Return False
            If item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
            Dim exer As WordProblemsExercise = TryCast(item, WordProblemsExercise)
            If exer Is Nothing Then Return False
            If exer.Edit Then
                ' After a successful edit, the answer bank entry at this exercise's index is
                ' replaced with its new formatted solution.
                AnswerBank.ChangeAnswerBank(exer.ExerciseIndex, exer.AcquireFormattedSolution)
                Return True
            Else
                Return False
            End If
        End Function

        Public Overrides Function EditElement1() As Boolean
            ' The dialog works on a clone, so Cancel leaves the templates unchanged. Names and
            ' objects are passed without cloning.
            Using templatesDialog As New WordProblemsTemplateEditor(DirectCast(ProblemTemplates.Clone, TCollection(Of WordProblemTemplate)), NumberFormat, ProblemNames, ProblemObjects)
            Dim res As DialogResult = templatesDialog.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                ' On OK the whole worksheet is regenerated, which replaces every problem and any
                ' manual edits. The new templates are not written to the templates file here.
                _problemTemplates = DirectCast(templatesDialog.ProblemTemplates.Clone, TCollection(Of WordProblemTemplate))
                ExerciseSetGenerate()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        Public Overrides Function EditElement2() As Boolean
            Using objectsDialog As New ProblemObjectsEditor(DirectCast(ProblemObjects.Clone, TCollection(Of ProblemObject)))
            Dim res As DialogResult = objectsDialog.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                ' Same pattern as the templates editor: edit a clone, then on OK replace the
                ' collection and regenerate.
                _problemObjects = DirectCast(objectsDialog.ProblemObjects.Clone, TCollection(Of ProblemObject))
                ExerciseSetGenerate()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        Public Overrides Function EditElement3() As Boolean
            Using namesDialog As New ProblemNamesEditor(DirectCast(ProblemNames.Clone, TCollection(Of ProblemName)))
            Dim res As DialogResult = namesDialog.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                ' Same pattern as the templates editor: edit a clone, then on OK replace the
                ' collection and regenerate.
                _problemNames = DirectCast(namesDialog.ProblemNames.Clone, TCollection(Of ProblemName))
                ExerciseSetGenerate()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        Public Overrides Function Clone() As Object
            'this should be considered equivalent to a deep copy
            'not exact for this object due to random nature
            Dim result As MyWordProblems = DirectCast(MemberwiseClone(), MyWordProblems)
            'clone objects
            result._valueSets = DirectCast(ValueSets.Clone, TCollection(Of WordProblemsValueSet))
            ' Base data is copied after the value sets are replaced.
            result = DirectCast(MyBase.Clone(result), MyWordProblems)
            Return result
        End Function

#End Region 'Methods

    End Class
End Namespace
