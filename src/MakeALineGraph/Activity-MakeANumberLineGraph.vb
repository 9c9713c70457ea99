' Declares four enumerations for the line graph namespace, covering coordinate labelling, graph
' kind, line style and sort direction.
Option Explicit On
Imports ZallaLor.PrintComponents.Utils
Imports DevComponents.DotNetBar.SuperGrid

Namespace MakeALineGraph

    Public Enum GraphingCoordinateStyleEnumeration
        ''' <summary>
        ''' Explicit values fix Numbers at 0 and Letters at 1 even if the members are reordered.
        ''' </summary>
        Numbers = 0
        Letters = 1
    End Enum
    Public Enum GraphingCoordinatesEnumeration
        Line
        Bar
        XY
    End Enum
    Public Enum GraphingLineStyleEnumeration
        Solid
        Dots
    End Enum
    ''' <summary>
    ''' This type is separate from the same-named type in MakeABarGraph because the two live in
    ''' different namespaces.
    ''' </summary>
    Public Enum GraphingOrderEnumeration
        Ascending
        Descending
    End Enum

End Namespace
