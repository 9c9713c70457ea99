''' <summary>
''' Builds a plain-text problem report and shows it in a modal dialog.
''' </summary>
Public Module Exceptions

#Region "HANDLE"
	''' <summary>
	''' Retrieves the stack trace and exception type and passes those strings onto the FormExceptions form for display to the user.
	''' </summary>
	Public Sub Handle(ByVal ex As Exception)
        ' A null exception shows nothing.
        If ex Is Nothing Then Exit Sub

        Dim applicationVersion As String = String.Format(System.Globalization.CultureInfo.CurrentCulture, "v.{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)


        ' The first flag that is True wins, so this order decides the label when several are set;
        ' with none set, Basic Facts is used.
        Select Case True
            Case MyGlobalVariables.BasicFacts
                applicationVersion = applicationVersion & " (Basic Facts)"
            Case MyGlobalVariables.Professional
                applicationVersion = applicationVersion & " (Professional)"
            Case MyGlobalVariables.Basic
                applicationVersion = applicationVersion & " (Basic)"
            Case MyGlobalVariables.Starter
                applicationVersion = applicationVersion & " (Drills)"
            Case Else
                applicationVersion = applicationVersion & " (Basic Facts)"
        End Select

        Dim applicationName As String = My.Application.Info.ProductName
        Dim applicationDate As String = DateTime.Today.ToLongDateString
        Dim systemType As String = String.Empty
        Dim systemVersionString As String = String.Empty
        ' Only an AccessViolationException is caught here; the type name then stands in as the
        ' text so the report still builds.
        Try
            systemType = My.Computer.Info.OSFullName
            systemVersionString = My.Computer.Info.OSVersion
        Catch ex1 As System.AccessViolationException
            systemType = "AccessViolationException"
            systemVersionString = "AccessViolationException"
        End Try

        ' The culture name and decimal separator go into the report, which lets number-format
        ' problems be tied to the user's regional settings.
        Dim cultureeng As String = System.Globalization.CultureInfo.CurrentCulture.EnglishName
        Dim numberFormatdec As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim stackTrace As String = String.Empty
        Try
            stackTrace = ex.StackTrace
        Catch ex1 As System.AccessViolationException
            stackTrace = "AccessViolationException"
        End Try

        Dim stackBuilder As New System.Text.StringBuilder
        Dim j As Integer = 0

        ' In VB a Nothing StackTrace compares equal to String.Empty, so an exception that was
        ' never thrown skips trimming and reports an empty STACK line.
        If stackTrace <> String.Empty Then
            Try
                Do
                    Dim dirI As Integer = stackTrace.IndexOf("\", System.StringComparison.OrdinalIgnoreCase)
                    If dirI <> -1 Then
                        ' A backslash in the first two characters gives a negative length here.
                        ' That raises ArgumentOutOfRangeException, and the catch below replaces
                        ' any partial output with the raw trace.
                        stackBuilder.Append(stackTrace.Substring(0, (dirI - 2)))
                        stackTrace = stackTrace.Substring(dirI, (stackTrace.Length - dirI))
                    End If
                    Dim colonI As Integer = stackTrace.IndexOf(":", System.StringComparison.OrdinalIgnoreCase)
                    If colonI <> -1 Then
                        stackTrace = stackTrace.Substring(colonI, (stackTrace.Length - colonI))
                    End If
                    ' The remainder is appended only once no backslash is left, so the tail of the
                    ' last line is written exactly once.
                    If stackTrace.IndexOfAny("\".ToCharArray) = -1 Then
                        stackBuilder.Append(stackTrace)
                    End If
                    j = (j + 1)
                    ' Hard cap of 100 passes on the loop.
                    If j = 100 Then
                        Exit Do
                    End If
                Loop Until stackTrace.IndexOfAny("\".ToCharArray) <= 0
            Catch nullE As System.ArgumentNullException
                ' The builder is cleared first, so partly trimmed text never sits beside the full
                ' fallback trace.
                stackBuilder.Length = 0
                stackBuilder.Append(ex.StackTrace)
            Catch rangeE As System.ArgumentOutOfRangeException
                stackBuilder.Length = 0
                stackBuilder.Append(ex.StackTrace)
            End Try
        End If

        ' The dialog title joins the full type name and the message, for example
        ' "System.IO.IOException: Access denied".
        Dim errorTitle As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}: {1}", ex.GetType, ex.Message)
        ' The report is one labelled field per line. The trimmed stack comes last, and the
        ' inner-exception text, if any, follows it.
        Dim errorString As String = "EXCEPTION: " & ex.GetType.ToString() & ": " & vbNewLine & "DESCRIPTION: " & ex.Message & vbNewLine & "APPLICATION:  " & applicationName & " " & applicationVersion & vbNewLine & "DATE:  " & applicationDate & vbNewLine & "OPERATING SYSTEM:  " & systemType & vbNewLine & "VERSION:  " & systemVersionString & vbNewLine & "REGION:  " & cultureeng & vbNewLine & "DECIMAL SEPARATOR:  " & numberFormatdec & vbNewLine & "SOURCE:  " & ex.Source & vbNewLine & "STACK: " & stackBuilder.ToString() & vbNewLine & vbNewLine

        Dim myInnerStack As String = String.Empty
        ' The inner-exception chain is appended after the blank line that ends the main block.
        If ex.InnerException IsNot Nothing Then
            myInnerStack = GetInnerException(ex)
        End If

        If myInnerStack <> String.Empty Then
            errorString &= myInnerStack
        End If

        ' ShowDialog blocks until the user closes the form; Using then disposes it.
        Using myProblemReportForm As New FormExceptions
            ' The dialog's application line uses a fixed product label with the version and
            ' edition suffix, not the ProductName read above.
            myProblemReportForm.ErrorApp = ("Math Resource Studio " & applicationVersion)
            myProblemReportForm.ErrorTitle = errorTitle
            myProblemReportForm.ErrorReport = errorString
            myProblemReportForm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Get inner exception
    ''' </summary>
    Private Function GetInnerException(ByVal ex As Exception) As String
        ' Each level of the chain shows its own trimmed stack.
        Dim stackTrace As String = String.Empty
        Try
            ' Returns an empty string when there is no inner exception, so Handle adds nothing to
            ' the report.
            If ex.InnerException IsNot Nothing Then stackTrace = ex.InnerException.StackTrace Else Return String.Empty
        Catch ex1 As System.AccessViolationException
            Return String.Empty
        End Try

        Dim myInnerException As Exception = ex.InnerException
        Dim errorString As String = String.Empty
        Dim innerExceptionCount As Integer

        ' Walks the chain from the first inner exception inward through each InnerException,
        ' numbering the levels from 1.
        While myInnerException IsNot Nothing
            innerExceptionCount += 1
            errorString &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION {0}: {1}{2}", CStr(innerExceptionCount), myInnerException.GetType, vbNewLine)
            errorString &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION MESSAGE: {0}{1}", myInnerException.Message, vbNewLine)
            errorString &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION SOURCE: {0}{1}", myInnerException.Source, vbNewLine)
            ' The doubled line break leaves a blank line between levels. The stack passes through
            ' TrimStackTrace, so it is shortened the same way as the main stack.
            errorString &= String.Format(System.Globalization.CultureInfo.InvariantCulture, "INNER EXCEPTION STACK: {0}{1}{1}", TrimStackTrace(myInnerException.StackTrace), vbNewLine)

            myInnerException = myInnerException.InnerException
            ' At most 10 levels of the chain are written.
            If innerExceptionCount = 10 Then Exit While
        End While

        Return errorString
    End Function

    ''' <summary>
    ''' Trims the path part of each stack line.
    ''' </summary>
    Private Function TrimStackTrace(ByVal stackTrace As String) As String
        ' A Nothing or empty trace returns an empty string before any index work is done.
        If stackTrace = String.Empty Then Return String.Empty
        ' The untrimmed text is kept so either caught exception can return it whole in place of
        ' partial output.
        Dim original As String = stackTrace
        Dim stackBuilder As New System.Text.StringBuilder
        Try
            ' Same trimming steps as in Handle, capped at 100 passes, and each pass removes one
            ' path.
            For j As Integer = 1 To 100
                Dim dirI As Integer = stackTrace.IndexOf("\", System.StringComparison.OrdinalIgnoreCase)
                If dirI <> -1 Then
                    stackBuilder.Append(stackTrace.Substring(0, dirI - 2))
                    stackTrace = stackTrace.Substring(dirI, stackTrace.Length - dirI)
                End If
                Dim colonI As Integer = stackTrace.IndexOf(":", System.StringComparison.OrdinalIgnoreCase)
                If colonI <> -1 Then
                    stackTrace = stackTrace.Substring(colonI, stackTrace.Length - colonI)
                End If
                If stackTrace.IndexOfAny("\".ToCharArray) = -1 Then stackBuilder.Append(stackTrace)
                ' Stops once no backslash remains, or one sits at position 0, matching the exit
                ' test of the loop in Handle.
                If stackTrace.IndexOfAny("\".ToCharArray) <= 0 Then Exit For
            Next
        Catch nullE As System.ArgumentNullException
            Return original
        Catch rangeE As System.ArgumentOutOfRangeException
            Return original
        End Try
        Return stackBuilder.ToString()
    End Function

#End Region


End Module
