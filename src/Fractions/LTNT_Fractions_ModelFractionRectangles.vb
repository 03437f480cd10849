' Declares the choices for fraction rectangle worksheets: which task is asked, which values are
' hidden, which kinds of fraction to include and how many fractions appear. IncludeEnumerations is
' a bit-flag set, and the others are plain choices numbered from 0.
#Region " Model Fraction Rectangles "
Namespace Fractions

    Public Enum FractionRectanglesTaskEnumeration
        IdentifyFraction
        ShadeFraction
    End Enum

    Public Enum HiddenValuesEnumeration
        Numerators
        Denominators
        Mixed
    End Enum

    ''' <summary>
    ''' Mixed reuses bit 8 with WholeNumber, so the two are the same value. Each combination is the
    ''' sum of its bits, e.g. Proper_Improper_Mixed = 1 + 2 + 8 = 11, and All = 15 sets all four
    ''' bits.
    ''' </summary>
    <Flags>
    Public Enum IncludeEnumerations
        Proper = 1
        Improper = 2
        Equivalent = 4
        WholeNumber = 8
        Mixed = 8
        Proper_Improper = 3
        Proper_Equivalent = 5
        Improper_Equivalent = 6
        Proper_Improper_Equivalent = 7
        Proper_Mixed = 9
        Improper_Mixed = 10
        Proper_Improper_Mixed = 11
        Equivalent_Mixed = 12
        Proper_Equivalent_Mixed = 13
        Improper_Equivalent_Mixed = 14
        All = 15
    End Enum

    ''' <summary>
    ''' Members count from 0, so casting One to Integer gives 0, not 1.
    ''' </summary>
    Public Enum NumberOfFractionsEnumeration
        One
        Two
        Three
    End Enum

End Namespace
#End Region
