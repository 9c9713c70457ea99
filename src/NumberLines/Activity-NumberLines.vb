' Declares which number line values are shown and how many placement points are offered.
Option Explicit On
Imports ZallaLor.PrintComponents.Utils
Imports DevComponents.DotNetBar.SuperGrid

Namespace NumberLines

    Public Enum DisplayedValuesEnumeration
        FirstLast
        Random2
        Random3
        Random4
    End Enum

    ''' <summary>
    ''' Values are the positions 0 to 5, not the counts the names spell.
    ''' </summary>
    Public Enum NumberOfPlacementPointsEnumeration
        Two
        Four
        Five
        Six
        Eight
        Ten
    End Enum

End Namespace
