' Previews a word-problem template by filling its tags with sample values, solving its formula and
' showing the resulting question and answer in TextBoxCheck. CheckTemplate does the work when the
' class loads and again on each button click. It draws on the ProblemObjects and ProblemNames
' collections and the three text properties. These must be set before loading, because the check
' runs straight away. Formula errors take precedence over answer-template errors in the displayed
' message.
Imports ZallaLor.MathResourceStudio6.WordProblems
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace CustomWordProblems
Public Class WordProblemsTemplateChecker

#Region "Class Fields"
    ''' <summary>
    ''' Source pool for object tags, filtered down to its active entries each time the template is
    ''' checked.
    ''' </summary>
    Private _problemObjects As New TCollection(Of ProblemObject)
    ''' <summary>
    ''' Source pool for the mixed, male and female name tags, filtered into three separate active
    ''' collections per check.
    ''' </summary>
    Private _problemNames As New TCollection(Of ProblemName)
    ''' <summary>
    ''' Used to turn whole-number tag values and the solved answer into their formatted text, which
    ''' can be words.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
    ''' <summary>
    ''' An empty or whitespace-only template makes CheckTemplate show a message instead of parsing
    ''' anything.
    ''' </summary>
    Private _templateText As String = String.Empty
    Private _formulaText As String = String.Empty
    Private _answerText As String = String.Empty

#End Region

#Region "Class Properties"
    Friend Property ProblemObjects As TCollection(Of ProblemObject)
        Get
            Return _problemObjects
        End Get
        Set(value As TCollection(Of ProblemObject))
            _problemObjects = value
        End Set
    End Property

    Friend Property ProblemNames As TCollection(Of ProblemName)
        Get
            Return _problemNames
        End Get
        Set(value As TCollection(Of ProblemName))
            _problemNames = value
        End Set
    End Property

    Public Property NumberFormat As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    Public Property TemplateText As String
        Get
            Return _templateText
        End Get
        Set(value As String)
            _templateText = value
        End Set
    End Property

    Public Property FormulaText As String
        Get
            Return _formulaText
        End Get
        Set(value As String)
            _formulaText = value
        End Set
    End Property

    Public Property AnswerText As String
        Get
            Return _answerText
        End Get
        Set(value As String)
            _answerText = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Keeps the system message box font's face and style but fixes the sizes at 9 and 9.75 points.
    ''' This runs after InitializeComponent so the designer's font settings do not replace it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Dim mbf As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(mbf.Name, 9.0!, mbf.Style)
        Me.TextBoxCheck.Font = New Font(mbf.Name, 9.75!, mbf.Style)
    End Sub

    ''' <summary>
    ''' Running the check on load means the preview appears as soon as the class is shown.
    ''' </summary>
    Private Sub WordProblemsTemplateChecker_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        CheckTemplate()
    End Sub

    Private Sub ButtonCheckTemplate_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCheckTemplate.Click
        CheckTemplate()
    End Sub

    ''' <summary>
    ''' Builds a WordProblemTemplate from the current texts, assigns random values to each question
    ''' tag, then solves the formula and fills the answer template. The combined result goes into
    ''' TextBoxCheck.
    ''' </summary>
    Private Sub CheckTemplate()
        'Check template for proper tags
        If TemplateText.Trim = String.Empty Then
            TextBoxCheck.Text = "There is no template text to check."
        Else
            'Create random array lists used to generate random question and answer
            Dim activeObjects As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(Me.ProblemObjects)
            ' Each tag kind gets its own collection, random index list and cursor, so picks for
            ' one kind never shift picks for another.
            Dim activeObjectsRandomIndexArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(activeObjects.Count, 10) 'A count of 10 is used to determine the length of the random array list
            Dim objectsIndex As Integer
            Dim objectIndex As Integer
            Dim activeNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
            Dim activeNamesRandomIndexArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(activeNames.Count, 10) 'A count of 10 is used to determine the length of the random array list
            Dim activeNamesMale As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
            Dim activeNamesMaleRandomIndexArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(activeNamesMale.Count, 10) 'A count of 10 is used to determine the length of the random array list
            Dim activeNamesFemale As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
            Dim activeNamesFemaleRandomIndexArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(activeNamesFemale.Count, 10) 'A count of 10 is used to determine the length of the random array list
            Dim index As Integer
            Dim nameIndex, nameMaleIndex, nameFemaleIndex As Integer
            Dim greatestNumberOfDecimalPlacesInRange As Integer
            Dim ranomNumber As Decimal

            Dim problemTypeText As String = String.Empty
            Dim templateTags As String = String.Empty
            Dim formulaTags As String = String.Empty
            Dim answerTags As String = String.Empty
            Dim tokens As String = String.Empty

            'Create WPT object
            Dim WPT As New WordProblemTemplate
            ' The formula is cleaned before it is stored back on WPT, so later parsing and solving
            ' see only the cleaned text.
            WPT.Formula = Me.FormulaText

            'Clean up formula
            WPT.Formula = WordProblemsUtilities.CleanFormula(WPT.Formula)

            WPT.AnswerTemplate = Me.AnswerText
            ' ParseTemplateTags must run before the loop below, which reads and fills
            ' WPT.TemplateTags.
            WPT.QuestionTemplate = Me.TemplateText

            'Parse template
            WPT.ParseTemplateTags()

            'Process question template 
            'Get tags from template
            objectIndex = CType(activeObjectsRandomIndexArray.Item(objectsIndex), Int32)
            ' objectIndex is read once, before the loop, from the cursor's starting entry. Every
            ' object tag in one question therefore gets the same object.
            For i As Integer = 0 To WPT.TemplateTags.Count - 1
                templateTags = WPT.TemplateTags(i).Tag
                Select Case WPT.TemplateTags(i).TagType
                    Case TagTypeEnumeration.Number
                        'Create random number using the number range
                        Dim num1 As Decimal = WordProblemsUtilities.GetValueFromTag(templateTags, 0)
                        Dim num2 As Decimal = WordProblemsUtilities.GetValueFromTag(templateTags, 1)
                        ' The precision comes from whichever bound has more decimal places. For
                        ' example, a range of 1.5 to 10 gives one place, so the value stays as
                        ' digits. A range of 3 to 12 gives zero places, so ValueFormatted is
                        ' rewritten through NumberFormat.
                        greatestNumberOfDecimalPlacesInRange = WordProblemsUtilities.GetGreatestNumberOfDecimalPlaces(num1, num2)
                        ranomNumber = WordProblemsUtilities.GetRandomDecimal(num1, num2, greatestNumberOfDecimalPlacesInRange)
                        ' Value keeps the plain digits for the formula, while ValueFormatted is
                        ' the text shown in the question.
                        WPT.TemplateTags(i).Value = CStr(ranomNumber)
                        WPT.TemplateTags(i).ValueFormatted = CStr(ranomNumber)
                        'Check vaue is whole number
                        If greatestNumberOfDecimalPlacesInRange = 0 Then
                            WPT.TemplateTags(i).ValueFormatted = WordProblemsUtilities.NumberValueToWords(ranomNumber, NumberFormat)
                        End If
                    Case TagTypeEnumeration.Name
                        ' The cursor wraps to 0 once it passes the end of the index list, so extra
                        ' name tags reuse names in the same order. For example, with 3 entries and
                        ' 4 name tags, the fourth tag uses entry 0 again.
                        If Not nameIndex < activeNamesRandomIndexArray.Count Then nameIndex = 0
                        index = CType(activeNamesRandomIndexArray.Item(nameIndex), Int32)
                        WPT.TemplateTags(i).Value = activeNames.Item(index).Name
                        ' Gender is stored with the name.
                        WPT.TemplateTags(i).NameGender = activeNames.Item(index).Gender
                        nameIndex += 1
                    Case TagTypeEnumeration.NameMale
                        If Not nameMaleIndex < activeNamesMaleRandomIndexArray.Count Then nameMaleIndex = 0
                        index = CType(activeNamesMaleRandomIndexArray.Item(nameMaleIndex), Int32)
                        WPT.TemplateTags(i).Value = activeNamesMale.Item(index).Name
                        WPT.TemplateTags(i).NameGender = activeNamesMale.Item(index).Gender
                        nameMaleIndex += 1
                    Case TagTypeEnumeration.NameFemale
                        If Not nameFemaleIndex < activeNamesFemaleRandomIndexArray.Count Then nameFemaleIndex = 0
                        index = CType(activeNamesFemaleRandomIndexArray.Item(nameFemaleIndex), Int32)
                        WPT.TemplateTags(i).Value = activeNamesFemale.Item(index).Name
                        WPT.TemplateTags(i).NameGender = activeNamesFemale.Item(index).Gender
                        nameFemaleIndex += 1
                    ' The plural is also kept in problemTypeText, which is later passed to
                    ' ProcessAnswer.
                    Case TagTypeEnumeration.ProblemObject
                        WPT.TemplateTags(i).Value = activeObjects.Item(objectIndex).Plural
                        problemTypeText = activeObjects.Item(objectIndex).Plural
                        objectsIndex += 1
                    Case Else
                End Select
            Next

            'Process question template
            WPT.ProcessQuestion()

            'Get question text
            Dim questionText As String = WPT.QuestionText

            'Get answer text
            Dim answerMessageText As String = "Answer: "
            ' These start empty and are only filled when a problem or a solution is found. The
            ' checks below test for emptiness to decide what to show.
            Dim formulaProblemText As String = String.Empty
            Dim answerText As String = String.Empty
            Dim answerFormatedText As String = String.Empty
            Dim answerTagProblemText As String = String.Empty

            'Check formula
            'Check formula is not empty
            If WPT.Formula.Trim = String.Empty Then
                ' With no formula, the answer template is never parsed. The missing answer tag
                ' message therefore cannot appear in this case.
                formulaProblemText = "There is no formula to check."
            Else
                'Parse answer template
                WPT.ParseAnswerTags()
                'Parse formula
                WPT.ParseFormulaTags()
                'Solve formula
                WPT.CalculateAnswer()
                'Check solution is not empty
                If WPT.Solution.Trim = String.Empty Then
                    ' An empty solution means the formula could not be solved, and no specific
                    ' error text is available.
                    formulaProblemText = "Sorry, formula has unidentified error(s)."
                Else
                    'Check solution does not return an error
                    If WPT.Solution.Trim.Substring(0, 1) = "#" Then
                        ' A solution starting with '#' is an error, and the text after the '#'
                        ' becomes the message shown.
                        formulaProblemText = WPT.Solution.Trim.Substring(1) 'Get error
                    Else
                        answerText = WPT.Solution.Trim
                        ' answerText keeps the raw solution, while answerFormatedText is formatted
                        ' with NumberFormat, just as whole-number tags are.
                        answerFormatedText = WordProblemsUtilities.NumberValueToWords(WPT.Solution.Trim, NumberFormat)
                    End If
                End If
                'Check number of answer tags
                If WPT.AnswerTags.Count = 0 Then
                    ' The answer template must contain at least one answer tag. This is checked
                    ' even when solving has already failed.
                    answerTagProblemText = "Answer template requires an answer tag: <ans>."
                Else
                    'Process answer template
                    If answerText.Trim <> String.Empty Then
                        ' ProcessAnswer is only called when a solution exists, so error cases
                        ' never reach it.
                        WPT.ProcessAnswer(answerText, answerFormatedText, problemTypeText)
                    End If
                End If
            End If

            ' Only one message is shown, in this priority: formula error, then missing answer tag,
            ' then the processed answer text.
            If formulaProblemText.Trim <> String.Empty Then
                answerMessageText &= formulaProblemText
            Else
                If answerTagProblemText.Trim <> String.Empty Then
                    answerMessageText &= answerTagProblemText
                Else
                    answerMessageText &= WPT.AnswerText
                End If
            End If

            'Display 
            Me.TextBoxCheck.Text = WPT.QuestionText & ControlChars.NewLine & ControlChars.NewLine & answerMessageText
        End If

    End Sub

End Class
End Namespace
