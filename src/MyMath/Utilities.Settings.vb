Imports System.Globalization

Namespace MyMath
    ''' <summary>
    ''' The parts of Utilities that follow the user's options in FormWorkspace.AppSettings (the
    ''' Digit Grouping and Symbols pages of FormOptions).
    ''' </summary>
    Partial Module Utilities

        ''' <summary>
        ''' The number in the current culture with its own decimal places, grouped when the Digit
        ''' Grouping option is on: 1234.5 gives "1,234.5" in en-US and "1.234,5" in de-DE, or
        ''' "1234.5" and "1234,5" without grouping.
        ''' </summary>
        Public Function NumberToCurrentCultureFormat(ByVal value As Decimal) As String
            If FormWorkspace.AppSettings.DigitGrouping Then
                Return value.ToString("N" & GetNumberOfDecimalPlaces(value).ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
            End If
            Return value.ToString(CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' The division sign written between two numbers on one line, as chosen on the Symbols
        ''' page: 0 the obelus, 1 a colon, 2 a slash.
        ''' </summary>
        Public Function GetHorizontalDivisionFormat() As String
            Select Case FormWorkspace.AppSettings.HorizontalDivisionFormat
                Case 1
                    Return ":"
                Case 2
                    Return "/"
                Case Else
                    Return ChrW(&HF7)
            End Select
        End Function

        ''' <summary>
        ''' The sign of a quick facts operation.
        ''' </summary>
        Public Function GetOperand(ByVal operation As QuickFactsOperationEnumeration) As String
            Select Case operation
                Case QuickFactsOperationEnumeration.Addition
                    Return My.Resources.SymbolAddition
                Case QuickFactsOperationEnumeration.Subtraction
                    Return My.Resources.SymbolSubtraction
                Case QuickFactsOperationEnumeration.Multiplication
                    Return My.Resources.SymbolMultiplication
                Case Else
                    Return GetHorizontalDivisionFormat()
            End Select
        End Function

    End Module
End Namespace
