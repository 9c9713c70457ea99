Imports System.Text.RegularExpressions

Namespace ConsumerMath
    ''' <summary>
    ''' Fills the tags of a simple-interest template: &lt;p&gt; principal, &lt;r&gt; rate,
    ''' &lt;t&gt; time, &lt;i&gt; interest and &lt;b&gt; balance.
    ''' </summary>
    Friend Module SimpleInterestUtilities

        Public Function GetProblemText(ByVal principal As String, ByVal rate As String, ByVal time As String, ByVal interest As String, ByVal balance As String, ByVal template As String) As String
            Dim problemText As String = template
            problemText = Regex.Replace(problemText, "<p>", principal.Replace("$", "$$"))
            problemText = Regex.Replace(problemText, "<r>", rate)
            problemText = Regex.Replace(problemText, "<t>", time)
            problemText = Regex.Replace(problemText, "<i>", interest.Replace("$", "$$"))
            problemText = Regex.Replace(problemText, "<b>", balance.Replace("$", "$$"))
            Return StringUtilities.CapitalizeText(problemText)
        End Function

    End Module

    ''' <summary>
    ''' The compounding choices (0 annually, 1 semiannually, 2 quarterly, 3 monthly) and the
    ''' compound-interest templates, whose tags are those of simple interest and &lt;c&gt; for how
    ''' often interest is compounded.
    ''' </summary>
    Friend Module CompoundInterestUtilities

        Private ReadOnly Periods As Integer() = {1, 2, 4, 12}
        Private ReadOnly Words As String() = {"annually", "semiannually", "quarterly", "monthly"}

        ''' <summary>
        ''' How many times a year interest is added.
        ''' </summary>
        Public Function GetNumberOfPeriods(ByVal compoundingRate As Integer) As Integer
            Return Periods(compoundingRate)
        End Function

        Public Function GetCompoundRate(ByVal compoundingRate As Integer) As String
            Return Words(compoundingRate)
        End Function

        Public Function GetProblemText(ByVal principal As String, ByVal rate As String, ByVal time As String, ByVal interest As String, ByVal balance As String, ByVal compoundingModifier As String, ByVal template As String) As String
            Dim problemText As String = Regex.Replace(template, "<c>", compoundingModifier)
            Return SimpleInterestUtilities.GetProblemText(principal, rate, time, interest, balance, problemText)
        End Function

    End Module
End Namespace
