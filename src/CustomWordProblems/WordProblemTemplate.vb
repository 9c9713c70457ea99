' Turns a word-problem template into question text, an evaluated solution and answer text. Three
' parse methods scan the question template, the formula and the answer template one character at a
' time and append the tags they find to three collections. CalculateAnswer rebuilds the formula as
' a plain arithmetic string, taking each Number value from the question tag that has the same key,
' and passes it to CalculateSolution, which evaluates it with the Bestcode MathParser.
' ProcessQuestion and ProcessAnswer then substitute the tag values back into the text. Nothing
' here sets the Value of a question tag, so those values must be assigned before CalculateAnswer
' or ProcessQuestion runs, and ParseAnswerTags must run before CalculateAnswer for its decimal
' limits to take effect.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace CustomWordProblems
''' <summary>
''' Holds one template with its parsed tags and generated texts, and supports shallow cloning and
''' XML reading and writing.
''' </summary>
Public Class WordProblemTemplate
    Implements ICloneable, IWriteRead
    'subclasses:
    '   formula tags (TCollection)
    '   template tags (TCollection)
    '   answer tags (TCollection)
    Dim m_solutionDecimalsMin As Integer
    ''' <summary>
    ''' Decimal solutions with more places than this are rounded to it; it stays 2 unless an ans tag
    ''' sets it.
    ''' </summary>
    Dim m_solutionDecimalsMax As Integer = 2


#Region "Declarations"
    Private _index As Integer
    Private _parseComponents As New TCollection(Of WordProblemsParseComponent)
    ''' <summary>
    ''' The parse methods only ever append to these three collections, so parsing the same text
    ''' twice leaves each tag in the list twice.
    ''' </summary>
    Private _templateTags As New TCollection(Of WordProblemsTemplateTag)
    Private _formulaTags As New TCollection(Of WordProblemsTemplateTag)
    Private _answerTags As New TCollection(Of WordProblemsTemplateTag)
    Private _templateText As String = String.Empty
    Private _templateRtf As String = String.Empty
    Private _questionText As String = String.Empty
    Private _active As Boolean
    Private _formula As String = String.Empty
    Private _answerTemplate As String = String.Empty
    Private _answerText As String = String.Empty
    Private _solution As String = String.Empty
#End Region

