' Declares the task direction for money in words and a currency display choice, both with explicit
' values starting at 0.
Option Explicit On
Imports ZallaLor.MathResourceStudio6.WordProblems

Namespace Money
#Region "Enumerations"
    Public Enum MoneyInWordsTaskEnumeration
        StandardToWords = 0
        WordsToStandard = 1
    End Enum
    ''' <summary>
    ''' Names and values match CurrencyDisplayEnumeration member for member, yet the two are
    ''' separate types.
    ''' </summary>
    Public Enum MoneyInWordsCurrencyEnumeration
        Dollar = 0
        Pound = 1
        EuroPreceding = 2
        EuroTrailing = 3
        SystemDefault = 4
    End Enum
#End Region
End Namespace
