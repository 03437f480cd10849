''' <summary>
''' Option sets for exercise settings, kept outside the Enumerations namespace: most sit in the root
''' namespace, the rest in namespaces named for an area of exercises. Unnumbered members count from
''' 0 in declaration order, so the first member is a field's default. Each Flags type uses distinct
''' powers of two starting at 1, so several choices are stored in one value, and a value of 0 names
''' no member. Several types repeat another's shape, such as the two clock-face sets, but remain
''' separate types.
''' </summary>
Public Enum AnglesTaskEnumeration
    Classify
    Measure
    ClassifyAndMeasure
End Enum

Public Enum CircleNumbersEnumeration
    Biggest
    Even
    Odd
    Smallest
    SmallestBiggest
End Enum

Public Enum CircleNumbersGroupingEnumeration
    Mixed
End Enum

Public Enum CirclesDisplayedValuesEnumeration
    Radius
    Diameter
    RadiusAndDiameter
End Enum

Public Enum CirclesTaskEnumeration
    Circumference
    Area
    CircumferenceAndArea
End Enum

''' <summary>
''' Rates combine by Or: Annually Or Monthly is 9, and all six together make 63.
''' </summary>
<Flags()>
Public Enum CompoundingRatesEnumerations
    Annually = 1
    Semiannually = 2
    Quarterly = 4
    Monthly = 8
    Weekly = 16
    Daily = 32
End Enum

Public Enum CountingDirectionEnumeration
    BottomLeft
    BottomRight
    TopLeft
    TopRight
End Enum

Public Enum FractionStyleEnumerationExpanded
    MixedNumber
    ImproperFraction
    StandAlone
End Enum

Public Enum LanguageType
    Dutch
    English
    French
    German
    Italian
    Portuguese_Modern
    Spanish
End Enum

Public Enum MagicSquaresSizeEnumeration
    ThreeXThree
    FourXFour
End Enum

''' <summary>
''' All four statistics together give 15; a zero value selects none.
''' </summary>
<Flags()>
Public Enum MeanMedianModeEnumerations
    Mean = 1
    Median = 2
    Mode = 4
    Range = 8
End Enum

''' <summary>
''' Unlike Enumerations.OperationEnumeration, which counts from 0, these are bit flags starting at
''' 1; MultiplicationAddition and MultiplicationSubtraction are bits of their own, 16 and 32, not
''' combinations of the others.
''' </summary>
<Flags()>
Public Enum OperationEnumerations
    Addition = 1
    Subtraction = 2
    Multiplication = 4
    Division = 8
    MultiplicationAddition = 16
    MultiplicationSubtraction = 32
End Enum

Public Enum OrderingNumbersGroupingEnumeration
    Mixed
End Enum

Public Enum OrderingNumbersOrderEnumeration
    GreatestToLeast
    LeastToGreatest
End Enum

''' <summary>
''' Same bits as TimePassagesClockFaceEnumerations, yet a separate type.
''' </summary>
<Flags()>
Public Enum TellingTimeClockFaceEnumerations
    Standard = 1
    Minimal = 2
    RomanNumeral = 4
    NoMinuteTicks = 8
End Enum

Public Enum TellingTimeConversionEnumeration
    DigitalToAnalog
    AnalogToDigital
    Mixed
End Enum

