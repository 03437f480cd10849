' Declares the choices for fraction multiplication worksheets and for multi-operation expressions:
' task kinds, the component kinds an expression is built from, and bit-flag sets for allowed
' operations and rounding places.
#Region " Multiplication Materials "
Namespace Fractions

    Public Enum MultiplicationTaskEnumeration
        FractionsOfWholeNumbers
        WholeNumbersXFractions
        Mixed
    End Enum

    ''' <summary>
    ''' Shares its member names with MultiplicationTaskEnumeration but is a separate type.
    ''' Geometry.Pythagorean also declares a TaskEnumeration, so code that imports both namespaces
    ''' must qualify the name.
    ''' </summary>
    Public Enum TaskEnumeration
        WholeNumbersByFractions
        FractionsByWholeNumbers
        Mixed
    End Enum

    Public Enum MultipleOpsComponentTypeEnumeration
        NumberInteger
        NumberDecimal
        Exponent
        ExpSymbol
        LeftParenthesis
        RightParenthesis
        SymbolMultiply
        SymbolDivision
        SymbolAddition
        SymbolSubtraction
        SymbolEquivalent
        Spacing
        Solution
        Variable
        Answer
        LeftBracket
        RightBracket
        LeftCurlyBrace
        RightCurlyBrace
        Fraction
    End Enum

    ''' <summary>
    ''' Operations combine with Or, e.g. Addition Or Multiplication = 1 + 4 = 5, and a value of 0
    ''' selects no operation.
    ''' </summary>
    <Flags>
    Public Enum OperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    ''' <summary>
    ''' Each place has its own bit, so Tens Or Thousands = 1 + 4 = 5.
    ''' </summary>
    <Flags>
    Public Enum RoundingEnumerations
        Tens = 1
        Hundreds = 2
        Thousands = 4
        TenThousands = 8
    End Enum

End Namespace
#End Region
