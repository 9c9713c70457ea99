' Builds division word problems from template text whose placeholders are <dvd> for the dividend,
' <dvs> for the divisor and <quo> for the quotient, plus name and object tags. The module supplies
' stock templates, turns the three numbers into numerals or words according to a NumberFormatType,
' fills every placeholder, and decides which number is the hidden answer. ProblemsDivisionValueSet
' holds the inputs for one problem; its properties must be set before CreateQuestion fills
' ProblemText and Solution from the module. Only those two results go to and come back from XML,
' so a set that has been read back carries no template, names or numbers.
Option Strict On
Option Explicit On

Imports System
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Namespace WordProblems

#Region "ProblemsDivisionUtilities"
    ''' <summary>
    ''' Stateless helpers shared by ProblemsDivisionValueSet; nothing here keeps values between
    ''' calls.
    ''' </summary>
    Friend Module ProblemsDivisionUtilities


#Region "fields"

#End Region

#Region "constructors"

#End Region

#Region "properties"

#End Region

#Region "methods"

        ''' <summary>
        ''' Builds six active templates and returns a clone of the collection. Each one uses
        ''' &lt;dvd&gt; and &lt;dvs&gt; but not &lt;quo&gt;, so GetSolution reports the quotient as
        ''' the answer for all of them.
        ''' </summary>
        Public Function GetDefaultTemplates() As MyCollections.TCollection(Of BasicOpsProblemTemplate)
            Dim templates As New MyCollections.TCollection(Of BasicOpsProblemTemplate)

            Dim template As BasicOpsProblemTemplate

            'basic
            template = New BasicOpsProblemTemplate
            ' <obj> is not filled here; GetProblemText passes it to ProblemUtilities.InsertObjects
            ' together with the singular and plural object words.
            template.Text = "You have <dvd> <obj> and want to share them equally with <dvs> people. " _
            & "How many <obj> would each person get?"
            template.Active = True
            templates.Add(template)

            'basic
            template = New BasicOpsProblemTemplate
            template.Text = "<nm1> is reading a book with <dvd> pages. " _
            & "If <nm1> wants to read the same number of pages every day, how many pages would <nm1> have " _
            & "to read each day to finish in <dvs> days?"
            template.Active = True
            templates.Add(template)

            template = New BasicOpsProblemTemplate
            template.Text = "A box of <obj> weighs <dvd> pounds. If one <obj> weighs <dvs> pounds, " _
            & "how many <obj> are there in the box?"
            template.Active = True
            templates.Add(template)

            template = New BasicOpsProblemTemplate
            template.Text = "<nf1> made <dvd> cookies for a bake sale. She put the cookies in bags, " _
            & "with <dvs> cookies in each bag. How many bags did she have for the bake sale?"
            template.Active = True
            templates.Add(template)

            template = New BasicOpsProblemTemplate
            ' This template uses the neutral name tag <n1>, and the literal dollar sign stays in
            ' front of the dividend once <dvd> is replaced.
            template.Text = "<n1> ordered <dvs> pizzas. The bill for the pizzas came to $<dvd>. " _
            & "What was the cost of each pizza?"
            template.Active = True
            templates.Add(template)

            template = New BasicOpsProblemTemplate
            template.Text = "How many <dvs> cm pieces of rope can you cut from a rope that is <dvd> cm long?"
            template.Active = True
            templates.Add(template)

            Return CType(templates.Clone, MyCollections.TCollection(Of BasicOpsProblemTemplate))
        End Function

        ''' <summary>
        ''' Returns a clone of one active template whose text matches the first default template,
        ''' for callers that need a single template to fall back on.
        ''' </summary>
        Public Function GetSafetyProblemTemplate() As BasicOpsProblemTemplate
            Dim template As New BasicOpsProblemTemplate
            template.Text = "You have <dvd> <obj> and want to share them equally with <dvs> people. " _
            & "How many <obj> would each person get?"
            template.Active = True
            Return DirectCast(template.Clone, BasicOpsProblemTemplate)
        End Function

        ''' <summary>
        ''' value1 fills &lt;dvs&gt; (divisor), value2 fills &lt;dvd&gt; (dividend) and result fills
        ''' &lt;quo&gt; (quotient). GetSolution uses the same mapping, so a template and its answer
        ''' stay consistent.
        ''' </summary>
        Public Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, _
        ByVal template As String, ByVal name1 As String, ByVal name2 As String, _
        ByVal nameMale1 As String, ByVal nameMale2 As String, _
        ByVal nameFemale1 As String, ByVal nameFemale2 As String, _
        ByVal singularObject As String, ByVal pluralobject As String, _
        ByVal numberFormat As NumberFormatType) As String

            Dim divisor As String = String.Empty
            Dim dividend As String = String.Empty
            Dim quotient As String = String.Empty
            ' The two middle formats differ only in their cut-off. For example, 15 stays "15"
            ' under NumbersLessThanTenAsWords but becomes a word under NumbersToTwentyAsWords.
            ' AllNumbersAsWords uses SmallNumToWord up to 20 and NumberToWords above that. Any
            ' other enum value leaves all three strings empty, so the placeholders are replaced
            ' with nothing.
            Select Case numberFormat
                Case NumberFormatType.AllNumbersAsNumerals
                    divisor = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                    dividend = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                    quotient = MyMath.Utilities.NumberToCurrentCultureFormat(result)
                Case NumberFormatType.NumbersLessThanTenAsWords
                    If value1 < 10 Then
                        divisor = ProblemUtilities.SmallNumToWord(value1).Trim
                    Else
                        divisor = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                    End If
                    If value2 < 10 Then
                        dividend = ProblemUtilities.SmallNumToWord(value2).Trim
                    Else
                        dividend = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                    End If
                    If result < 10 Then
                        quotient = ProblemUtilities.SmallNumToWord(result).Trim
                    Else
                        quotient = MyMath.Utilities.NumberToCurrentCultureFormat(result)
                    End If
                Case NumberFormatType.NumbersToTwentyAsWords
                    If value1 < 21 Then
                        divisor = ProblemUtilities.SmallNumToWord(value1).Trim
                    Else
                        divisor = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                    End If
                    If value2 < 21 Then
                        dividend = ProblemUtilities.SmallNumToWord(value2).Trim
                    Else
                        dividend = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                    End If
                    If result < 21 Then
                        quotient = ProblemUtilities.SmallNumToWord(result).Trim
                    Else
                        quotient = MyMath.Utilities.NumberToCurrentCultureFormat(result)
                    End If
                Case NumberFormatType.AllNumbersAsWords
                    If value1 < 21 Then
                        divisor = ProblemUtilities.SmallNumToWord(value1).Trim
                    Else
                        divisor = ProblemUtilities.NumberToWords(value1).Trim
                    End If
                    If value2 < 21 Then
                        dividend = ProblemUtilities.SmallNumToWord(value2).Trim
                    Else
                        dividend = ProblemUtilities.NumberToWords(value2).Trim
                    End If
                    If result < 21 Then
                        quotient = ProblemUtilities.SmallNumToWord(result).Trim
                    Else
                        quotient = ProblemUtilities.NumberToWords(result).Trim
                    End If
            End Select




            ' Each Replace swaps every occurrence of a tag, so a tag repeated in a template, such
            ' as <nm1> three times in the book problem, gets the same name each time.
            Dim text As String = String.Empty
            text = template
            text = System.Text.RegularExpressions.Regex.Replace(text, "<dvs>", divisor)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<dvd>", dividend)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<quo>", quotient)
            ' InsertObjects runs after the numbers are in place and receives numberFormat, so it
            ' sees the final numeric or word text next to each <obj>.
            text = ProblemUtilities.InsertObjects(text, singularObject, pluralobject, numberFormat)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<n1>", name1)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<n2>", name2)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<nm1>", nameMale1)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<nm2>", nameMale2)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<nf1>", nameFemale1)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<nf2>", nameFemale2)
            ' Capitalization runs last, on the fully substituted text, so it also applies to
            ' inserted names and number words.
            text = StringUtilities.CapitalizeText(text)
            Return text
        End Function

        '*** note: solution can be "?"
        Public Function GetSolution(ByVal template As String, ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer) As String
            ' A blank template gives an empty solution. The answer is whichever of the three
            ' number placeholders the template leaves out.
            If template.Trim = String.Empty Then Return String.Empty
            ' A template with none of the three number tags has no single unknown, so it gets "?".
            If template.Contains("<dvs>") = False AndAlso template.Contains("<dvd>") = False AndAlso template.Contains("<quo>") = False Then Return "?"

            Dim solution As String = String.Empty
            ' Select Case True takes the first case that holds, and each case requires the other
            ' two tags to be present. For example, a template with only <dvd> matches the first
            ' case, fails its check and returns "?". A template with all three matches no case and
            ' returns an empty string. The answer is always formatted as a numeral, whatever
            ' NumberFormat the text uses.
            Select Case True
                Case template.Contains("<dvs>") = False
                    If template.Contains("<dvd>") = False OrElse template.Contains("<quo>") = False Then Return "?"
                    solution = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                Case template.Contains("<dvd>") = False
                    If template.Contains("<dvs>") = False OrElse template.Contains("<quo>") = False Then Return "?"
                    solution = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                Case template.Contains("<quo>") = False
                    If template.Contains("<dvs>") = False OrElse template.Contains("<dvd>") = False Then Return "?"
                    solution = MyMath.Utilities.NumberToCurrentCultureFormat(result)
            End Select
            Return solution
        End Function

