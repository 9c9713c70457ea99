' Helpers for template-based word problems: default templates, reading numbers out of tags,
' drawing random decimals within a range, writing numbers as numerals or words, and swapping
' pronouns. Question templates mark random values with tags such as <num1(3:15)> that carry a low
' and a high bound. Formulas refer to those values as <num1>, and answers hold an <ans(...)> tag.
' Each numeric formatter chooses between SmallNumToWord, NumberToWords and culture numerals from
' the NumberFormatType, using the same thresholds of below 10 or below 21.
Imports System.Text.RegularExpressions

Namespace CustomWordProblems
Module WordProblemsUtilities
    ''' <summary>
    ''' Builds seven active templates from scratch on each call and returns a Clone of the
    ''' collection rather than the local instance. Most range tags use ":" as the separator; the
    ''' concrete template uses "-", which GetValueFromTag also accepts.
    ''' </summary>
    Public Function GetDefaultTemplates() As ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate)
        Dim templates As New ZallaLor.MathResourceStudio6.MyCollections.TCollection(Of ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate)
        Dim pt As ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "<nm1> can cycle <num1(3:15)> miles per hour. How far can <nm1> cycle in <num2(2:20)> hours?"
        pt.Formula = "<num1>*<num2>"
        pt.AnswerTemplate = "<nm1> can cycle <ans(0:0)> miles."
        pt.Active = True
        templates.Add(pt)

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "<num1(2:9)> <obj> were in the basket. More <obj> were added to the basket. Now there are <num2(10:20)> <obj>. How many <obj> were added to the basket?"
        pt.Formula = "<num2>-<num1>"
        pt.AnswerTemplate = "<ans(0:0)> <obj> were added to the basket."
        pt.Active = True
        templates.Add(pt)

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "A store sells barrettes for $<num1(.25:.95)> each and combs for $<num2(1.10:3.00)>. Shelby buys <num3(2:5)> barrettes and <num4(2:5)> combs. Kendra buys <num5(2:5)> barrettes and <num6(2:5)> combs. How much did the two girls spend in total?"
        pt.Formula = "(<num3>*<num1>)+(<num4>*<num2>)+(<num5>*<num1>)+(<num6>*<num2>)"
        pt.AnswerTemplate = "They spent $<ans(2:2)> in total."
        pt.Active = True
        templates.Add(pt)

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "If <nm1> wanted to pour a rectangular concrete area that is <num1(50-75)> feet by <num2(50-75)> feet by <num3(4-8)> inches deep to surround a circular pool that is <num4(8-12)> yds in diameter, how many cubic yards of concrete will <nm1> need?"
        ' Constants here are written as tags such as <2>, <9> and <324>. A tag of that shape is
        ' what GetNumericValue reads, so "<324>" gives 324.
        pt.Formula = "(((<num1>*<num2>)-((p*(<num4>/<2>)^<2>)*<9>))*<num3>)/<324>"
        pt.AnswerTemplate = "<nm1> will need <ans(0:1)> cubic yards of concrete."
        pt.Active = True
        templates.Add(pt)

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "<nm1> bought <num1(10:20)> candies. On the way home <nm1> ate <num2(2:4)> of his candies and gave <num3(2:5)> to a friend. How many candies does <nm1> have left?"
        pt.Formula = "<num1>-<num2>-<num3>"
        pt.AnswerTemplate = "<nm1> has <ans(0:0)> candies left."
        pt.Active = True
        templates.Add(pt)

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "<nm1> had <num1(2:9)> red <obj> and <num2(2:9)> blue <obj> and <num3(2:9)> green <obj> and <num4(2:9)> black <obj>. How many <obj> did <nm1> have altogether?"
        pt.Formula = "<num1>+<num2>+<num3>+<num4>"
        pt.AnswerTemplate = "<nm1> has <ans(0:0)> <obj> altogether."
        pt.Active = True
        templates.Add(pt)

        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "<num1(1:5)> red <obj> and <num2(6:10)> green <obj> are in the basket. How many <obj> are in the basket?"
        pt.Formula = "<num1>+<num2>"
        pt.AnswerTemplate = "There are <ans(0:0)> <obj> in the basket."
        pt.Active = True
        templates.Add(pt)

        Return templates.Clone
    End Function

    ''' <summary>
    ''' Returns a clone of one active template whose question, formula and answer are the same as
    ''' the second default template's.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        Dim pt As ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt = New ZallaLor.MathResourceStudio6.CustomWordProblems.WordProblemTemplate
        pt.QuestionTemplate = "<num1(2:9)> <obj> were in the basket. More <obj> were added to the basket. Now there are <num2(10:20)> <obj>. How many <obj> were added to the basket?"
        pt.Formula = "<num2>-<num1>"
        pt.AnswerTemplate = "<ans(0:0)> <obj> were added to the basket."
        pt.Active = True
        Return pt.Clone
    End Function

    ''' <summary>
    ''' Fills a template that uses the tags &lt;a1&gt;, &lt;a2&gt; and &lt;s&gt; with two values and
    ''' a result. Each number is written per numberFormat: words below 10, words below 21, or, for
    ''' all-as-words, SmallNumToWord below 21 and NumberToWords from 21 up. Objects and names are
    ''' then inserted, and the text is capitalised.
    ''' </summary>
    Public Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal singularObject As String, _
                                   ByVal pluralobject As String, ByVal numberFormat As ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType) As String
        Dim text1 As String = String.Empty
        Dim text2 As String = String.Empty
        Dim result_Text As String = String.Empty
        ' A format not listed leaves all three texts empty, so their tags are replaced with empty
        ' strings.
        Select Case numberFormat
            Case WordProblems.NumberFormatType.AllNumbersAsNumerals
                text1 = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                text2 = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                result_Text = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(result)
            Case WordProblems.NumberFormatType.NumbersLessThanTenAsWords
                If value1 < 10 Then
                    text1 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    text1 = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                End If

                If value2 < 10 Then
                    text2 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    text2 = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                End If

                If result < 10 Then
                    result_Text = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    result_Text = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(result)
                End If
            Case WordProblems.NumberFormatType.NumbersToTwentyAsWords
                If value1 < 21 Then
                    text1 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    text1 = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                End If

                If value2 < 21 Then
                    text2 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    text2 = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                End If

                If result < 21 Then
                    result_Text = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    result_Text = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(result)
                End If
            Case WordProblems.NumberFormatType.AllNumbersAsWords
                If value1 < 21 Then
                    text1 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    text1 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.NumberToWords(value1).Trim
                End If

                If value2 < 21 Then
                    text2 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    text2 = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.NumberToWords(value2).Trim
                End If

                If result < 21 Then
                    result_Text = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    result_Text = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.NumberToWords(result).Trim
                End If
        End Select

        Dim myText As String = String.Empty
        myText = template
        ' The patterns contain no regex metacharacters, so each call replaces every occurrence of
        ' the tag literally.
        myText = Regex.Replace(myText, "<a1>", text1)
        myText = Regex.Replace(myText, "<a2>", text2)
        myText = Regex.Replace(myText, "<s>", result_Text)
        myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.InsertObjects(myText, singularObject, pluralobject, numberFormat)
        myText = Regex.Replace(myText, "<nm1>", name1)
        myText = Regex.Replace(myText, "<nm2>", name2)
        ' Capitalising comes last so it applies to the finished sentence, including a name or
        ' number at the start.
        myText = StringUtilities.CapitalizeText(myText)
        Return myText
    End Function
    ''' <summary>
    ''' Returns the number found between a tag's first and last characters: "&lt;324&gt;" gives 324.
    ''' The parse uses the current culture.
    ''' </summary>
    Public Function GetNumericValue(ByVal tag As String) As Decimal
        Dim valueText As String = String.Empty
        ' A tag shorter than 3 characters has no room for a value between its delimiters, so 1 is
        ' returned, as for text that does not parse.
        If tag.Length < 3 Then Return 1

        valueText = tag.Substring(1, tag.Length - 2)

        Dim defaultValue As Decimal = 1
        If Decimal.TryParse(valueText, defaultValue) Then
            Return defaultValue
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Returns the low bound (index 0) or high bound (index 1) from the parenthesised range. For
    ''' example, "&lt;num2(1.10:3.00)&gt;" with index 1 gives 3.00, and "&lt;num1(50-75)&gt;" with
    ''' index 0 gives 50. ":" is checked before "-".
    ''' </summary>
    Public Function GetValueFromTag(ByVal tag As String, ByVal valueIndex As Integer) As Decimal
        Dim valueText As String = String.Empty
        Dim myValue As Decimal
        Dim start As Integer = tag.IndexOf("(")
        If start = -1 Then Return 0
        start += 1

        Dim [end] As Integer = tag.IndexOf(")")
        If [end] = -1 Then Return 0

        ' Empty parentheses "()" give a length of 0, so 0 is returned.
        Dim length As Integer = [end] - start

        If length < 1 Then Return 0

        valueText = tag.Substring(start, length)

        Dim parts() As String

        If valueText.Contains(":") Then
            parts = valueText.Split(":"c)
            ' If the part fails to parse, TryParse sets myValue to 0, so the method returns 0.
            Decimal.TryParse(parts(valueIndex), myValue)
            Return myValue
        Else
            If valueText.Contains("-") Then
                parts = valueText.Split("-"c)
                Decimal.TryParse(parts(valueIndex), myValue)
                Return myValue
            End If
        End If
        ' Reached when the text between the parentheses holds neither separator, as in "(5)".
        Return 0
    End Function

    ''' <summary>
    ''' Both bounds are converted to strings with the current culture, and the larger of the two
    ''' decimal-place counts is returned, so counts of 2 and 0 give 2.
    ''' </summary>
    Public Function GetGreatestNumberOfDecimalPlaces(ByVal lowValue As Decimal, ByVal highValue As Decimal) As Integer
        Dim mylowValue As String = lowValue
        Dim myhighValue As String = highValue
        Dim int1 As Integer = ZallaLor.MathResourceStudio6.MyMath.Utilities.GetNumberOfDecimalPlaces(mylowValue)
        Dim int2 As Integer = ZallaLor.MathResourceStudio6.MyMath.Utilities.GetNumberOfDecimalPlaces(myhighValue)
        If int1 > int2 Then
            Return int1
        Else
            Return int2
        End If
    End Function

    ''' <summary>
    ''' Scales both bounds up to integers by 10^decimalPlaces, draws an integer, then scales back
    ''' down. Next's upper limit is exclusive, hence the +1, so both bounds can be drawn. For
    ''' example, .25 to .95 with 2 places gives 25..95; a draw of 47 returns 0.47.
    ''' </summary>
    Public Function GetRandomDecimal(ByVal lowValue As Decimal, ByVal highValue As Decimal, ByVal decimalPlaces As Integer) As Decimal
        Dim adjustment As Integer
        adjustment = 10 ^ decimalPlaces

        ' The implicit Decimal-to-Integer conversion rounds any digits beyond decimalPlaces, using
        ' banker's rounding.
        Dim lowValue_Adj As Integer = lowValue * adjustment
        Dim highValue_Adj As Integer = highValue * adjustment
        ' A reversed range collapses to the low value, so Next is never given a maximum below its
        ' minimum.
        If highValue_Adj < lowValue_Adj Then
            highValue_Adj = lowValue_Adj
        End If


        Dim random_int As Integer = My.Forms.FormWorkspace.MyRandom.Next(lowValue_Adj, highValue_Adj + 1)
        Dim multiplier As Decimal = 0.1 ^ decimalPlaces
        Return random_int * multiplier


    End Function

    Public Function CleanTemplateText(ByVal templateText As String) As String
        Return templateText
    End Function

    ''' <summary>
    ''' Removes spaces, tabs and line breaks, so "&lt;num1&gt; * &lt;num2&gt;" becomes
    ''' "&lt;num1&gt;*&lt;num2&gt;".
    ''' </summary>
    Public Function CleanFormula(ByVal formula As String) As String
        Dim myFormula As String = formula

        myFormula = ZallaLor.MathResourceStudio6.StringUtilities.StripSpaces(myFormula)
        myFormula = ZallaLor.MathResourceStudio6.StringUtilities.StripTabs(myFormula)
        myFormula = ZallaLor.MathResourceStudio6.StringUtilities.StripLineReturnsFeeds(myFormula)
        Return myFormula
    End Function

    ''' <summary>
    ''' Swaps pronouns as whole words, ignoring case. Any gender other than exactly "male" is
    ''' handled as female. The replacements are lowercase whatever the case of the match, so "She"
    ''' becomes "he".
    ''' </summary>
    Public Function UpdatePronounGender(ByVal problemText As String, ByVal gender As String) As String
        Dim newText As String = problemText
        Dim myOptions As RegexOptions
        myOptions = Nothing
        myOptions = RegexOptions.IgnoreCase
        If gender = "male" Then
            ' "her's" must be replaced before "her". The apostrophe forms a word boundary, so
            ' \bher\b would otherwise turn "her's" into "him's".
            newText = Regex.Replace(newText, "\bher's\b", "his", myOptions)
            newText = Regex.Replace(newText, "\bher\b", "him", myOptions)
            newText = Regex.Replace(newText, "\bshe\b", "he", myOptions)
        Else
            newText = Regex.Replace(newText, "\bhim\b", "her", myOptions)
            newText = Regex.Replace(newText, "\bhe\b", "she", myOptions)
            newText = Regex.Replace(newText, "\bhis\b", "her", myOptions)
        End If
        Return newText
    End Function

    ''' <summary>
    ''' A value with a fractional part is returned as its default string. A whole value is converted
    ''' to Integer and written per numberFormat; a format not listed gives an empty string.
    ''' </summary>
    Public Function NumberValueToWords(ByVal value As Decimal, ByVal numberFormat As ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType) As String
        Dim myText As String = String.Empty

        If ZallaLor.MathResourceStudio6.MyMath.Utilities.GetNumberOfDecimalPlaces(value) <> 0 Then
            myText = value
            Return myText
        End If

        ' A value outside the Integer range raises OverflowException at this conversion.
        Dim numValue As Integer = value
        Select Case numberFormat
            Case WordProblems.NumberFormatType.AllNumbersAsNumerals
                myText = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(numValue)
            Case WordProblems.NumberFormatType.NumbersLessThanTenAsWords
                If numValue < 10 Then
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(numValue).Trim
                Else
                    myText = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(numValue)
                End If

            Case WordProblems.NumberFormatType.NumbersToTwentyAsWords
                If numValue < 21 Then
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(numValue).Trim
                Else
                    myText = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(numValue)
                End If
            Case WordProblems.NumberFormatType.AllNumbersAsWords
                If numValue < 21 Then
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(numValue).Trim
                Else
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.NumberToWords(numValue).Trim
                End If
        End Select

        Return myText
    End Function

    ''' <summary>
    ''' Same as the Decimal overload, but it parses a Long. Text that fails Long.TryParse is
    ''' returned as given.
    ''' </summary>
    Public Function NumberValueToWords(ByVal value As String, ByVal numberFormat As ZallaLor.MathResourceStudio6.WordProblems.NumberFormatType) As String
        Dim myText As String = String.Empty

        If ZallaLor.MathResourceStudio6.MyMath.Utilities.GetNumberOfDecimalPlaces(value) <> 0 Then
            myText = value
            Return myText
        End If
        Dim numValue As Long

        If Long.TryParse(value, numValue) = False Then
            Return value
        End If

        Select Case numberFormat
            Case WordProblems.NumberFormatType.AllNumbersAsNumerals
                myText = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(numValue)
            Case WordProblems.NumberFormatType.NumbersLessThanTenAsWords
                If numValue < 10 Then
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(numValue).Trim
                Else
                    myText = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(numValue)
                End If

            Case WordProblems.NumberFormatType.NumbersToTwentyAsWords
                If numValue < 21 Then
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(numValue).Trim
                Else
                    myText = ZallaLor.MathResourceStudio6.MyMath.Utilities.NumberToCurrentCultureFormat(numValue)
                End If
            Case WordProblems.NumberFormatType.AllNumbersAsWords
                If numValue < 21 Then
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.SmallNumToWord(numValue).Trim
                Else
                    myText = ZallaLor.MathResourceStudio6.WordProblems.ProblemUtilities.NumberToWords(numValue).Trim
                End If
        End Select

        Return myText
    End Function

End Module
End Namespace
