Public Enum AnglesTaskEnumeration
    Classify
    ClassifyAndMeasure
    Measure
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
    Diameter
    Radius
    RadiusAndDiameter
End Enum

Public Enum CirclesTaskEnumeration
    Area
    Circumference
    CircumferenceAndArea
End Enum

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

<Flags()>
Public Enum MeanMedianModeEnumerations
    Mean = 1
    Median = 2
    Mode = 4
    Range = 8
End Enum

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

Public Enum TellingTimeClockFaceEnumerations
    Standard
End Enum

Public Enum TellingTimeConversionEnumeration
    AnalogToDigital
    DigitalToAnalog
    Mixed
End Enum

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

Public Enum TimeConversionRemaindersEnumeration
    DecimalRemainders
    NoRemainders
    Remainders
End Enum

Public Enum TimeFormat24HourEnumeration
    Colon
    NoColon
End Enum

Public Enum TimePassagesClockFaceEnumerations
    Standard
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
    Mixed
    TimeFuture
    TimePast
End Enum

Public Enum USMeasureRemaindersEnumeration
    DecimalRemainders
    NoRemainders
    Remainders
End Enum

Public Enum ZerosEnumerations
    Ones
    Tens
    Hundreds
End Enum

Namespace AdvancedOps

    Public Enum AdvancedOpsComponentTypeEnumeration
        ExpSymbol
        Exponent
        LeftBracket
        LeftCurlyBrace
        LeftParenthesis
        None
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
    End Enum

End Namespace

Namespace BasicNumberOperations

    Public Enum MatchingEnumeration
        Letters
        LettersAndLines
        Lines
    End Enum

End Namespace

Namespace Algebra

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
        Mixed
        None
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
        Mixed
        RightSide
    End Enum

    Public Enum PreAlgebraVariableSideEnumeration
        Left
        Mixed
    End Enum

    Public Enum VariableSideEnumeration
        LeftSide
        Mixed
        RightSide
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

Namespace Fractions

    Public Enum ConversionType
        DecimalToFraction
        FractionToDecimal
        Mixed
    End Enum

End Namespace

Namespace ConsumerMath

    Public Enum AnswerAsCentsEnumeration
        Dollar
        Euro
        None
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
        Ascending
        Descending
        Random
    End Enum

    Public Enum CountingMoneyUnitSideEnumeration
        Mixed
        Obverse
        Reverse
    End Enum

    Public Enum CurrencyDisplayEnumeration
        Dollar
        EuroPreceding
        EuroTrailing
        Pound
        SystemDefault
    End Enum

    Public Enum MoneyInWordsCurrencyEnumeration
        Dollar
        EuroPreceding
        EuroTrailing
        Pound
        SystemDefault
    End Enum

End Namespace

Namespace MyMath

    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

End Namespace

' Property ids of the shared appearance properties, apart from the other ids the grids use.
Public Enum PropertyTypes
    PropertyTypeBoolean = 101
    PropertyTypeColor = 102
    PropertyTypeInteger = 103
End Enum
