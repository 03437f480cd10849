' Declares the states a Sudoku cell can be in. Because the type is Friend, it is visible only
' inside this assembly.
Namespace SudokuGenerator

    Friend Enum CellStateEnum
        Blank
        Notes
        UserInput
        Hint
        Answer
    End Enum

End Namespace
