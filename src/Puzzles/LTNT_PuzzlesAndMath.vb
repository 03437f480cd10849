' Declares the choices for several number puzzles: sizes and hidden amounts for addition and
' multiplication boxes, operations for across-downs and secret trails, trail size, and the
' direction of diamond math tasks. All of them are plain choices numbered from 0.
#Region " PuzzlesAndMath "
Namespace Puzzles

    ''' <summary>
    ''' TwoX is 0 and TenX is 8, so the Integer value is two less than the number in the name.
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
    ''' Ten is 0 and Eighty is 7, so the Integer value is the tens count in the name minus one, e.g.
    ''' Thirty is 2.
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

    Public Enum AcrossDownsOperationEnumeration
        Addition
        Subtraction
        AdditionSubtraction
    End Enum

    Public Enum SecretTrailsTrailSizeEnumeration
        ThreeXThree
        FourXFour
    End Enum

    Public Enum SecretTrailsOperationEnumeration
        Addition
        Subtraction
    End Enum

    ''' <summary>
    ''' MultiplicationBoxSizeEnumeration follows the same numbering as the addition sizes but stops
    ''' at FiveX, which is 3.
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

    Public Enum DiamondMathTaskType
        AddendsFactorsToSumProduct
        SumProductToAddendsFactors
        Mixed
    End Enum

End Namespace
#End Region