#End Region

    End Module

#End Region

#Region "ProblemsDivisionValueSet"

    ''' <summary>
    ''' Holds the inputs and generated output for one division problem and can be written to and
    ''' read from XML through IWriteRead.
    ''' </summary>
    Public Class ProblemsDivisionValueSet
        Implements ICloneable, IWriteRead

#Region "fields"

#End Region

#Region "constructors"

        Public Sub New()
        End Sub

#End Region

#Region "properties"
        ''' <summary>
        ''' Value1 is used as the divisor, Value2 as the dividend and Result as the quotient when
        ''' the text and solution are built.
        ''' </summary>
        Public Property Value1 As Int32

        Public Property Value2 As Int32

        Public Property Result As Int32

        Public Property ProblemText As String = String.Empty

        Public Property ProblemTemplate As String = String.Empty

        Public Property Solution As String = String.Empty

        Public Property SingularObject As String = String.Empty

        Public Property PluralObject As String = String.Empty

        Public Property Name1 As String = String.Empty
        Public Property Name2 As String = String.Empty

        Public Property NameMale1 As String = String.Empty
        Public Property NameMale2 As String = String.Empty
        Public Property NameFemale1 As String = String.Empty
        Public Property NameFemale2 As String = String.Empty


        ''' <summary>
        ''' New sets write numbers below ten as words unless the caller chooses another format.
        ''' </summary>
        Public Property NumberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

#End Region

#Region "methods"
        ''' <summary>
        ''' Overwrites Solution and ProblemText from the current template, numbers, names and
        ''' objects. Call it again after changing any of them, because neither output updates on its
        ''' own.
        ''' </summary>
        Public Sub CreateQuestion()
            Me.Solution = ProblemsDivisionUtilities.GetSolution(Me.ProblemTemplate, Me.Value1, Me.Value2, Me.Result)
            Me.ProblemText = ProblemsDivisionUtilities.GetProblemText( _
            Me.Value1, Me.Value2, Me.Result, Me.ProblemTemplate, _
            Me.Name1, Me.Name2, Me.NameMale1, Me.NameMale2, Me.NameFemale1, Me.NameFemale2, Me.SingularObject, Me.PluralObject, Me.NumberFormat)
        End Sub
        ''' <summary>
        ''' Writes one valueSet element with the problemText and solution attributes, then returns
        ''' the same writer. A null writer is returned unchanged and nothing is written.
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
        ''' Expects iterator.Current to be positioned on a valueSet element. It visits every
        ''' attribute, matches names without regard to case and ignores unknown ones. Afterwards the
        ''' navigator is left on the last attribute rather than on the element.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If iterator IsNot Nothing Then
                ' The result of MoveToFirstAttribute is not checked. If there are no attributes,
                ' the element's own name is compared instead, matches neither case, and the loop
                ' below does not run.
                iterator.Current.MoveToFirstAttribute()
                Select Case iterator.Current.Name.ToLowerInvariant
                    Case "problemText".ToLowerInvariant
                        Me.ProblemText = iterator.Current.Value
                    Case "solution".ToLowerInvariant
                        Me.Solution = iterator.Current.Value
                End Select
                Do While iterator.Current.MoveToNextAttribute
                    Select Case iterator.Current.Name.ToLowerInvariant
                        Case "problemText".ToLowerInvariant
                            Me.ProblemText = iterator.Current.Value
                        Case "solution".ToLowerInvariant
                            Me.Solution = iterator.Current.Value
                    End Select
                Loop
            End If
        End Sub

        ''' <summary>
        ''' A memberwise copy is enough here because every property is an integer, an enum or an
        ''' immutable string.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function


#End Region

    End Class

#End Region

End Namespace
