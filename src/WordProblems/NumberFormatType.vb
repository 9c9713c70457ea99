' Declares four number formats, valued 0 to 3, which run from all numerals to all words.
Option Explicit On
Namespace WordProblems

    Public Enum NumberFormatType
        AllNumbersAsNumerals = 0
        NumbersLessThanTenAsWords = 1
        NumbersToTwentyAsWords = 2
        AllNumbersAsWords = 3
    End Enum

End Namespace
