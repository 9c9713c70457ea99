' Supplies the built-in addition word-problem templates and turns a template plus numbers into
' finished problem text and its answer. A template marks the addends with <a1> and <a2>, the sum
' with <s>, objects with <obj>, and names with tags such as <nm1> or <nf1>. GetSolution expects
' exactly one of the three number tags to be left out and answers with that missing value.
' GetProblemText fills in every tag, writing the numbers as numerals or words according to the
' chosen number format.
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.Text.RegularExpressions


Namespace WordProblems
Module ProblemsAdditionUtilities

    ''' <summary>
    ''' Builds seven templates, all active. The first, second, sixth and seventh contain &lt;a1&gt;
    ''' and &lt;a2&gt; but no &lt;s&gt;, so they ask for the sum. The third to fifth contain
    ''' &lt;a1&gt; and &lt;s&gt; but no &lt;a2&gt;, so GetSolution answers with value2.
    ''' </summary>
    Public Function GetDefaultTemplates() As TCollection(Of BasicOpsProblemTemplate)
        Dim templates As New TCollection(Of BasicOpsProblemTemplate)
        Dim myTemplate As New BasicOpsProblemTemplate
        With myTemplate
            .Text = "<a1> <obj> are in the basket. <a2> more <obj> are put in the basket. How many <obj> are in the basket now?"
            .Active = True
        End With
        templates.Add(myTemplate)
        myTemplate = New BasicOpsProblemTemplate
        With myTemplate
            .Text = "<a1> red <obj> and <a2> green <obj> are in the basket. How many <obj> are in the basket?"
            .Active = True
        End With
        templates.Add(myTemplate)
        myTemplate = New BasicOpsProblemTemplate
        With myTemplate
            .Text = "<a1> <obj> were in the basket. More <obj> were added to the basket. Now there are <s> <obj>. How many <obj> were added to the basket?"
            .Active = True
        End With
        templates.Add(myTemplate)
        myTemplate = New BasicOpsProblemTemplate
        With myTemplate
            .Text = "Some <obj> were in the basket. <a1> more <obj> were added to the basket. Now there are <s> <obj>. How many <obj> were in the basket before more <obj> were added?"
            .Active = True
        End With
        templates.Add(myTemplate)
        myTemplate = New BasicOpsProblemTemplate
        With myTemplate
            .Text = "<s> <obj> were in the basket. <a1> are red and the rest are green. How many <obj> are green?"
            .Active = True
        End With
        templates.Add(myTemplate)
        myTemplate = New BasicOpsProblemTemplate
        With myTemplate
            .Text = "<nm1> has <a1> <obj> and <nm2> has <a2> <obj>. How many <obj> do <nm1> and <nm2> have together?"
            .Active = True
        End With
        templates.Add(myTemplate)
        myTemplate = New BasicOpsProblemTemplate
        With myTemplate
            .Text = "<nf1> has <a1> more <obj> than <nf2>. <nf2> has <a2> <obj>. How many <obj> does <nf1> have?"
            .Active = True
        End With
        templates.Add(myTemplate)

        Return templates.Clone
    End Function


    ''' <summary>
    ''' Returns a single active template with the object word written out, so it needs no
    ''' &lt;obj&gt; or name values; it asks for the sum.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As BasicOpsProblemTemplate
        Dim myTemplate As New BasicOpsProblemTemplate
        myTemplate.Text = "<a1> apples are on the table. <a2> more apples are put on the table. How many apples are on the table now?"
        myTemplate.Active = True
        Return myTemplate.Clone
    End Function

    ''' <summary>
    ''' The answer is formatted with the current culture, the same way as numerals in the problem
    ''' text.
    ''' </summary>
    Public Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String

        If template.Trim = String.Empty Then Return String.Empty
        If Not template.Contains("<a1>") AndAlso Not template.Contains("<a2>") AndAlso Not template.Contains("<s>") Then Return "?"
        Dim solution As String = String.Empty
        ' Select Case False runs the first case whose Contains test is False. The first missing
        ' tag, in the order <a1>, <a2>, <s>, therefore picks the answer, and the inner check
        ' returns "?" unless the other two tags are present. For example, "<s> ... <a1> are red"
        ' lacks <a2>, so the answer is value2. A template with all three tags matches no case, so
        ' solution stays String.Empty.
        Select Case False
            Case template.Contains("<a1>")
                If (Not template.Contains("<a2>") OrElse Not template.Contains("<s>")) Then Return "?"
                solution = Utilities.NumberToCurrentCultureFormat(value1)
            Case template.Contains("<a2>")
                If (Not template.Contains("<a1>") OrElse Not template.Contains("<s>")) Then Return "?"
                solution = Utilities.NumberToCurrentCultureFormat(value2)
            Case template.Contains("<s>")
                If (Not template.Contains("<a1>") OrElse Not template.Contains("<a2>")) Then Return "?"
                solution = Utilities.NumberToCurrentCultureFormat(result)
        End Select

        Return solution

    End Function

    Public Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer,
                                   ByVal template As String,
                                   ByVal name1 As String, ByVal name2 As String,
                                   ByVal nameMale1 As String, ByVal nameMale2 As String,
                                   ByVal nameFemale1 As String, ByVal nameFemale2 As String,
                                   ByVal singularObject As String, ByVal pluralobject As String,
                                   ByVal numberFormat As NumberFormatType) As String
        Dim a1 As String = String.Empty
        Dim a2 As String = String.Empty
        Dim s As String = String.Empty

        ' For example, value1 7, value2 12 and result 19 with NumbersLessThanTenAsWords give a1
        ' from SmallNumToWord(7), while 12 and 19 stay numerals. The two word formats use
        ' SmallNumToWord up to 20. Only AllNumbersAsWords switches to NumberToWords above 20.
        Select Case numberFormat
            Case NumberFormatType.AllNumbersAsNumerals
                a1 = Utilities.NumberToCurrentCultureFormat(value1)
                a2 = Utilities.NumberToCurrentCultureFormat(value2)
                s = Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.NumbersLessThanTenAsWords
                If value1 < 10 Then a1 = ProblemUtilities.SmallNumToWord(value1).Trim Else a1 = Utilities.NumberToCurrentCultureFormat(value1)
                If value2 < 10 Then a2 = ProblemUtilities.SmallNumToWord(value2).Trim Else a2 = Utilities.NumberToCurrentCultureFormat(value2)
                If result < 10 Then s = ProblemUtilities.SmallNumToWord(result).Trim Else s = Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.NumbersToTwentyAsWords
                If value1 < 21 Then a1 = ProblemUtilities.SmallNumToWord(value1).Trim Else a1 = Utilities.NumberToCurrentCultureFormat(value1)
                If value2 < 21 Then a2 = ProblemUtilities.SmallNumToWord(value2).Trim Else a2 = Utilities.NumberToCurrentCultureFormat(value2)
                If result < 21 Then s = ProblemUtilities.SmallNumToWord(result).Trim Else s = Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.AllNumbersAsWords
                If value1 < 21 Then a1 = ProblemUtilities.SmallNumToWord(value1).Trim Else a1 = ProblemUtilities.NumberToWords(value1).Trim
                If value2 < 21 Then a2 = ProblemUtilities.SmallNumToWord(value2).Trim Else a2 = ProblemUtilities.NumberToWords(value2).Trim
                If result < 21 Then s = ProblemUtilities.SmallNumToWord(result).Trim Else s = ProblemUtilities.NumberToWords(result).Trim

        End Select
        ' Number tags are replaced before InsertObjects runs, so it sees the numbers already in
        ' place. Name tags are replaced after it. <n1> and <n2> are filled from name1 and name2,
        ' although no default template uses them. CapitalizeText then runs on the whole result.
        Dim problem As String = String.Empty
        problem = template
        problem = Regex.Replace(problem, "<a1>", a1)
        problem = Regex.Replace(problem, "<a2>", a2)
        problem = Regex.Replace(problem, "<s>", s)
        problem = ProblemUtilities.InsertObjects(problem, singularObject, pluralobject, numberFormat)
        problem = Regex.Replace(problem, "<n1>", name1)
        problem = Regex.Replace(problem, "<n2>", name2)
        problem = Regex.Replace(problem, "<nm1>", nameMale1)
        problem = Regex.Replace(problem, "<nm2>", nameMale2)
        problem = Regex.Replace(problem, "<nf1>", nameFemale1)
        problem = Regex.Replace(problem, "<nf2>", nameFemale2)
        problem = StringUtilities.CapitalizeText(problem)
        Return problem

    End Function


End Module
End Namespace
