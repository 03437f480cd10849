Namespace Enumerations

    ''' <summary>
    ''' Members without an explicit value number from 0 in declaration order, so a field of this
    ''' type left at its default holds Left; by the same rule the first member of every unnumbered
    ''' enum here is its default.
    ''' </summary>
    Public Enum AlignmentEnumeration
        Left
        Center
        Right
    End Enum

    Public Enum AnglesEnumeration
        Inside
        Outside
        InsideAndOutside
    End Enum

    ''' <summary>
    ''' Values are positions, not the sizes in the names: Degrees1 is 0, Degrees5 is 1, Degrees10 is
    ''' 2 and Degrees15 is 3.
    ''' </summary>
    Public Enum AnglesIncrementEnumeration
        Degrees1
        Degrees5
        Degrees10
        Degrees15
    End Enum

    Public Enum AnswerAlignmentEnumeration
        BelowQuestion
        ToRightOfQuestion
    End Enum

    Public Enum AnswerBankColumnsEnumeration
        Auto
    End Enum

    Public Enum AnswerBankNumberingEnumeration
        Lowercase
        Uppercase
    End Enum

    Public Enum BasicOperationsEnumeration
        Addition
    End Enum

    ''' <summary>
    ''' The first five members match FontChangeEnumeration's, but the lists then differ, so equal
    ''' names carry different numbers: DesignElements_TextBlocks is 7 here and 6 there. Converting
    ''' between the two must go by name, not by value.
    ''' </summary>
    Public Enum ColorChangeEnumeration
        AnswerSections_Answers
        AnswerSections_Numbering
        AnswerSections_SubTitles
        AnswerSections_Title
        DesignElements_Epigraphs
        DesignElements_NumberLineLabels
        DesignElements_NumberLines
        DesignElements_TextBlocks
        DesignElements_TitleGroupEpigraph
        DesignElements_TitleGroupFields
        DesignElements_TitleGroupInstructions
        DesignElements_TitleGroupTitle
        DesignElements_Titles
        ExerciseSets_AnswerBanks
        ExerciseSets_GraphLines
        ExerciseSets_GridLabels
        ExerciseSets_GridLines
        ExerciseSets_Instructions
        ExerciseSets_Numbering
        ExerciseSets_Questions
        ExerciseSets_Title
    End Enum

    Public Enum ComponentTypeEnumeration
        None
    End Enum

    Public Enum CountingHintsEnumeration
        Consecutive2
        Consecutive3
        Consecutive4
        Random2
        Random3
        Random4
    End Enum

    ''' <summary>
    ''' RoundTo1 is 0, so each value is one less than the digit in its name;
    ''' DecimalRoundingPercentEnumeration and DecimalRoundingShortEnumeration start at RoundTo2 = 0,
    ''' so RoundTo3 is 2 here but 1 in those two.
    ''' </summary>
    Public Enum DecimalRoundingEnumeration
        RoundTo1
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

    Public Enum DecimalRoundingPercentEnumeration
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

    Public Enum DecimalRoundingShortEnumeration
        RoundTo2
        RoundTo3
        RoundTo4
    End Enum

    Public Enum DistributionEnumeration
        Normal
        Balanced
    End Enum

    Public Enum ElementTypeEnumeration
        DesignElement
        ExerciseSet
    End Enum

    ''' <summary>
    ''' Flags values are powers of two, so several levels combine in one value: Level1 Or Level3 is
    ''' 5, and (value And Level3) &lt;&gt; 0 tests for Level3. No member is 0, so an empty choice
    ''' has no name.
    ''' </summary>
    <Flags()>
    Public Enum EquationComplexityLevelEnumerations
        Level1 = 1
        Level2 = 2
        Level3 = 4
        Level4 = 8
    End Enum

    ''' <summary>
    ''' Both operations selected give AdditionSubtraction Or MultiplicationDivision, which is 3; 0
    ''' means neither and has no member.
    ''' </summary>
    <Flags()>
    Public Enum FactFamiliesOperationEnumerations
        AdditionSubtraction = 1
        MultiplicationDivision = 2
    End Enum

    Public Enum FontChangeEnumeration
        AnswerSections_Answers
        AnswerSections_Numbering
        AnswerSections_SubTitles
        AnswerSections_Title
        DesignElements_Epigraphs
        DesignElements_NumberFractionLines
        DesignElements_TextBlocks
        DesignElements_TitleGroupEpigraph
        DesignElements_TitleGroupFields
        DesignElements_TitleGroupInstructions
        DesignElements_TitleGroupTitle
        DesignElements_Titles
        ExerciseSets_AnswerBanks
        ExerciseSets_Grids
        ExerciseSets_Instructions
        ExerciseSets_Numbering
        ExerciseSets_Questions
        ExerciseSets_Title
    End Enum

    ''' <summary>
    ''' All three formats combined give 7; HasFlag(Proper) is true for any value whose lowest bit is
    ''' set.
    ''' </summary>
    <Flags()>
    Public Enum FractionFormatEnumerations
        Proper = 1
        Improper = 2
        ImproperNoRemainder = 4
    End Enum

    Public Enum FractionGridsTaskEnumeration
        IdentifyFraction
        ShadeFraction
    End Enum

    Public Enum FractionStyleEnumeration
        MixedNumber
        ImproperFraction
    End Enum

    Public Enum GameLevelEnum
        VeryEasy
        Easy
        Medium
        Hard
    End Enum

    Public Enum HiddenStyleEnumeration
        Line
        Box
        Blank
    End Enum

    ''' <summary>
    ''' Same members in the same order as HiddenStyleEnumeration, so a value cast by number between
    ''' the two keeps its name, although they are distinct types.
    ''' </summary>
    Public Enum HiddenValueDisplayStyleEnumeration
        Line
        Box
        Blank
    End Enum

    Public Enum HiddenValueEnumeration
        Value1
        Value2
        Answer
        Random
        Value1AndValue2
        Value1AndAnswer
        Value2AndAnswer
    End Enum

    ''' <summary>
    ''' None is 0 and Hundred is 6; the numbers are positions, not the amounts in the names.
    ''' </summary>
    Public Enum HintsEnumeration
        None
        Ten
        Twenty
        TwentyFive
        ThirtyThree
        Fifty
        Hundred
    End Enum

    Public Enum ItemTypeEnumeration
        AnswerBank
        AnswerBlock
        ElementInfo
        Exercise
        Image
        Instructions
        Line
        NumberLine
        Text
        TextLine
    End Enum

    Public Enum MetricCategoryEnumeration
        Capacity
        Length
        Mass
    End Enum

    Public Enum MetricConversionDirectionEnumeration
        SmallToLarge
        SmallToLargest
        LargeToSmall
        LargeToSmallest
        Mixed
    End Enum

    Public Enum MetricLiterFormatEnumeration
        Lowercase
        Uppercase
    End Enum

    Public Enum MoneyInWordsTaskEnumeration
        StandardToWords
        WordsToStandard
    End Enum

    Public Enum NumberPatternsDecimalsEnumeration
        NoDecimals
        Decimals
        Mixed
    End Enum

    Public Enum NumberPatternsDifficultyEnumeration
        Easy
        Difficult
        Mixed
    End Enum

    Public Enum NumberSignEnumeration
        Positive
        Negative
        Mixed
    End Enum

    Public Enum NumberingDirectionEnumeration
        ByRow
        ByColumn
    End Enum

    Public Enum NumberingStyle
        None
        Period
        Parenthesis
        Circle
    End Enum

    Public Enum NumberingSystemEnumeration
        Document
        ExerciseSet
        ExerciseSetLetterOnly
        ExerciseSetNoLetter
        None
    End Enum

    Public Enum ObjectTypeEnumeration
        Element
        Section
    End Enum

    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Members and values match OperationEnumeration above, Addition 0 to Division 3, but the two
    ''' are separate types; a conversion by number keeps the name because the positions match.
    ''' </summary>
    Public Enum OperationsEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    Public Enum OrderEnumeration
        Random
        Ascending
        Descending
    End Enum

    Public Enum OrientationEnumeration
        Horizontal
        Vertical
    End Enum

    Public Enum PastePositionEnumeration
        PasteAfter
        PasteBefore
    End Enum

    Public Enum PercentAdvancedHiddenValueType
        Percent
        Number
        Answer
        Random
    End Enum

    Public Enum PercentBasicHiddenValueType
        Percent
        Number
        Answer
        Random
    End Enum

    Public Enum PercentDecimalConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

    ''' <summary>
    ''' Shares its name with CustomQuestions.PictureAlignmentEnumeration, whose values differ; code
    ''' that imports both namespaces must qualify which one it means.
    ''' </summary>
    Public Enum PictureAlignmentEnumeration
        Left
        Right
    End Enum

    Public Enum PictureSizeModeEnumeration
        Normal
    End Enum

    Public Enum PlotLinesTaskEnumeration
        IdentifyPoints
        PlotPoints
    End Enum

    Public Enum PropertyGridItemTypeEnumeration
        ''' <summary>
        ''' The brackets let the keywords Boolean and Integer serve as member names; code refers to
        ''' them as PropertyGridItemTypeEnumeration.Boolean and
        ''' PropertyGridItemTypeEnumeration.Integer.
        ''' </summary>
        [Boolean]
        [Integer]
    End Enum

    ''' <summary>
    ''' Values come in two runs: explicit ones where given, and each unnumbered member one more than
    ''' the member before it, so DataType is 24 up to SpellingAnswerLength at 32, and ExerciseCount
    ''' is 5. Declaration order is therefore not value order, and a member inserted after
    ''' ColumnCount shifts every unnumbered value below it. EditEventArgs converts a raw Integer to
    ''' this type; an Integer not in this list still converts and then matches no member.
    ''' </summary>
    Public Enum PropertyIdEnumeration
        ButtonEditElement1 = 12
        ButtonEditElement2 = 13
        ButtonEditElement3 = 14
        ButtonEditElement4 = 15
        ButtonEditElement5 = 16
        ButtonEditFont = 17
        ButtonEditInstructionsFont = 7
        ButtonEditNumberingFont = 8
        ButtonEditQuestionsFont = 9
        ButtonEditSetTitleFont = 22
        ButtonEditTitleGroupEpigraphFont = 20
        ButtonEditTitleGroupFieldsFont = 18
        ButtonEditTitleGroupTitleFont = 19
        ColumnCount = 23
        DataType
        Description
        DimensionsHeight
        DimensionsWidth
        DocumentName
        RowCount
        RowSpacingAdjustment
        SingleSelect
        SpellingAnswerLength
        ExerciseCount = 5
    End Enum

    Public Enum PropertyTagEnumeration
        Category
        ChangePage
        ExerciseSetGenerate
        ExerciseSetUpdate
        ExerciseSetUpdateSecondary
        Refresh
    End Enum

    ''' <summary>
    ''' Auto is 0 and One to Ten are 1 to 10, so for every member but Auto the value equals the
    ''' count in its name.
    ''' </summary>
    Public Enum QuestionsPerRowEnumeration
        Auto
        One
        Two
        Three
        Four
        Five
        Six
        Seven
        Eight
        Nine
        Ten
    End Enum

    ''' <summary>
    ''' These shorter lists keep the order of QuestionsPerRowEnumeration, so shared members have
    ''' equal values; for example, Two is 2 in all four.
    ''' </summary>
    Public Enum QuestionsPerRowLimit2Enumeration
        Auto
        One
        Two
    End Enum

    Public Enum QuestionsPerRowLimit4Enumeration
        Auto
        One
        Two
        Three
        Four
    End Enum

    Public Enum QuestionsPerRowLimit5Enumeration
        Auto
        One
        Two
        Three
        Four
        Five
    End Enum

    Public Enum RegroupingEnumeration
        No
        Yes
        Random
    End Enum

    Public Enum RegroupingMultiplicationEnumeration
        None
        TwoByOne
        ThreeByOne
        FourByOne
    End Enum

    Public Enum RomanNumeralsConversionType
        ArabicToRoman
        RomanToArabic
        Mixed
    End Enum

    Public Enum SectionTypeEnumeration
        OneColumn
        TwoColumn
        AutoColumn
        AnswerBlock
    End Enum

    Public Enum SingleRectangularCoordinatesTaskEnumeration
        IdentifyPoints
        PlotPoints
    End Enum

    Public Enum SymbolsEnumeration
        Addition
    End Enum

    Public Enum VerticalDivisionDisplayEnumeration
        Standard
    End Enum

    Public Enum VerticalDivisionFormatEnum
        VerticalDivisionFormat_Standard
    End Enum

    Public Enum DivisionFormatEnumeration
        Division
        Colon
        Solidus
    End Enum

End Namespace
