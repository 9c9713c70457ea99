' Declares six enumerations for counting money, covering answers in cents, the order and side of
' units, the currency set, the answer format and how the currency symbol is placed.
Option Explicit On
Imports ZallaLor.PrintComponents.Utils

Namespace Money
#Region "Enumerations"
    ''' <summary>
    ''' None comes first, so it is the default value 0 when nothing else is set.
    ''' </summary>
    Public Enum AnswerAsCentsEnumeration
        None
        Dollar
        Euro
        Pound
    End Enum
    ''' <summary>
    ''' Descending is listed first here, so it, not Ascending, has the default value 0.
    ''' </summary>
    Public Enum CountingMoneyUnitOrderEnumeration
        Descending
        Ascending
        Random
    End Enum
    Public Enum CountingMoneyUnitSideEnumeration
        Obverse
        Reverse
        Mixed
    End Enum
    Public Enum CountingMoneyCurrencyEnumeration
        Australian
        Canadian
        European
        GreatBritain
        NewZealand
        UnitedStates
        Generic
        Custom
    End Enum
    Public Enum CountingMoneyAnswerFormatEnumeration
        Dollars
        Cents
    End Enum
    Public Enum CurrencyDisplayEnumeration
        Dollar
        Pound
        EuroPreceding
        EuroTrailing
        SystemDefault
    End Enum
#End Region
End Namespace
