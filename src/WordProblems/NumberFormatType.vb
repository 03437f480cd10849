' Declares how numbers in word problems are written: all as numerals, as words below ten, as words
' up to twenty, or all as words.
Namespace WordProblems

    Public Enum NumberFormatType
        AllNumbersAsNumerals
        NumbersLessThanTenAsWords
        NumbersToTwentyAsWords
        AllNumbersAsWords
    End Enum

End Namespace
