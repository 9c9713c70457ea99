Namespace MyMath

    ''' <summary>
    ''' Whether a number of an addition and subtraction exercise is added or subtracted. Saved as
    ''' its number.
    ''' </summary>
    Public Enum NumberTypeEnumeration
        Addition
        Subtraction
    End Enum

End Namespace
