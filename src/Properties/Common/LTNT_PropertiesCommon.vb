' Declares the answer line length and line style choices, each with an explicit Integer base, so
' Solid is 0 and Dash is 2.
Namespace Properties.Common

    Public Enum AppearanceAnswerLinesLengthEnumeration As Integer
        Normal
        Extended
    End Enum
    Public Enum AppearanceLineStyleEnumeration As Integer
        Solid
        Dot
        Dash
    End Enum

End Namespace
