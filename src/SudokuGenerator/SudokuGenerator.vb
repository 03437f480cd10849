Namespace SudokuGenerator

    ''' <summary>A cell of the generator's grid: its digit and whether it is given (Answer) or left blank.</summary>
    Friend Class CellStateClass
        Public Property Answer As Integer
        Public Property CellState As CellStateEnum = CellStateEnum.Blank
    End Class

    ''' <summary>Fills a 9 x 9 grid (indexes 1 to 9) with a random complete sudoku solution.</summary>
    Friend Class PopulateCells

        Public Function GeneratePuzzle() As CellStateClass(,)
            Dim grid(8, 8) As Integer
            Fill(grid, 0)
            Dim cells(9, 9) As CellStateClass
            For r As Integer = 1 To 9
                For c As Integer = 1 To 9
                    cells(r, c) = New CellStateClass With {.Answer = grid(r - 1, c - 1), .CellState = CellStateEnum.Answer}
                Next
            Next
            Return cells
        End Function

        Private Shared Function Fill(ByVal grid As Integer(,), ByVal index As Integer) As Boolean
            If index = 81 Then Return True
            Dim r As Integer = index \ 9, c As Integer = index Mod 9
            For Each digit As Integer In MyMath.Utilities.GetScrambledIntegers(9)
                If SudokuRules.IsAllowed(grid, r, c, digit + 1) Then
                    grid(r, c) = digit + 1
                    If Fill(grid, index + 1) Then Return True
                    grid(r, c) = 0
                End If
            Next
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Blanks cells of a full grid, at random, as long as the puzzle keeps a single solution,
    ''' down to the number of given cells of the level (0 easy to 3 expert). NotGood tells that the
    ''' level could not be reached with this grid; LevelChanged that the level was lowered.
    ''' </summary>
    Friend Class MaskPuzzle

        Private ReadOnly m_level As Integer

        Public Sub New(ByVal level As Integer)
            m_level = Math.Max(0, Math.Min(3, level))
        End Sub

        Public Property NotGood As Boolean
        Public Property LevelChanged As Boolean

        Public Sub Mask(ByVal cells As CellStateClass(,))
            Dim givensByLevel As Integer() = {40, 34, 30, 28}
            Dim givens As Integer = givensByLevel(m_level)
            Dim grid(8, 8) As Integer
            For r As Integer = 0 To 8
                For c As Integer = 0 To 8
                    grid(r, c) = cells(r + 1, c + 1).Answer
                Next
            Next
            Dim count As Integer = 81
            For Each index As Integer In MyMath.Utilities.GetScrambledIntegers(81)
                If count <= givens Then Exit For
                Dim r As Integer = index \ 9, c As Integer = index Mod 9
                Dim digit As Integer = grid(r, c)
                grid(r, c) = 0
                If SudokuRules.CountSolutions(grid, 0, 2) = 1 Then
                    cells(r + 1, c + 1).CellState = CellStateEnum.Blank
                    count -= 1
                Else
                    grid(r, c) = digit
                End If
            Next
            NotGood = count > givens
            LevelChanged = False
        End Sub
    End Class

    Friend Module SudokuRules

        Public Function IsAllowed(ByVal grid As Integer(,), ByVal row As Integer, ByVal column As Integer, ByVal digit As Integer) As Boolean
            For i As Integer = 0 To 8
                If grid(row, i) = digit OrElse grid(i, column) = digit Then Return False
                If grid(3 * (row \ 3) + i \ 3, 3 * (column \ 3) + i Mod 3) = digit Then Return False
            Next
            Return True
        End Function

        ''' <summary>Counts the solutions of the grid (0 = empty cell), stopping at limit.</summary>
        Public Function CountSolutions(ByVal grid As Integer(,), ByVal index As Integer, ByVal limit As Integer) As Integer
            Do While index < 81 AndAlso grid(index \ 9, index Mod 9) <> 0
                index += 1
            Loop
            If index = 81 Then Return 1
            Dim r As Integer = index \ 9, c As Integer = index Mod 9
            Dim total As Integer = 0
            For digit As Integer = 1 To 9
                If IsAllowed(grid, r, c, digit) Then
                    grid(r, c) = digit
                    total += CountSolutions(grid, index + 1, limit - total)
                    grid(r, c) = 0
                    If total >= limit Then Exit For
                End If
            Next
            Return total
        End Function
    End Module

End Namespace