''' <summary>
''' Minute1 is 0 and Minutes60 is 5; the values are positions only.
''' </summary>
Public Enum TellingTimeIncrementEnumeration
    Minute1
    Minutes5
    Minutes10
    Minutes15
    Minutes30
    Minutes60
End Enum

Public Enum TimeClockEnumeration
    Hour12
    Hour24
End Enum

''' <summary>
''' TimeConversionRemaindersEnumeration and USMeasureRemaindersEnumeration share members and order,
''' so NoRemainders is 1 in both.
''' </summary>
Public Enum TimeConversionRemaindersEnumeration
    DecimalRemainders
    NoRemainders
    Remainders
End Enum

Public Enum TimeFormat24HourEnumeration
    Colon
    NoColon
End Enum

<Flags()>
Public Enum TimePassagesClockFaceEnumerations
    Standard = 1
    Minimal = 2
    RomanNumeral = 4
    NoMinuteTicks = 8
End Enum

Public Enum TimePassagesIncrementEnumeration
    Minute1
    Minutes5
    Minutes10
    Minutes15
    Minutes30
    Minutes60
End Enum

Public Enum TimePassagesTaskEnumeration
    TimeFuture
    TimePast
    Mixed
End Enum

Public Enum USMeasureRemaindersEnumeration
    DecimalRemainders
    NoRemainders
    Remainders
End Enum

<Flags()>
Public Enum ZerosEnumerations
    Ones = 1
    Tens = 2
    Hundreds = 4
End Enum

Namespace AdvancedOps

    ' The saved type codes: 1 is a decimal and 6 to 9 are the operators (MultipleOperationsExpression reads them).
    Public Enum AdvancedOpsComponentTypeEnumeration
        ''' <summary>
        ''' The codes are positions, so inserting or reordering members before SymbolMultiply
        ''' changes which member each saved code reads back as.
        ''' </summary>
        NumberInteger
        NumberDecimal
        LeftParenthesis
        RightParenthesis
        LeftBracket
        RightBracket
        SymbolAddition
        SymbolSubtraction
        SymbolDivision
        SymbolMultiply
        SymbolEquivalent
        LeftCurlyBrace
        RightCurlyBrace
        Exponent
        ExpSymbol
        Solution
        None
    End Enum

End Namespace

Namespace BasicNumberOperations

    Public Enum MatchingEnumeration
        Letters
        Lines
        LettersAndLines
    End Enum

End Namespace

Namespace Algebra

    ''' <summary>
    ''' Alphabetical order gives different numbers than AdvancedOpsComponentTypeEnumeration for the
    ''' same names: NumberDecimal is 5 here and 1 there.
    ''' </summary>
    Public Enum AlgebraComponentTypeEnumeration
        Answer
        Exponent
        LeftBracket
        LeftCurlyBrace
        LeftParenthesis
        NumberDecimal
        NumberInteger
        RightBracket
        RightCurlyBrace
        RightParenthesis
        Solution
        SymbolAddition
        SymbolDivision
        SymbolEquivalent
        SymbolMultiply
        SymbolSubtraction
        Variable
    End Enum

    Public Enum DecimalsEnumeration
        None
        Decimals
        Mixed
    End Enum

    <Flags()>
    Public Enum InequalitiesOperationsEnumeration
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    Public Enum InequalitiesVariableSideEnumeration
        LeftSide
        RightSide
        Mixed
    End Enum

    Public Enum PreAlgebraVariableSideEnumeration
        Left
        Right
        Mixed
    End Enum

    Public Enum VariableSideEnumeration
        LeftSide
        RightSide
        Mixed
    End Enum

End Namespace

Namespace CustomWordProblems

    Public Enum TagTypeEnumeration
        Answer
        Exponent
        LeftBracket
        LeftParenthesis
        Name
        NameFemale
        NameMale
        None
        Number
        NumericValue
        Pi
        ProblemObject1
        ProblemObject2
        RightBracket
        RightParenthesis
        Symbol
    End Enum

End Namespace

Namespace CustomQuestions

    ' The values are Custom1EnumLib.PictureAlignment's: above the text is its Inline.
    Public Enum PictureAlignmentEnumeration
        ''' <summary>
        ''' Because the values are explicit, declaration order is not value order: AboveText, listed
        ''' last, is 1.
        ''' </summary>
        BelowText = 0
        RightOfText = 2
        AboveText = 1
    End Enum

End Namespace

Namespace Fractions

    Public Enum ConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

End Namespace

Namespace ConsumerMath

    Public Enum AnswerAsCentsEnumeration
        None
        Dollar
        Euro
        Pound
    End Enum

    Public Enum CountingMoneyCurrencyEnumeration
        Australian
        Canadian
        Custom
        European
        Generic
        GreatBritain
        NewZealand
        UnitedStates
    End Enum

    Public Enum CountingMoneyUnitOrderEnumeration
        Descending
        Ascending
        Random
    End Enum

    Public Enum CountingMoneyUnitSideEnumeration
        Obverse
        Reverse
        Mixed
    End Enum

    ''' <summary>
    ''' CurrencyDisplayEnumeration and MoneyInWordsCurrencyEnumeration list the same members in the
    ''' same order, so their values match one for one.
    ''' </summary>
    Public Enum CurrencyDisplayEnumeration
        Dollar
        Pound
        EuroPreceding
        EuroTrailing
        SystemDefault
    End Enum

    Public Enum MoneyInWordsCurrencyEnumeration
        Dollar
        Pound
        EuroPreceding
        EuroTrailing
        SystemDefault
    End Enum

End Namespace

Namespace MyMath

    ''' <summary>
    ''' Shares its name and values with Enumerations.OperationEnumeration; where both namespaces are
    ''' imported, as in the Exponents file, an unqualified OperationEnumeration is ambiguous and
    ''' must be qualified.
    ''' </summary>
    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

End Namespace

' Property ids of the shared appearance properties, apart from the other ids the grids use.
Public Enum PropertyTypes
    ''' <summary>
    ''' At 101 to 103, these stay clear of the PropertyIdEnumeration values, which run from 5 to 32.
    ''' </summary>
    PropertyTypeBoolean = 101
    PropertyTypeColor = 102
    PropertyTypeInteger = 103
End Enum
