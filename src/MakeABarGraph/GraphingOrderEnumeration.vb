' Declares the two sort directions as an enumeration in the bar graph namespace, with Ascending as
' the default value 0.
Option Explicit On
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports ZallaLor.PrintComponents.Utils

Namespace MakeABarGraph

    Public Enum GraphingOrderEnumeration
        Ascending
        Descending
    End Enum

End Namespace
