' Declares the option enumerations for the puzzles: the operations, the grid sizes and the hidden
' amounts for the addition and multiplication boxes, and the trail sizes.
Namespace Puzzles
    Public Enum AcrossDownsOperationEnumeration
        Addition
        Subtraction
        AdditionSubtraction
    End Enum
    ''' <summary>
    ''' Values run from 0 to 8, so TwoX is 0, not 2.
    ''' </summary>
    Public Enum AdditionBoxSizeEnumeration
        TwoX
        ThreeX
        FourX
        FiveX
        SixX
        SevenX
        EightX
        NineX
        TenX
    End Enum
    ''' <summary>
    ''' Names step by ten but values run from 0 to 7; the multiplication version below follows the
    ''' same pattern.
    ''' </summary>
    Public Enum AdditionBoxHiddenEnumeration
        Ten
        Twenty
        Thirty
        Fourty
        Fifty
        Sixty
        Seventy
        Eighty
    End Enum
    ''' <summary>
    ''' Only four sizes are offered here, against nine for addition boxes.
    ''' </summary>
    Public Enum MultiplicationBoxSizeEnumeration
        TwoX
        ThreeX
        FourX
        FiveX
    End Enum
    Public Enum MultiplicationBoxHiddenEnumeration
        Ten
        Twenty
        Thirty
        Fourty
        Fifty
        Sixty
        Seventy
        Eighty
    End Enum
    Public Enum SecretTrailsOperationEnumeration
        Addition
        Subtraction
    End Enum
    Public Enum SecretTrailsTrailSizeEnumeration
        ThreeXThree
        FourXFour
    End Enum
End Namespace
