Option Explicit On

Namespace SudokuGenerator

    ''' <summary>
    ''' Declares five cell states; Friend limits their use to code in the same assembly.
    ''' </summary>
    Friend Enum CellStateEnum
        Blank
        Notes
        UserInput
        Hint
        Answer
    End Enum

End Namespace
