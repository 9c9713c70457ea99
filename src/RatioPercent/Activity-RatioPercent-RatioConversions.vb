' Declares how a ratio is expressed, part to whole or part to part, and which forms are displayed.
Option Explicit On
Namespace RatioPercent

    Public Enum RatioConversionsRatioAsEnumeration
        PartToWhole
        PartToPart
    End Enum
    Public Enum RatioConversionsDisplayedValuesEnumeration
        Percent
        Decimals
        Fraction
        Ratio
        Mixed
    End Enum

End Namespace
