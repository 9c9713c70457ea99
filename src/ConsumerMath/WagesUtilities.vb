Imports System.Text.RegularExpressions

Namespace ConsumerMath
    ''' <summary>
    ''' Fills the tags of a wages template: &lt;gp&gt; gross pay, &lt;np&gt; net pay, &lt;hr&gt;
    ''' hourly rate, &lt;hw&gt; hours worked, &lt;dr&gt; deduction rate, &lt;da&gt; deduction
    ''' amount, and the names &lt;n1&gt;, &lt;nm1&gt; and &lt;nf1&gt;.
    ''' </summary>
    Friend Module WagesUtilities

        ''' <summary>
        ''' solveFor names the value asked for (0 gross pay to 5 deduction amount); the template
        ''' already leaves that value out, so the text does not depend on it.
        ''' </summary>
        Public Function GetProblemText(ByVal template As String, ByVal grossPay As String, ByVal netPay As String, ByVal hourlyRate As String, ByVal hoursWorked As String, ByVal deductionRate As String, ByVal deductionAmount As String, ByVal name1 As String, ByVal nameMale1 As String, ByVal nameFemale1 As String, ByVal solveFor As Integer) As String
            Dim problemText As String = template
            problemText = Regex.Replace(problemText, "<gp>", grossPay.Replace("$", "$$"))
            problemText = Regex.Replace(problemText, "<np>", netPay.Replace("$", "$$"))
            problemText = Regex.Replace(problemText, "<hr>", hourlyRate.Replace("$", "$$"))
            problemText = Regex.Replace(problemText, "<hw>", hoursWorked)
            problemText = Regex.Replace(problemText, "<dr>", deductionRate)
            problemText = Regex.Replace(problemText, "<da>", deductionAmount.Replace("$", "$$"))
            problemText = Regex.Replace(problemText, "<n1>", name1)
            problemText = Regex.Replace(problemText, "<nm1>", nameMale1)
            problemText = Regex.Replace(problemText, "<nf1>", nameFemale1)
            Return StringUtilities.CapitalizeText(problemText)
        End Function

    End Module
End Namespace