#Region "Properties"
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(value As Integer)
            _index = value
        End Set
    End Property

    Public ReadOnly Property ParseComponents() As TCollection(Of WordProblemsParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    Public Property TemplateTags() As TCollection(Of WordProblemsTemplateTag)
        Get
            Return _templateTags
        End Get
        Set(value As TCollection(Of WordProblemsTemplateTag))
            _templateTags = value
        End Set
    End Property

    Public Property FormulaTags() As TCollection(Of WordProblemsTemplateTag)
        Get
            Return _formulaTags
        End Get
        Set(value As TCollection(Of WordProblemsTemplateTag))
            _formulaTags = value
        End Set
    End Property

    Public Property AnswerTags() As TCollection(Of WordProblemsTemplateTag)
        Get
            Return _answerTags
        End Get
        Set(value As TCollection(Of WordProblemsTemplateTag))
            _answerTags = value
        End Set
    End Property

    ''' <summary>
    ''' Raw question text in which each tag is written between angle brackets; ParseTemplateTags and
    ''' ProcessQuestion both read it.
    ''' </summary>
    <Browsable(True)> Public Property QuestionTemplate() As String
        Get
            Return _templateText
        End Get
        Set(value As String)
            _templateText = value
        End Set
    End Property

    Public Property TemplateRtf() As String
        Get
            Return _templateRtf
        End Get
        Set(value As String)
            _templateRtf = value
        End Set
    End Property

    Public Property QuestionText() As String
        Get
            Return _questionText
        End Get
        Set(value As String)
            _questionText = value
        End Set
    End Property

    <Browsable(True)> Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(value As Boolean)
            _active = value
        End Set
    End Property

    <Browsable(True)> Public Property Formula() As String
        Get
            Return _formula
        End Get
        Set(value As String)
            _formula = value
        End Set
    End Property

    <Browsable(True)>
    Public Property AnswerTemplate() As String
        Get
            Return _answerTemplate
        End Get
        Set(value As String)
            _answerTemplate = value
        End Set
    End Property

    Public Property AnswerText() As String
        Get
            Return _answerText
        End Get
        Set(value As String)
            _answerText = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(value As String)
            _solution = value
        End Set
    End Property

#End Region

#Region "Methods"

#Region "ResourceWordProblems"

#Region "Parse Template Tags"

    Sub ProcessTemplateTags()
    End Sub

    ''' <summary>
    ''' Gets the Tag Type based on the data type, not the displayed name.
    ''' For Example; the &lt;n&gt; tag is always a name filled with a random name.
    ''' </summary>
    Private Function GetTagType(tag As String) As TagTypeEnumeration
        ' Longer prefixes are tested before the bare "<n", so "<nm>" (length 4) becomes NameMale
        ' and "<num1>" becomes Number rather than Name. The length guards are strict: "<n>"
        ' (length 3) fails the three-character test and matches "<n" in the two-character test.
        ' Any other text that starts with "<", such as "<5>", becomes NumericValue. Single
        ' characters map to operators, pi ("p" or "P", since the text is lower-cased), exponent
        ' and brackets, and anything else, digits included, yields None.
        Dim tagStart As String

        If tag.Length > 3 Then
            tagStart = tag.Substring(0, 3).ToLowerInvariant
            Select Case tagStart
                Case "<nm"
                    Return TagTypeEnumeration.NameMale
                Case "<nf"
                    Return TagTypeEnumeration.NameFemale
            End Select
        End If
        If tag.Length > 4 Then
            tagStart = tag.Substring(0, 4).ToLowerInvariant
            Select Case tagStart
                Case "<obj"
                    Return TagTypeEnumeration.ProblemObject
                Case "<num"
                    Return TagTypeEnumeration.Number
                Case "<ans"
                    Return TagTypeEnumeration.Answer
            End Select
        End If
        If tag.Length > 2 Then
            tagStart = tag.Substring(0, 2).ToLowerInvariant
            Select Case tagStart
                Case "<n"
                    Return TagTypeEnumeration.Name
            End Select
        End If
        If tag.Length > 1 Then
            tagStart = tag.Substring(0, 1).ToLowerInvariant
            Select Case tagStart
                Case "<"
                    Return TagTypeEnumeration.NumericValue
            End Select
        End If
        If tag.Length = 1 Then
            Select Case tag.Substring(0, 1).ToLowerInvariant
                Case "+", "*", "/", "-"
                    Return TagTypeEnumeration.Symbol
                Case "p"
                    Return TagTypeEnumeration.Pi
                Case "^"
                    Return TagTypeEnumeration.Exponent
                Case "("
                    Return TagTypeEnumeration.LeftParenthesis
                Case ")"
                    Return TagTypeEnumeration.RightParenthesis
                Case "["
                    Return TagTypeEnumeration.LeftBracket
                Case "]"
                    Return TagTypeEnumeration.RightBracket
            End Select
        End If
        Return TagTypeEnumeration.None
    End Function

    Public Sub ParseTemplateTags()
        ' A "<" starts a new tag and throws away any unfinished one, a ">" closes it, and
        ' characters outside tags are ignored, so only bracketed text becomes tags.
        Dim inTag As Boolean
        Dim tagText As String = String.Empty
        Dim tScreenTag As WordProblemsTemplateTag

        For i As Integer = 0 To QuestionTemplate.Length - 1
            Select Case QuestionTemplate.Substring(i, 1)
                Case "<"
                    inTag = True
                    tagText = "<"
                Case ">"
                    inTag = False
                    tagText &= ">"
                    tagText = StringUtilities.StripSpaces(tagText)
                    tScreenTag = New WordProblemsTemplateTag
                    tScreenTag.Tag = tagText
                    tScreenTag.TagType = GetTagType(tagText)
                    ' A Number tag's key is its first five characters plus ">", so "<num1,1,10>"
                    ' gets the key "<num1>". The formula can then write "<num1>" and
                    ' CalculateAnswer finds the tag by key while the options after the name are
                    ' left out.
                    If tScreenTag.TagType = TagTypeEnumeration.Number Then
                        tScreenTag.Key = tagText.Substring(0, 5) & ">"
                    Else
                        tScreenTag.Key = tagText
                    End If
                    ' A tag that appears several times in the question is added once for each
                    ' occurrence, and lookups by key use the first one.
                    TemplateTags.Add(tScreenTag)
                Case Else
                    If inTag Then
                        tagText &= QuestionTemplate.Substring(i, 1)
                    End If
            End Select
        Next
    End Sub

    Public Sub ParseFormulaTags()
        ' Unlike the question parser, every character outside brackets becomes a one-character
        ' tag. For example "<num1>+12" gives "<num1>", "+", "1" and "2"; the digits get type None
        ' and are joined back to "12" in CalculateAnswer. Spaces outside brackets also become None
        ' tags.
        Dim inTag As Boolean
        Dim tagText As String = String.Empty
        Dim tKey As String = String.Empty
        Dim tFormulaTemplateTag As WordProblemsTemplateTag

        For i As Integer = 0 To Formula.Length - 1
            Select Case Formula.Substring(i, 1)
                Case "<"
                    inTag = True
                    tagText = "<"
                Case ">"
                    inTag = False
                    tagText &= ">"
                    tagText = StringUtilities.StripSpaces(tagText)
                    tFormulaTemplateTag = New WordProblemsTemplateTag
                    tFormulaTemplateTag.TagType = GetTagType(tagText)
                    tFormulaTemplateTag.Tag = tagText
                    ' The key is the whole tag text, so a formula Number tag is matched only when
                    ' it is written exactly as the question tag's shortened key, such as "<num1>".
                    tFormulaTemplateTag.Key = tagText
                    If tFormulaTemplateTag.TagType = TagTypeEnumeration.NumericValue Then
                        ' A bracketed value that is not a named tag gets its numeric value now,
                        ' and CalculateAnswer copies that value straight into the expression.
                        tFormulaTemplateTag.Value = WordProblemsUtilities.GetNumericValue(tagText)
                    End If
                    FormulaTags.Add(tFormulaTemplateTag)
                Case Else
                    If inTag = True Then
                        tagText &= Formula.Substring(i, 1)
                    Else
                        'If inTag is false, then the operand is not wrapped in the tag marks. Examples: + - * / 
                        tFormulaTemplateTag = New WordProblemsTemplateTag
                        tFormulaTemplateTag.Key = Formula.Substring(i, 1)
                        tFormulaTemplateTag.Tag = tFormulaTemplateTag.Key
                        tFormulaTemplateTag.TagType = GetTagType(tFormulaTemplateTag.Tag)
                        FormulaTags.Add(tFormulaTemplateTag)
                    End If
            End Select
        Next
    End Sub

    Public Sub ParseAnswerTags()
        ' Only an Answer tag changes any state other than the tag list: it sets the decimal limits
        ' that CalculateSolution reads later.
        Dim inTag As Boolean
        Dim tagText As String = String.Empty
        Dim tKey As String = String.Empty
        Dim tAnswerTemplateTag As WordProblemsTemplateTag

        For i As Integer = 0 To AnswerTemplate.Length - 1
            Select Case AnswerTemplate.Substring(i, 1)
                Case "<"
                    inTag = True
                    tagText = "<"
                Case ">"
                    inTag = False
                    tagText &= ">"
                    tagText = StringUtilities.StripSpaces(tagText)
                    tAnswerTemplateTag = New WordProblemsTemplateTag
                    tAnswerTemplateTag.TagType = GetTagType(tagText)
                    tAnswerTemplateTag.Tag = tagText
                    tAnswerTemplateTag.Key = tagText
                    If tAnswerTemplateTag.TagType = TagTypeEnumeration.Answer Then
                        ' The values at positions 0 and 1 inside the ans tag become the minimum
                        ' and maximum decimal places, so "<ans0,2>" asks for 0 to 2 places.
                        m_solutionDecimalsMin = Convert.ToInt32(WordProblemsUtilities.GetValueFromTag(tagText, 0))
                        m_solutionDecimalsMax = Convert.ToInt32(WordProblemsUtilities.GetValueFromTag(tagText, 1))
                    End If
                    AnswerTags.Add(tAnswerTemplateTag)
                Case Else
                    If inTag = True Then
                        tagText &= AnswerTemplate.Substring(i, 1)
                    End If
            End Select
        Next
    End Sub
#End Region

#Region "Solution and Answer"
    Public Sub CalculateAnswer()
        Dim strKey As String = String.Empty
        Dim tValue As String = String.Empty
        Dim theKey As String = String.Empty
        Dim isNumeric As Boolean = True
        Dim ttScreenTag As WordProblemsTemplateTag
        Dim expression As String = String.Empty

        isNumeric = True
        ' Each formula tag adds its text to the expression in order: Number tags add their
        ' question tag's Value, NumericValue tags their parsed Value, pi adds 3.1416, and every
        ' other tag adds its key as it stands.
        For i As Integer = 0 To FormulaTags.Count - 1
            theKey = FormulaTags.Item(i).Key
            Select Case FormulaTags.Item(i).TagType
                Case TagTypeEnumeration.Number
                    ' If no question tag has this key, nothing is added, and the operators on
                    ' either side of the missing number end up next to each other.
                    ttScreenTag = TemplateTags.FirstOrDefault(Function(t) t.Key = theKey)
                    If Not ttScreenTag Is Nothing Then
                        tValue = ttScreenTag.Value
                        expression &= tValue
                    End If
                Case TagTypeEnumeration.NumericValue
                    expression &= FormulaTags.Item(i).Value
                Case TagTypeEnumeration.Pi
                    expression &= "3.1416"
                Case TagTypeEnumeration.Symbol
                    expression &= theKey
                Case TagTypeEnumeration.Exponent
                    expression &= theKey
                Case Else
                    expression &= theKey
            End Select
        Next
        ' An empty or blank expression gives an empty Solution, not an error string.
        If expression.Trim = String.Empty Then
            Solution = String.Empty
        Else
            ' A single trailing "+" is dropped before evaluation, so "3+4+" becomes "3+4". Any
            ' other trailing operator is kept.
            If expression.Substring(expression.Length - 1, 1) = "+" Then
                expression = expression.Substring(0, expression.Length - 1)
            End If
            Solution = CalculateSolution(expression)
        End If
    End Sub

    ''' <summary>
    ''' Returns numeric value as string
    ''' </summary>
    Public Function CalculateSolution(myExpression As String) As String
        Dim myValue As Decimal
        Dim myDoubleValue As Double
        Dim parser As New Bestcode.MathParser.MathParser
        Dim myErrorMessage As String = String.Empty
        Dim mySolutionDecimalsMax As Integer = m_solutionDecimalsMax
        Dim mySolutionDecimalsMin As Integer = m_solutionDecimalsMin

        Try
            ' When the parser's culture uses a comma as its decimal separator, every comma in the
            ' expression is turned into a dot before parsing.
            If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                myExpression = myExpression.Replace(",", ".")
            End If


            ' Every failure result here is a message that begins with "#", and CalculateAnswer
            ' stores it in Solution just like a number.
            If myExpression.Trim = String.Empty Then
                myErrorMessage = "#Sorry, formula is empty."
                myValue = 0
                Return myErrorMessage
            End If

            parser.Expression = myExpression
            Dim valueString As String = parser.ValueAsString
            Dim decimalValue As Decimal
            ' Decimal is tried first. Text that Decimal's default number style rejects but Double
            ' accepts, such as "1E+30", falls back to the Double branch.
            If Not Decimal.TryParse(valueString, decimalValue) Then
                Dim doubleValue As Double
                If Not Double.TryParse(valueString, doubleValue) Then
                    myErrorMessage = "#Sorry, formula has unidentified error(s)."
                    myValue = 0
                    Return myErrorMessage
                End If
                myDoubleValue = doubleValue
            Else
                myValue = decimalValue
            End If
        Catch ex As Bestcode.MathParser.ParserException
            ' A parser error is returned as "#" followed by the parser's own message.
            myErrorMessage = "#" & ex.Message
            myValue = 0
            Return myErrorMessage
        Catch ex As OverflowException
            myErrorMessage = "#Sorry, formula has unidentified error(s)."
            myValue = 0
            Return myErrorMessage
        Catch ex As InvalidCastException
            myErrorMessage = "#Sorry, formula has unidentified error(s)."
            myValue = 0
            Return myErrorMessage
        End Try

        ' A nonzero Double result is returned through Double.ToString with no rounding and no
        ' minimum decimals. A Double result of zero falls through and is formatted as decimal 0.
        If myDoubleValue <> 0 Then
            myErrorMessage = myDoubleValue.ToString
        Else
            ' Decimal rounding uses banker's rounding by default, so with a maximum of 2, 3.14159
            ' becomes 3.14 and 2.345 becomes 2.34.
            If Utilities.GetNumberOfDecimalPlaces(myValue) > mySolutionDecimalsMax Then
                myValue = Math.Round(myValue, mySolutionDecimalsMax)
            End If

            myErrorMessage = Utilities.FormatNumber(myValue, mySolutionDecimalsMin, True)
        End If

        Return myErrorMessage
    End Function

    ''' <summary>
    ''' Replaces information in the question template with the values provided in the Tags. 
    ''' </summary>
    Public Sub ProcessQuestion()
        Dim s As String = String.Empty
        Dim v As String = String.Empty
        Dim t As String = QuestionTemplate

        ' Each tag's text is regex-escaped so that it matches literally. Regex.Replace replaces
        ' every occurrence, so a repeated tag takes the value of its first list entry, and the
        ' later duplicate entries find nothing left to replace.
        For i As Integer = 0 To TemplateTags.Count - 1
            s = TemplateTags.Item(i).Tag
            s = Text.RegularExpressions.Regex.Escape(s)
            If TemplateTags.Item(i).TagType = TagTypeEnumeration.Number Then
                ' Number tags use ValueFormatted, which has no default value. It must be set on
                ' every Number tag before this runs, because Regex.Replace rejects a null
                ' replacement.
                v = TemplateTags.Item(i).ValueFormatted
            Else
                v = TemplateTags.Item(i).Value
            End If
            t = Text.RegularExpressions.Regex.Replace(t, s, v)
        Next

        ' Capitalization runs after substitution, so inserted values at the start of a sentence
        ' are affected too.
        t = StringUtilities.CapitalizeText(t)
        QuestionText = t
    End Sub

    ''' <summary>
    ''' Replaces information in the answer template with the values provided in the Tags. 
    ''' </summary>
    Public Sub ProcessAnswer(solution As String, solutionFormattedString As String, objectString As String)
        Dim s As String = String.Empty
        Dim v As String = String.Empty
        Dim t As String = AnswerTemplate

        ' An answer tag is matched to a question tag by its full tag text, not by key, and takes
        ' that tag's Value, never ValueFormatted.
        For i As Integer = 0 To AnswerTags.Count - 1
            s = AnswerTags.Item(i).Tag
            For j As Integer = 0 To TemplateTags.Count - 1
                If s = TemplateTags.Item(j).Tag Then
                    v = TemplateTags.Item(j).Value
                    s = Text.RegularExpressions.Regex.Escape(s)
                    t = Text.RegularExpressions.Regex.Replace(t, s, v)
                    Exit For
                End If
            Next
        Next

        'Need to find the "<ans" tag which can contain three or more numbers to indicate number of
        'decimal places to show in answer.
        s = "\<.*?\>"
        ' The lazy pattern matches each bracketed span that remains, including the ans tag and any
        ' tag that found no match in the question, and replaces every one of them with the
        ' formatted solution. For example, "<ans0,2> <obj>" becomes the solution twice when the
        ' question has no obj tag.
        t = Text.RegularExpressions.Regex.Replace(t, s, solutionFormattedString)

        t = StringUtilities.CapitalizeText(t)

        AnswerText = t

    End Sub

#End Region

#End Region

#End Region


    ''' <summary>
    ''' The copy is shallow: the clone shares the four tag collections with the original, so tags
    ''' added through one copy appear in the other. The decimal limits and string fields are copied
    ''' independently.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    Public Sub ReadXml(myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        ' A Nothing iterator leaves the instance unchanged. Otherwise this instance is passed to
        ' XmlUtilities.ReadProperties together with the iterator.
        If myIterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(myIterator, Me)

    End Sub

    Public Function WriteXml(myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
        ' A Nothing writer makes the function return Nothing. Otherwise the writer returned by
        ' WriteProperties is returned, with the element name "WordProblemTemplate" passed in.
        If myWriter Is Nothing Then Exit Function
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "WordProblemTemplate")
        Return myWriter
    End Function
End Class

''' <summary>
''' One tag found in a template. Tag holds the text as it was parsed. Key is the lookup form and
''' differs from Tag only for Number tags in the question, where it is shortened to five characters
''' plus "&gt;".
''' </summary>
Public Class WordProblemsTemplateTag

#Region "Declarations"

    Private _key As String = String.Empty
    Private _tag As String = String.Empty
    Private _value As String = String.Empty
    ''' <summary>
    ''' Unlike the other string fields this one has no empty-string default, so it is Nothing until
    ''' a value is assigned.
    ''' </summary>
    Private _valueFormatted As String

    Private _tagType As TagTypeEnumeration
    Private _nameGender As String = String.Empty

#End Region

#Region "Properties"

    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(value As String)
            _key = value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return _tag
        End Get
        Set(value As String)
            _tag = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the text that replaces the tag in the question and answer, or the number put into the
    ''' formula. Number tags in the question also need ValueFormatted.
    ''' </summary>
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property

    Public Property ValueFormatted() As String
        Get
            Return _valueFormatted
        End Get
        Set(value As String)
            _valueFormatted = value
        End Set
    End Property

    Public Property TagType() As TagTypeEnumeration
        Get
            Return _tagType
        End Get
        Set(value As TagTypeEnumeration)
            _tagType = value
        End Set
    End Property

    Public Property NameGender() As String
        Get
            Return _nameGender
        End Get
        Set(value As String)
            _nameGender = value
        End Set
    End Property

#End Region

End Class

End Namespace
