Option Explicit On

Namespace SudokuGenerator

    ''' <summary>
    ''' One cell of a generated grid: its solution digit and whether it is shown (Answer) or left
    ''' for the player (Blank).
    ''' </summary>
    Friend Class CellStateClass
        Friend Property Answer As Integer
        Friend Property CellState As CellStateEnum = CellStateEnum.Answer
    End Class

    ''' <summary>
    ''' Fills a whole 9 x 9 grid with a random valid solution. Cells are indexed 1 to 9 in both
    ''' dimensions; index 0 is not used.
    ''' </summary>
    Friend Class PopulateCells

        Friend Function GeneratePuzzle() As CellStateClass(,)
            Dim grid(9, 9) As Integer
            Fill(grid, 0)
            Dim cells(9, 9) As CellStateClass
            For r As Integer = 1 To 9
                For c As Integer = 1 To 9
                    cells(r, c) = New CellStateClass With {.Answer = grid(r, c)}
                Next
            Next
            Return cells
        End Function

        Private Shared Function Fill(ByVal grid(,) As Integer, ByVal position As Integer) As Boolean
            If position = 81 Then Return True
            Dim r As Integer = position \ 9 + 1
            Dim c As Integer = position Mod 9 + 1
            For Each digit As Integer In Enumerable.Range(1, 9).OrderBy(Function(d) FormWorkspace.MyRandom.Next())
                If CanPlace(grid, r, c, digit) Then
                    grid(r, c) = digit
                    If Fill(grid, position + 1) Then Return True
                    grid(r, c) = 0
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' True when digit is not yet in row r, column c or the 3 x 3 box of (r, c).
        ''' </summary>
        Friend Shared Function CanPlace(ByVal grid(,) As Integer, ByVal r As Integer, ByVal c As Integer, ByVal digit As Integer) As Boolean
            Dim boxRow As Integer = ((r - 1) \ 3) * 3 + 1
            Dim boxColumn As Integer = ((c - 1) \ 3) * 3 + 1
            For i As Integer = 1 To 9
                If grid(r, i) = digit OrElse grid(i, c) = digit Then Return False
                If grid(boxRow + (i - 1) \ 3, boxColumn + (i - 1) Mod 3) = digit Then Return False
            Next
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Hides cells of a full grid (state Blank) in random order, keeping only those removals after
    ''' which the puzzle still has one solution, until the level's number of blanks is reached.
    ''' NotGood tells that the grid could not be masked that far; LevelChanged that the next try
    ''' needs a fresh masker.
    ''' </summary>
    Friend Class MaskPuzzle

        Private ReadOnly _blanks As Integer
        Friend Property NotGood As Boolean
        Friend Property LevelChanged As Boolean

        Friend Sub New(ByVal level As GameLevelEnum)
            Select Case level
                Case GameLevelEnum.VeryEasy : _blanks = 35
                Case GameLevelEnum.Easy : _blanks = 42
                Case GameLevelEnum.Medium : _blanks = 49
                Case Else : _blanks = 54
            End Select
        End Sub

        ''' <summary>
        ''' Masks cells (the grid GeneratePuzzle made).
        ''' </summary>
        Friend Sub Mask(ByVal cells As CellStateClass(,))
            Dim grid(9, 9) As Integer
            For r As Integer = 1 To 9
                For c As Integer = 1 To 9
                    cells(r, c).CellState = CellStateEnum.Answer
                    grid(r, c) = cells(r, c).Answer
                Next
            Next
            Dim removed As Integer = 0
            For Each position As Integer In Enumerable.Range(0, 81).OrderBy(Function(p) FormWorkspace.MyRandom.Next())
                If removed = _blanks Then Exit For
                Dim r As Integer = position \ 9 + 1
                Dim c As Integer = position Mod 9 + 1
                grid(r, c) = 0
                If CountSolutions(grid, 2) = 1 Then
                    cells(r, c).CellState = CellStateEnum.Blank
                    removed += 1
                Else
                    grid(r, c) = cells(r, c).Answer
                End If
            Next
            NotGood = removed < _blanks
            LevelChanged = NotGood
        End Sub

        ''' <summary>
        ''' The number of solutions of grid (0 = empty cell), counting no further than limit. The
        ''' empty cell with the fewest possible digits is tried first, which keeps sparse grids fast.
        ''' </summary>
        Friend Shared Function CountSolutions(ByVal grid(,) As Integer, ByVal limit As Integer) As Integer
            Dim bestRow As Integer = 0, bestColumn As Integer = 0
            Dim bestDigits As List(Of Integer) = Nothing
            For r As Integer = 1 To 9
                For c As Integer = 1 To 9
                    If grid(r, c) <> 0 Then Continue For
                    Dim row As Integer = r, column As Integer = c
                    Dim digits As List(Of Integer) = Enumerable.Range(1, 9).Where(Function(d) PopulateCells.CanPlace(grid, row, column, d)).ToList()
                    If digits.Count = 0 Then Return 0
                    If bestDigits Is Nothing OrElse digits.Count < bestDigits.Count Then
                        bestRow = r : bestColumn = c : bestDigits = digits
                    End If
                Next
            Next
            If bestDigits Is Nothing Then Return 1
            Dim count As Integer = 0
            For Each digit As Integer In bestDigits
                grid(bestRow, bestColumn) = digit
                count += CountSolutions(grid, limit - count)
                grid(bestRow, bestColumn) = 0
                If count >= limit Then Exit For
            Next
            Return count
        End Function

    End Class

End Namespace
