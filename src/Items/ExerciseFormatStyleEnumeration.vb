' Declares the three styles an exercise can be formatted in: normal, padded or currency.
Namespace Items

    Public Enum ExerciseFormatStyleEnumeration
        Normal
        Padded
        Currency
    End Enum

End Namespace
