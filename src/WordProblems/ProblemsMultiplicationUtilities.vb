' Generates multiplication word problems from text templates. The module supplies the built-in
' templates. It turns a template, two factors, a product, names and object words into finished
' problem text, and it derives the answer from which number placeholder the template leaves out.
' ProblemsMultiplicationValueSet holds all those inputs for one problem, and CreateQuestion passes
' them to the module functions and stores the resulting text and answer. The inputs must be set
' before CreateQuestion is called, and only the text and answer go to and from XML.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.Text.RegularExpressions

Namespace WordProblems

Module ProblemsMultiplicationUtilities

    ''' <summary>
    ''' Builds five active templates in which &lt;f1&gt; and &lt;f2&gt; are the factors and
    ''' &lt;p&gt; is the product. None of these templates contains &lt;p&gt;, so GetSolution gives
    ''' the product for each one. The collection is rebuilt on every call and a clone of it is
    ''' returned.
    ''' </summary>
    Public Function GetDefaultTemplates() As TCollection(Of BasicOpsProblemTemplate)
        GetDefaultTemplates = New TCollection(Of BasicOpsProblemTemplate)

        Dim optemp As BasicOpsProblemTemplate

        optemp = New BasicOpsProblemTemplate
        optemp.Text = "<nf1>'s garden has <f1> rows of pumpkins. Each row has <f2> pumpkins. How many pumpkins does <nf1> have in all?"
        optemp.Active = True
        GetDefaultTemplates.Add(optemp)

        optemp = New BasicOpsProblemTemplate
        optemp.Text = "<nm1> can cycle <f1> miles per hour. How far can <nm1> cycle in <f2> hours?"
        optemp.Active = True
        GetDefaultTemplates.Add(optemp)

        optemp = New BasicOpsProblemTemplate
        optemp.Text = "If there are <f1> <obj> in each box and there are <f2> boxes, how many <obj> are there in total?"
        optemp.Active = True
        GetDefaultTemplates.Add(optemp)

        optemp = New BasicOpsProblemTemplate
        optemp.Text = "<n1> has <f1> times more <obj> than <n2>. <n2> has <f2> <obj>. How many <obj> does <n1> have?"
        optemp.Active = True
        GetDefaultTemplates.Add(optemp)

        optemp = New BasicOpsProblemTemplate
        optemp.Text = "<n1> swims <f1> laps every day. How many laps will <n1> swim in <f2> days?"
        optemp.Active = True
        GetDefaultTemplates.Add(optemp)

        Return GetDefaultTemplates.Clone()

    End Function

    ''' <summary>
    ''' Single fallback template with the same text as the third default, built fresh on each call
    ''' and returned as a clone.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As BasicOpsProblemTemplate
        Dim optemp As BasicOpsProblemTemplate = New BasicOpsProblemTemplate
        optemp.Text = "If there are <f1> <obj> in each box and there are <f2> boxes, how many <obj> are there in total?"
        optemp.Active = True
        Return optemp.Clone()
    End Function


    ''' <summary>
    ''' Renders a template in two phases. First value1, value2 and result are each turned into their
    ''' display form according to numberFormat. Then the placeholders are replaced in a fixed order
    ''' and the text is capitalized.
    ''' </summary>
    Public Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal nameMale1 As String, ByVal nameMale2 As String, ByVal nameFemale1 As String, ByVal nameFemale2 As String, ByVal singularObject As String, ByVal pluralobject As String, ByVal numberFormat As NumberFormatType) As String
        Dim word1 As String = String.Empty
        Dim word2 As String = String.Empty
        Dim word3 As String = String.Empty

        ' set the values of word1, word2, word3 depending on the NumberFormat
        Select Case numberFormat
            Case NumberFormatType.AllNumbersAsNumerals
                word1 = Utilities.NumberToCurrentCultureFormat(value1)
                word2 = Utilities.NumberToCurrentCultureFormat(value2)
                word3 = Utilities.NumberToCurrentCultureFormat(result)
            ' Only values below 10 become words. For example, value1 = 7, value2 = 12 and result =
            ' 84 give word1 from SmallNumToWord(7), while 12 and 84 are written as current-culture
            ' numerals.
            Case NumberFormatType.NumbersLessThanTenAsWords
                If value1 < 10 Then
                    word1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    word1 = Utilities.NumberToCurrentCultureFormat(value1)
                End If

                If value2 < 10 Then
                    word2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    word2 = Utilities.NumberToCurrentCultureFormat(value2)
                End If

                If result < 10 Then
                    word3 = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    word3 = Utilities.NumberToCurrentCultureFormat(result)
                End If
            ' The cutoff is 21, so 20 is still written as a word and 21 as a numeral.
            Case NumberFormatType.NumbersToTwentyAsWords
                If value1 < 21 Then
                    word1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    word1 = Utilities.NumberToCurrentCultureFormat(value1)
                End If

                If value2 < 21 Then
                    word2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    word2 = Utilities.NumberToCurrentCultureFormat(value2)
                End If

                If result < 21 Then
                    word3 = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    word3 = Utilities.NumberToCurrentCultureFormat(result)
                End If
            ' Every value becomes words: up to 20 through SmallNumToWord, and larger ones through
            ' NumberToWords.
            Case NumberFormatType.AllNumbersAsWords
                If value1 < 21 Then
                    word1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    word1 = ProblemUtilities.NumberToWords(value1).Trim
                End If

                If value2 < 21 Then
                    word2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    word2 = ProblemUtilities.NumberToWords(value2).Trim
                End If

                If result < 21 Then
                    word3 = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    word3 = ProblemUtilities.NumberToWords(result).Trim
                End If
        End Select

        Dim s As String = String.Empty

            ' Each Replace works on the output of the previous one, so text inserted by a later
            ' step is not scanned again for tokens handled earlier. The name tokens can go in any
            ' order, because none of <n1>, <nm1>, <nf1> and their 2 forms is contained in another.
            s = template

            s = Regex.Replace(s, "<f1>", word1)
            s = Regex.Replace(s, "<f2>", word2)
            s = Regex.Replace(s, "<p>", word3)
            ' Object words are inserted after the numbers and before the names, and numberFormat
            ' is passed along to InsertObjects.
            s = ProblemUtilities.InsertObjects(s, singularObject, pluralobject, numberFormat)
            s = Regex.Replace(s, "<n1>", name1)
            s = Regex.Replace(s, "<n2>", name2)
            s = Regex.Replace(s, "<nm1>", nameMale1)
            s = Regex.Replace(s, "<nm2>", nameMale2)
            s = Regex.Replace(s, "<nf1>", nameFemale1)
            s = Regex.Replace(s, "<nf2>", nameFemale2)


        s = StringUtilities.CapitalizeText(s)

        Return s
    End Function


    ''' <summary>
    ''' Finds the answer from which of &lt;f1&gt;, &lt;f2&gt; and &lt;p&gt; the template omits. When
    ''' exactly one is missing, that number is returned as a current-culture numeral, whatever the
    ''' problem's number format. Whitespace-only text yields an empty string, and a template with
    ''' none of the three tokens yields a question mark.
    ''' </summary>
    Public Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
        If template.Trim = String.Empty Then
            ' template is empty
            Return String.Empty
        ElseIf Not (template.Contains("<f1>") OrElse (template.Contains("<f2>")) OrElse (template.Contains("<p>"))) Then
            Return "?"
        Else

        End If

        Dim solution As String = String.Empty
        ' Select Case False picks the first case whose test is False, which is the first token
        ' missing in the order <f1>, <f2>, <p>. If a second token is also missing, the inner check
        ' returns a question mark. If all three are present, no case matches and the empty
        ' solution is returned. For example, the pumpkin default has only <f1> and <f2>, so the
        ' <p> case runs and returns result.
        Select Case False
            Case template.Contains("<f1>")
                If Not (template.Contains("<f2>") AndAlso (template.Contains("<p>"))) Then
                    Return "?"
                End If
                solution = Utilities.NumberToCurrentCultureFormat(value1)
            Case template.Contains("<f2>")
                If Not (template.Contains("<f1>") AndAlso (template.Contains("<p>"))) Then
                    Return "?"
                End If
                solution = Utilities.NumberToCurrentCultureFormat(value2)
            Case template.Contains("<p>")
                If Not (template.Contains("<f1>") AndAlso (template.Contains("<f2>"))) Then
                    Return "?"
                End If
                ' The product is taken from the result argument as given; it is not recomputed
                ' from value1 and value2.
                solution = Utilities.NumberToCurrentCultureFormat(result)
        End Select
        Return solution
    End Function

