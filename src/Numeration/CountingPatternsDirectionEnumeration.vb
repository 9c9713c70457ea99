' Declares two counting directions, with Ascend as the default value 0.
Namespace Numeration
#Region "Enumerations"
    Public Enum CountingPatternsDirectionEnumeration
        Ascend
        Descend
    End Enum
#End Region
End Namespace