End Module

''' <summary>
''' Holds the inputs and the generated output for one multiplication problem.
''' </summary>
Public Class ProblemsMultiplicationValueSet
    Implements ICloneable, IWriteRead

    Private _value1 As Integer
    Private _value2 As Integer
    Private _result As Integer
    Private _problemText As String = String.Empty
    Private _problemTemplate As String = String.Empty
    Private _solution As String = String.Empty
    Private _singularObject As String = String.Empty
    Private _pluralObject As String = String.Empty
    Private _name1 As String = String.Empty
    Private _name2 As String = String.Empty
    Private _nameMale1 As String = String.Empty
    Private _nameMale2 As String = String.Empty
    Private _nameFemale1 As String = String.Empty
    Private _nameFemale2 As String = String.Empty
    ''' <summary>
    ''' Problems spell out numbers below 10 unless NumberFormat is set to something else.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords


    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property

    ''' <summary>
    ''' Result is stored as set, and nothing here checks it against Value1 times Value2. GetSolution
    ''' returns it as the answer when the template omits &lt;p&gt;.
    ''' </summary>
    Public Property Result() As Integer
        Get
            Return _result
        End Get
        Set(ByVal value As Integer)
            _result = value
        End Set
    End Property

    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(value As String)
            _problemText = value
        End Set
    End Property

    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(value As String)
            _problemTemplate = value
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

    Public Property SingularObject() As String
        Get
            Return _singularObject
        End Get
        Set(value As String)
            _singularObject = value
        End Set
    End Property

    Public Property PluralObject() As String
        Get
            Return _pluralObject
        End Get
        Set(value As String)
            _pluralObject = value
        End Set
    End Property


    Public Property Name1 As String
        Get
            Return _name1
        End Get
        Set(value As String)
            _name1 = value
        End Set
    End Property

    Public Property Name2 As String
        Get
            Return _name2
        End Get
        Set(value As String)
            _name2 = value
        End Set
    End Property

    Public Property NameMale1 As String
        Get
            Return _nameMale1
        End Get
        Set(value As String)
            _nameMale1 = value
        End Set
    End Property

    Public Property NameMale2 As String
        Get
            Return _nameMale2
        End Get
        Set(value As String)
            _nameMale2 = value
        End Set
    End Property

    Public Property NameFemale1 As String
        Get
            Return _nameFemale1
        End Get
        Set(value As String)
            _nameFemale1 = value
        End Set
    End Property

    Public Property NameFemale2 As String
        Get
            Return _nameFemale2
        End Get
        Set(value As String)
            _nameFemale2 = value
        End Set
    End Property

    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Both outputs are recomputed from the current property values, overwriting any ProblemText or
    ''' Solution loaded by ReadXml. GetSolution needs only the template and the numbers, while
    ''' GetProblemText also uses the names, object words and NumberFormat.
    ''' </summary>
    Public Sub CreateQuestion()
        Solution = ProblemsMultiplicationUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result)
        ProblemText = ProblemsMultiplicationUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, NumberFormat)

    End Sub

    ''' <summary>
    ''' Writes one valueSet element holding only the generated text and answer as attributes. The
    ''' template, numbers and names are not written, so a set read back cannot regenerate its
    ''' question. A Nothing writer writes nothing and is returned as is, so calls can still chain.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads the problemText and solution attributes of the iterator's current element, matching
    ''' names without regard to case. Other attributes are ignored, and a missing attribute leaves
    ''' its property unchanged.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then
            ' The first attribute is handled before the loop because MoveToNextAttribute moves
            ' past it. With no attributes, the navigator stays on the element, whose name matches
            ' neither case. Afterwards the current navigator is left on the last attribute.
            myIterator.Current.MoveToFirstAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "problemText".ToLowerInvariant
                    ProblemText = myIterator.Current.Value
                Case "solution".ToLowerInvariant
                    Solution = myIterator.Current.Value
            End Select

            While (myIterator.Current.MoveToNextAttribute())
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "problemText".ToLowerInvariant
                        ProblemText = myIterator.Current.Value
                    Case "solution".ToLowerInvariant
                        Solution = myIterator.Current.Value
                End Select
            End While
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field, and the fields are integers, strings and an enum, so the
    ''' copy shares no mutable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim valueSet As ProblemsMultiplicationValueSet
        valueSet = CType(Me.MemberwiseClone(), ProblemsMultiplicationValueSet)
        Return valueSet
    End Function

End Class

End Namespace
