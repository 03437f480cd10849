' Converts a quantity between US customary units in one category (weight, liquid volume, dry
' volume, length or cooking measures) and builds the display strings for the question and its
' answer. The caller fills OriginalUnit with a value, abbreviation and category, sets the target
' abbreviation on ConvertedUnit, chooses RemainderOptions, and then calls CalculateSolution.
' CalculateSolution picks one of ten private conversion routines, five for whole units and five
' with decimals, by option and category. Those routines write ConvertedUnit.Value and, on the
' whole-unit path, the private Remainder field, which CalculateSolution then folds into
' FormattedSolution. WriteXml and ReadXml persist the two units in the same order, and Clone
' copies every member shallowly.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml.XPath
''' <summary>
''' Each instance holds one conversion problem. Its results are only meaningful after
''' CalculateSolution has run on the current property values, because nothing recalculates when
''' OriginalUnit, ConvertedUnit or RemainderOptions change. The private routines talk to
''' CalculateSolution only through ConvertedUnit.Value and Remainder, so they depend on
''' CalculateSolution having reset Remainder first.
''' </summary>
Public Class USMeasureValueSet
    Implements ICloneable
    ''' <summary>
    ''' Holds the leftover from the last whole-unit conversion, expressed in the original unit. It
    ''' can hold a part of a unit, as 18 ft in rods leaves 1.5 ft. It is set and reset only inside
    ''' CalculateSolution.
    ''' </summary>
    Private Remainder As Decimal

    ''' <summary>
    ''' The source quantity. CalculateSolution reads its Abbreviation, Category and Value. Category
    ''' picks the routine and Abbreviation picks the row inside it, so "pt" and "qt" are treated as
    ''' liquid, cooking or dry measures according to Category alone.
    ''' </summary>
    Property OriginalUnit As New MeasuresUnit
    ''' <summary>
    ''' The target of the conversion. Only its Abbreviation is read; its Value is overwritten. For a
    ''' category or unit pair that no routine handles, Value keeps whatever it held before,
    ''' including a result from an earlier call.
    ''' </summary>
    Property ConvertedUnit As New MeasuresUnit
    ''' <summary>
    ''' Remainders and NoRemainders both take the whole-unit path, which shows a remainder whenever
    ''' one is left. DecimalRemainders takes the fractional path, rounded to four places. Any other
    ''' value skips conversion entirely, yet the strings are still built from the current
    ''' ConvertedUnit.Value.
    ''' </summary>
    Property RemainderOptions As USMeasureRemaindersEnumeration
    ''' <summary>
    ''' Written only by CalculateSolution. It reads "No Unit" when the original abbreviation is
    ''' empty; otherwise it holds the converted value, its abbreviation, and any nonzero remainder
    ''' in the original unit.
    ''' </summary>
    Property FormattedSolution As String
    ''' <summary>
    ''' Written only by CalculateSolution. It holds the unconverted original value and abbreviation,
    ''' or "No Unit" when there is no original abbreviation.
    ''' </summary>
    Property FormattedQuestion As String

    ''' <summary>
    ''' Runs the conversion and builds both strings. For example, 20 oz to lb gives "1 lb 4 oz"
    ''' under Remainders (20 \ 16 = 1 and 20 Mod 16 = 4) and "1.25 lb" under DecimalRemainders. In
    ''' both cases FormattedQuestion is "20 oz". Numbers are rendered by
    ''' NumberToCurrentCultureFormat, so separators follow the current culture.
    ''' </summary>
    Sub CalculateSolution()
        ' In Visual Basic, string = treats Nothing as equal to String.Empty, so an unset
        ' abbreviation also stops here. ConvertedUnit.Value and Remainder are left as they were.
        If OriginalUnit.Abbreviation = String.Empty Then
            FormattedSolution = "No Unit"
            FormattedQuestion = "No Unit"
            Exit Sub
        End If

        ' Matching abbreviations short-circuit the work. Only the abbreviations are compared, not
        ' the categories, and the value is copied without conversion or rounding. The solution
        ' string uses the default string conversion of the value while the question uses
        ' NumberToCurrentCultureFormat. Remainder is neither reset nor read on this path.
        If OriginalUnit.Abbreviation = ConvertedUnit.Abbreviation Then
            ConvertedUnit.Value = OriginalUnit.Value
            FormattedSolution = ConvertedUnit.Value & " " & ConvertedUnit.Abbreviation
            FormattedQuestion = NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
            Exit Sub
        End If
        ' Reset the Remainder
        Remainder = 0

        ' Remainder has already been zeroed at this point. The multiplying cases and the whole
        ' decimal path never assign it, so they finish with no remainder suffix. Without that
        ' reset, a leftover from the previous call would be appended to the new answer.
        Select Case RemainderOptions
            Case USMeasureRemaindersEnumeration.Remainders, USMeasureRemaindersEnumeration.NoRemainders
                ' Category names must match these literals exactly. Any other category runs no
                ' routine, so ConvertedUnit.Value stays as it was and is formatted as though it
                ' were the answer.
                Select Case OriginalUnit.Category

                    Case "Weight"
                        GetWeightConversion()
                    Case "Liquid Volume"
                        GetLiquidVolumeConversion()
                    Case "Dry Volume"
                        GetDryVolumeConversion()

                    Case "Linear"
                        GetLinearConversion()

                    Case "Cooking"
                        GetCookingConversion()
                End Select

            ' After the chosen routine runs, the result is rounded to four decimal places with
            ' midpoints going away from zero. For example, 1 tsp to tbsp gives 0.33333… and
            ' becomes 0.3333, while 1 drop to gal gives about 0.0000136 and becomes 0.
            Case USMeasureRemaindersEnumeration.DecimalRemainders
                Select Case OriginalUnit.Category

                    Case "Weight"
                        GetWeightConversionWithDecimals()
                    Case "Liquid Volume"
                        GetLiquidVolumeConversionWithDecimals()
                    Case "Dry Volume"
                        GetDryVolumeConversionWithDecimals()

                    Case "Linear"
                        GetLinearConversionWithDecimals()

                    Case "Cooking"
                        GetCookingConversionWithDecimals()
                End Select
                'Round converted unit value
                ConvertedUnit.Value = Decimal.Round(ConvertedUnit.Value, 4, MidpointRounding.AwayFromZero)


        End Select
        ' The question is built from the unconverted value, so it always shows what the user
        ' entered in the original unit.
        FormattedQuestion = NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
        ' Formatting happens once here, after conversion and rounding, so both the whole-unit and
        ' decimal paths share the same culture-aware output.
        Dim CurrentCultureConvertedUnitValue As String = NumberToCurrentCultureFormat(ConvertedUnit.Value)
        Dim CurrentCultureRemainder As String = NumberToCurrentCultureFormat(Remainder)

        ' A zero remainder means either an exact division, a multiplying conversion, or the
        ' decimal path. In each case only the converted unit is shown.
        If Remainder = 0 Then
            FormattedSolution = CurrentCultureConvertedUnitValue & " " & ConvertedUnit.Abbreviation
        Else
            ' The remainder is labelled with the original abbreviation because it is measured in
            ' the original unit. For example, 40 in to ft gives 40 \ 12 = 3 and 40 Mod 12 = 4, so
            ' the string is "3 ft 4 in".
            FormattedSolution = CurrentCultureConvertedUnitValue & " " & ConvertedUnit.Abbreviation & " " & CurrentCultureRemainder & " " & OriginalUnit.Abbreviation
        End If
    End Sub

    ''' <summary>
    ''' Converts weights into whole target units using 16 oz per lb and 2000 lb per t, which gives
    ''' 32000 oz per t. Going to a smaller unit multiplies exactly and leaves Remainder at zero.
    ''' Going to a larger unit takes the integer quotient and keeps the leftover in the original
    ''' unit. A pair not listed here leaves ConvertedUnit.Value unchanged.
    ''' </summary>
    Private Sub GetWeightConversion()
        Select Case OriginalUnit.Abbreviation
            Case "oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "lb"
                        ' The \ operator is integer division, so the value is first turned into a
                        ' Long by CLng. CLng rounds a fractional value to the nearest whole
                        ' number, with halves going to the even number. For whole inputs such as
                        ' 35 oz, this gives 35 \ 16 = 2 and 35 Mod 16 = 3, so the answer is "2 lb
                        ' 3 oz".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                    Case "t"
                        ' Since 32000 = 16 × 2000, the answer is 40000 oz gives 1 t with 8000 oz
                        ' left over.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 32000
                        Remainder = OriginalUnit.Value Mod 32000
                End Select
            Case "lb"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ' Multiplying into a smaller unit is exact, so there is no leftover and
                        ' Remainder stays at the zero set by CalculateSolution.
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "t"
                        ' For example, 4500 lb gives 4500 \ 2000 = 2 and 4500 Mod 2000 = 500, so
                        ' the answer is "2 t 500 lb".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2000
                        Remainder = OriginalUnit.Value Mod 2000
                End Select
            Case "t"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ' Tons multiply straight down to ounces and pounds. Fractional tons stay
                        ' fractional here, because this branch never rounds, for example 1.5 t
                        ' becomes 48000 oz.
                        ConvertedUnit.Value = OriginalUnit.Value * 32000
                    Case "lb"
                        ConvertedUnit.Value = OriginalUnit.Value * 2000
                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Converts liquid volume into whole target units. Every factor is a ratio of the fluid-ounce
    ''' counts 8 per c, 16 per pt, 32 per qt and 128 per gal, for example pt to gal is 128 / 16 = 8.
    ''' Conversions to smaller units multiply; conversions to larger units divide and record the
    ''' leftover. An unlisted pair leaves ConvertedUnit.Value unchanged.
    ''' </summary>
    Private Sub GetLiquidVolumeConversion()
        Select Case OriginalUnit.Abbreviation
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "c"
                        ' For example, 19 fl oz gives 19 \ 8 = 2 c with 19 Mod 8 = 3 fl oz left.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                    Case "qt"
                        ' For example, 70 fl oz gives 2 qt with 6 fl oz left.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 32
                        Remainder = OriginalUnit.Value Mod 32
                    Case "gal"
                        ' When the input is smaller than the divisor, the quotient is 0 and the
                        ' whole input becomes the remainder, so 100 fl oz shows as "0 gal 100 fl
                        ' oz".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 128
                        Remainder = OriginalUnit.Value Mod 128
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' Cups to fluid ounces is exact, 8 per cup, and no remainder is recorded.
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "pt"
                        ' There are 2 c per pt, so an odd cup count leaves 1 c, for example 5 c
                        ' gives "2 pt 1 c".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                    Case "gal"
                        ' There are 16 c per gal, for example 35 c gives 2 gal with 3 c left.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' Pints multiply into the smaller units using 16 fl oz and 2 c per pint.
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "gal"
                        ' There are 8 pt per gal, for example 17 pt gives "2 gal 1 pt".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' Quarts multiply into the smaller units using 32 fl oz, 4 c and 2 pt per
                        ' quart.
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' There are 4 qt per gal, for example 10 qt gives "2 gal 2 qt".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' Gallons only convert downward, so every case in this group multiplies
                        ' and none records a remainder.
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Converts cooking measures into whole target units. All factors come from one scale counted
    ''' in drops: pinch 6, ds 12, tsp 96, tbsp 288, fl oz 576, gi 2304, c 4608, pt 9216, qt 18432
    ''' and gal 73728. Each factor is the ratio of two entries, for example tsp to c is 4608 / 96 =
    ''' 48. The fl oz through gal entries agree with the liquid-volume factors but are reached only
    ''' when Category is "Cooking".
    ''' </summary>
    Private Sub GetCookingConversion()
        Select Case OriginalUnit.Abbreviation
            Case "drop"
                Select Case ConvertedUnit.Abbreviation
                    Case "pinch"
                        ' For example, 20 drops gives 20 \ 6 = 3 pinch with 20 Mod 6 = 2 drops
                        ' left.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 6
                        Remainder = OriginalUnit.Value Mod 6
                    Case "ds"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 12
                        Remainder = OriginalUnit.Value Mod 12
                    Case "tsp"
                        ' There are 96 drops per tsp, for example 200 drops gives "2 tsp 8 drop".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 96
                        Remainder = OriginalUnit.Value Mod 96
                    Case "tbsp"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 288
                        Remainder = OriginalUnit.Value Mod 288
                    Case "fl oz"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 576
                        Remainder = OriginalUnit.Value Mod 576
                    Case "gi"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2304
                        Remainder = OriginalUnit.Value Mod 2304
                    Case "c"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4608
                        Remainder = OriginalUnit.Value Mod 4608
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 9216
                        Remainder = OriginalUnit.Value Mod 9216
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 18432
                        Remainder = OriginalUnit.Value Mod 18432
                    Case "gal"
                        ' Large divisors make a zero quotient common. For example, 1000 drops is
                        ' "0 gal 1000 drop", because 1000 is less than 73728.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 73728
                        Remainder = OriginalUnit.Value Mod 73728
                End Select
            Case "pinch"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Pinches multiply into drops, 6 each, and no remainder is recorded.
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "ds"
                        ' There are 2 pinches per ds, for example 5 pinches gives "2 ds 1 pinch".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "tsp"
                        ' The divisor is 96 / 6 = 16 pinches per tsp, for example 35 pinches gives
                        ' "2 tsp 3 pinch".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                    Case "tbsp"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 48
                        Remainder = OriginalUnit.Value Mod 48
                    Case "fl oz"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 96
                        Remainder = OriginalUnit.Value Mod 96
                    Case "gi"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 384
                        Remainder = OriginalUnit.Value Mod 384
                    Case "c"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 768
                        Remainder = OriginalUnit.Value Mod 768
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 1536
                        Remainder = OriginalUnit.Value Mod 1536
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 3072
                        Remainder = OriginalUnit.Value Mod 3072
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 12288
                        Remainder = OriginalUnit.Value Mod 12288
                End Select
            Case "ds"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' A ds holds 12 drops or 2 pinches, so these two rows multiply.
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "tsp"
                        ' The divisor is 96 / 12 = 8 ds per tsp, for example 20 ds gives "2 tsp 4
                        ' ds".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                    Case "tbsp"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 24
                        Remainder = OriginalUnit.Value Mod 24
                    Case "fl oz"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 48
                        Remainder = OriginalUnit.Value Mod 48
                    Case "gi"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 192
                        Remainder = OriginalUnit.Value Mod 192
                    Case "c"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 384
                        Remainder = OriginalUnit.Value Mod 384
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 768
                        Remainder = OriginalUnit.Value Mod 768
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 1536
                        Remainder = OriginalUnit.Value Mod 1536
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 6144
                        Remainder = OriginalUnit.Value Mod 6144
                End Select
            Case "tsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Teaspoons multiply into the three smaller measures using 96 drops, 16
                        ' pinches or 8 ds each.
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "tbsp"
                        ' There are 3 tsp per tbsp, for example 10 tsp gives "3 tbsp 1 tsp".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 3
                        Remainder = OriginalUnit.Value Mod 3
                    Case "fl oz"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 6
                        Remainder = OriginalUnit.Value Mod 6
                    Case "gi"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 24
                        Remainder = OriginalUnit.Value Mod 24
                    Case "c"
                        ' The divisor is 4608 / 96 = 48 tsp per cup, for example 100 tsp gives "2
                        ' c 4 tsp".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 48
                        Remainder = OriginalUnit.Value Mod 48
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 96
                        Remainder = OriginalUnit.Value Mod 96
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 192
                        Remainder = OriginalUnit.Value Mod 192
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 768
                        Remainder = OriginalUnit.Value Mod 768
                End Select
            Case "tbsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Tablespoons multiply into the smaller measures, using a factor of 3 for
                        ' teaspoons.
                        ConvertedUnit.Value = OriginalUnit.Value * 288
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "fl oz"
                        ' There are 2 tbsp per fl oz, so an odd count leaves 1 tbsp.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "gi"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                    Case "c"
                        ' The divisor is 16 tbsp per cup, for example 20 tbsp gives "1 c 4 tbsp".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 32
                        Remainder = OriginalUnit.Value Mod 32
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 64
                        Remainder = OriginalUnit.Value Mod 64
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 256
                        Remainder = OriginalUnit.Value Mod 256
                End Select
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Fluid ounces multiply downward, using 6 tsp and 2 tbsp per fl oz.
                        ConvertedUnit.Value = OriginalUnit.Value * 576
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gi"
                        ' There are 4 fl oz per gi, for example 9 fl oz gives "2 gi 1 fl oz".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                    Case "c"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 32
                        Remainder = OriginalUnit.Value Mod 32
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 128
                        Remainder = OriginalUnit.Value Mod 128
                End Select
            Case "gi"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Gills multiply downward, using 4 fl oz and 24 tsp per gi.
                        ConvertedUnit.Value = OriginalUnit.Value * 2304
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ' There are 2 gi per cup, and the rows below continue with 4 per pt, 8 per
                        ' qt and 32 per gal.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "pt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 32
                        Remainder = OriginalUnit.Value Mod 32
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Cups multiply downward, using 48 tsp, 16 tbsp, 8 fl oz and 2 gi per cup.
                        ConvertedUnit.Value = OriginalUnit.Value * 4608
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pt"
                        ' The divisors are 2 c per pt, 4 per qt and 16 per gal, for example 9 c
                        ' gives "2 qt 1 c".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "qt"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Pints multiply downward, using 96 tsp and 2 c per pint.
                        ConvertedUnit.Value = OriginalUnit.Value * 9216
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ' There are 2 pt per qt and 8 per gal, for example 19 pt gives "2 gal 3
                        ' pt".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "gal"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Quarts multiply downward, using 18432 drops and 4 c per quart.
                        ConvertedUnit.Value = OriginalUnit.Value * 18432
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 3072
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' There are 4 qt per gal, for example 10 qt gives "2 gal 2 qt".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Gallons only convert downward here, for example 2 gal becomes 2 × 73728
                        ' = 147456 drops.
                        ConvertedUnit.Value = OriginalUnit.Value * 73728
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 12288
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 6144
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 256
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Converts dry volume into whole target units from pint counts of qt 2, pk 16 and bu 64. Each
    ''' factor is a ratio of those counts, for example qt to bu is 64 / 2 = 32. The abbreviations
    ''' "pt" and "qt" are shared with the liquid and cooking tables and are routed here only when
    ''' Category is "Dry Volume".
    ''' </summary>
    Private Sub GetDryVolumeConversion()
        Select Case OriginalUnit.Abbreviation
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "qt"
                        ' For example, 70 pt to bu gives 70 \ 64 = 1 with 6 left, so the answer is
                        ' "1 bu 6 pt". The qt and pk rows follow the same pattern.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 2
                        Remainder = OriginalUnit.Value Mod 2
                    Case "pk"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 16
                        Remainder = OriginalUnit.Value Mod 16
                    Case "bu"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 64
                        Remainder = OriginalUnit.Value Mod 64
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pk"
                        ' There are 8 qt per pk, for example 19 qt gives "2 pk 3 qt".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 8
                        Remainder = OriginalUnit.Value Mod 8
                    Case "bu"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 32
                        Remainder = OriginalUnit.Value Mod 32
                End Select
            Case "pk"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "bu"
                        ' There are 4 pk per bu, for example 9 pk gives "2 bu 1 pk".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 4
                        Remainder = OriginalUnit.Value Mod 4
                End Select
            Case "bu"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ' Bushels only convert downward, so this group multiplies and records no
                        ' remainder.
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Converts lengths into whole target units from inch counts of ft 12, yd 36, rd 198 and mi
    ''' 63360. A rod is 16.5 ft or 5.5 yd, which are not whole numbers, so those two cases use Int
    ''' of an ordinary division and a non-integer Mod instead of the \ operator.
    ''' </summary>
    Private Sub GetLinearConversion()
        Select Case OriginalUnit.Abbreviation
            Case "in"
                Select Case ConvertedUnit.Abbreviation
                    Case "ft"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 12
                        Remainder = OriginalUnit.Value Mod 12
                    Case "yd"
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 36
                        Remainder = OriginalUnit.Value Mod 36
                    Case "rd"
                        ' There are 198 in per rd, for example 400 in gives 400 \ 198 = 2 with 400
                        ' Mod 198 = 4, so the answer is "2 rd 4 in".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 198
                        Remainder = OriginalUnit.Value Mod 198
                    Case "mi"
                        ' There are 63360 in per mile, so most inputs show a zero quotient with
                        ' the whole input as the remainder.
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 63360
                        Remainder = OriginalUnit.Value Mod 63360
                End Select
            Case "ft"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "yd"
                        ' There are 3 ft per yd, for example 10 ft gives "3 yd 1 ft".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 3
                        Remainder = OriginalUnit.Value Mod 3
                    Case "rd"
                        ' The \ operator cannot divide by 16.5, so Int truncates the ordinary
                        ' quotient downward instead. For example, 40 ft / 16.5 = 2.42…, which
                        ' gives 2 rd, and 40 Mod 16.5 = 7, so the answer is "2 rd 7 ft".
                        ConvertedUnit.Value = Int(OriginalUnit.Value / 16.5)
                        Remainder = OriginalUnit.Value Mod 16.5
                    Case "mi"
                        ' There are 5280 ft per mi, for example 6000 ft gives "1 mi 720 ft".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 5280
                        Remainder = OriginalUnit.Value Mod 5280
                End Select
            Case "yd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 36
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "rd"
                        ' There are 5.5 yd per rd, for example 12 yd / 5.5 = 2.18…, which gives 2
                        ' rd, and 12 Mod 5.5 = 1, so the answer is "2 rd 1 yd".
                        ConvertedUnit.Value = Int(OriginalUnit.Value / 5.5)
                        Remainder = OriginalUnit.Value Mod 5.5
                    Case "mi"
                        ' There are 1760 yd per mi, for example 2000 yd gives "1 mi 240 yd".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 1760
                        Remainder = OriginalUnit.Value Mod 1760
                End Select
            Case "rd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 198
                    Case "ft"
                        ' Multiplying by 16.5 can give a fraction, for example 3 rd becomes 49.5
                        ' ft. It is shown as-is even on the whole-unit path, because nothing here
                        ' rounds it.
                        ConvertedUnit.Value = OriginalUnit.Value * 16.5
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 5.5
                    Case "mi"
                        ' There are 320 rd per mi, for example 700 rd gives "2 mi 60 rd".
                        ConvertedUnit.Value = CLng(OriginalUnit.Value) \ 320
                        Remainder = OriginalUnit.Value Mod 320
                End Select
            Case "mi"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ' Miles only convert downward, so this group multiplies and records no
                        ' remainder.
                        ConvertedUnit.Value = OriginalUnit.Value * 63360
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 5280
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 1760
                    Case "rd"
                        ConvertedUnit.Value = OriginalUnit.Value * 320
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Converts weight as a plain fraction with the same factors as the whole-unit routine. It
    ''' never touches Remainder, so no remainder suffix appears. CalculateSolution rounds the result
    ''' to four places afterward. For example, 24 oz to lb gives 1.5.
    ''' </summary>
    Private Sub GetWeightConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "lb"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "t"
                        ' For example, 1 oz to t is 0.00003125, which rounds to 0 at four places,
                        ' so very small inputs can show as zero tons.
                        ConvertedUnit.Value = OriginalUnit.Value / 32000
                End Select
            Case "lb"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "t"
                        ' For example, 500 lb to t gives 0.25.
                        ConvertedUnit.Value = OriginalUnit.Value / 2000
                End Select
            Case "t"
                Select Case ConvertedUnit.Abbreviation
                    Case "oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32000
                    Case "lb"
                        ConvertedUnit.Value = OriginalUnit.Value * 2000
                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Converts liquid volume as a fraction, with the same fluid-ounce factors as the whole-unit
    ''' routine and no remainder. Four-place rounding happens in CalculateSolution.
    ''' </summary>
    Private Sub GetLiquidVolumeConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "c"
                        ' For example, 12 fl oz to c gives 1.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ' For example, 100 fl oz to gal gives 0.78125, which the away-from-zero
                        ' midpoint rule turns into 0.7813.
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "gal"
                        ' For example, 6 c to gal gives 0.375.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gal"
                        ' For example, 3 pt to gal gives 0.375.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' For example, 5 qt to gal gives 1.25.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "fl oz"
                        ' Gallons scale down exactly, so the rounding step leaves whole and short
                        ' decimal inputs unchanged.
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Converts cooking measures as a fraction, using the same drop-based scale as the whole-unit
    ''' cooking routine and never setting Remainder. Results with repeating decimals are cut to four
    ''' places by the rounding in CalculateSolution.
    ''' </summary>
    Private Sub GetCookingConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "drop"
                Select Case ConvertedUnit.Abbreviation
                    Case "pinch"
                        ' For example, 1 drop to pinch gives 1/6 = 0.1666…, which is stored as
                        ' 0.1667.
                        ConvertedUnit.Value = OriginalUnit.Value / 6
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value / 12
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 288
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 576
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 2304
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 4608
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 9216
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 18432
                    Case "gal"
                        ' 1 drop to gal is about 0.0000136, which rounds to 0, so small drop
                        ' counts show "0 gal".
                        ConvertedUnit.Value = OriginalUnit.Value / 73728
                End Select
            Case "pinch"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "tsp"
                        ' For example, 8 pinches to tsp gives 0.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 384
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 1536
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 3072
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 12288
                End Select
            Case "ds"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "tsp"
                        ' For example, 4 ds to tsp gives 0.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value / 24
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 192
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 384
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 1536
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 6144
                End Select
            Case "tsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "tbsp"
                        ' For example, 1 tsp to tbsp gives 0.3333 after rounding, and 3 tsp gives
                        ' exactly 1.
                        ConvertedUnit.Value = OriginalUnit.Value / 3
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 6
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 24
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value / 48
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 96
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 192
                    Case "gal"
                        ' For example, 1 tsp to gal is 1/768 = 0.0013020…, which is stored as
                        ' 0.0013.
                        ConvertedUnit.Value = OriginalUnit.Value / 768
                End Select
            Case "tbsp"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 288
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "c"
                        ' For example, 6 tbsp to c gives 0.375.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 64
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 256
                End Select
            Case "fl oz"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 576
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 6
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "c"
                        ' For example, 12 fl oz to c gives 1.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 128
                End Select
            Case "gi"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 2304
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 24
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ' For example, 3 gi to c gives 1.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "gal"
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                End Select
            Case "c"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 4608
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 384
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 48
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                    Case "gal"
                        ' For example, 4 c to gal gives 0.25.
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                End Select
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 9216
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 96
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "gal"
                        ' For example, 4 pt to gal gives 0.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ConvertedUnit.Value = OriginalUnit.Value * 18432
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 3072
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 1536
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 192
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "gal"
                        ' For example, 6 qt to gal gives 1.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "gal"
                Select Case ConvertedUnit.Abbreviation
                    Case "drop"
                        ' Gallons only convert downward, so each case multiplies and needs no
                        ' rounding for whole inputs.
                        ConvertedUnit.Value = OriginalUnit.Value * 73728
                    Case "pinch"
                        ConvertedUnit.Value = OriginalUnit.Value * 12288
                    Case "ds"
                        ConvertedUnit.Value = OriginalUnit.Value * 6144
                    Case "tsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 768
                    Case "tbsp"
                        ConvertedUnit.Value = OriginalUnit.Value * 256
                    Case "fl oz"
                        ConvertedUnit.Value = OriginalUnit.Value * 128
                    Case "gi"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "c"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Converts dry volume as a fraction, with the same pint-based factors as the whole-unit dry
    ''' routine and no remainder. Rounding happens in CalculateSolution.
    ''' </summary>
    Private Sub GetDryVolumeConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "pt"
                Select Case ConvertedUnit.Abbreviation
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value / 2
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value / 16
                    Case "bu"
                        ' For example, 10 pt to bu gives 0.15625, which the away-from-zero
                        ' midpoint rule turns into 0.1563.
                        ConvertedUnit.Value = OriginalUnit.Value / 64
                End Select
            Case "qt"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 2
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value / 8
                    Case "bu"
                        ' For example, 8 qt to bu gives 0.25.
                        ConvertedUnit.Value = OriginalUnit.Value / 32
                End Select
            Case "pk"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ConvertedUnit.Value = OriginalUnit.Value * 16
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 8
                    Case "bu"
                        ' For example, 6 pk to bu gives 1.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 4
                End Select
            Case "bu"
                Select Case ConvertedUnit.Abbreviation
                    Case "pt"
                        ' Bushels only convert downward, so this group multiplies.
                        ConvertedUnit.Value = OriginalUnit.Value * 64
                    Case "qt"
                        ConvertedUnit.Value = OriginalUnit.Value * 32
                    Case "pk"
                        ConvertedUnit.Value = OriginalUnit.Value * 4
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Converts length as a fraction, with the same inch-based factors as the whole-unit linear
    ''' routine. Rod factors of 16.5 and 5.5 are plain divisors here, so this routine needs no Int
    ''' step. Remainder is not set, and CalculateSolution rounds to four places.
    ''' </summary>
    Private Sub GetLinearConversionWithDecimals()
        Select Case OriginalUnit.Abbreviation
            Case "in"
                Select Case ConvertedUnit.Abbreviation
                    Case "ft"
                        ' For example, 18 in to ft gives 1.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 12
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value / 36
                    Case "rd"
                        ' For example, 1 in to rd is 1/198 = 0.00505…, which is stored as 0.0051.
                        ConvertedUnit.Value = OriginalUnit.Value / 198
                    Case "mi"
                        ConvertedUnit.Value = OriginalUnit.Value / 63360
                End Select
            Case "ft"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 12
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value / 3
                    Case "rd"
                        ' For example, 33 ft to rd gives exactly 2, and 18 ft gives 1.0909…, which
                        ' is stored as 1.0909.
                        ConvertedUnit.Value = OriginalUnit.Value / 16.5
                    Case "mi"
                        ConvertedUnit.Value = OriginalUnit.Value / 5280
                End Select
            Case "yd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 36
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 3
                    Case "rd"
                        ' For example, 11 yd to rd gives exactly 2.
                        ConvertedUnit.Value = OriginalUnit.Value / 5.5
                    Case "mi"
                        ConvertedUnit.Value = OriginalUnit.Value / 1760
                End Select
            Case "rd"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ConvertedUnit.Value = OriginalUnit.Value * 198
                    Case "ft"
                        ' For example, 3 rd gives 49.5 ft, the same result as the whole-unit path.
                        ConvertedUnit.Value = OriginalUnit.Value * 16.5
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 5.5
                    Case "mi"
                        ' For example, 160 rd to mi gives 0.5.
                        ConvertedUnit.Value = OriginalUnit.Value / 320
                End Select
            Case "mi"
                Select Case ConvertedUnit.Abbreviation
                    Case "in"
                        ' Miles only convert downward, so each case multiplies.
                        ConvertedUnit.Value = OriginalUnit.Value * 63360
                    Case "ft"
                        ConvertedUnit.Value = OriginalUnit.Value * 5280
                    Case "yd"
                        ConvertedUnit.Value = OriginalUnit.Value * 1760
                    Case "rd"
                        ConvertedUnit.Value = OriginalUnit.Value * 320
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Writes a valueSet element that wraps the original unit followed by the converted unit, and
    ''' returns the writer so calls can be chained. Only the two units are written; RemainderOptions
    ''' and the formatted strings are not. A Nothing writer writes nothing and is returned as
    ''' Nothing.
    ''' </summary>
    Public Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Each unit writes its own child content and hands back the writer, which is
            ' reassigned here so the next call continues on the writer it returned.
            writer = OriginalUnit.WriteXml(writer)
            writer = ConvertedUnit.WriteXml(writer)
            ' This closes the valueSet element opened above. Every start must have a matching end,
            ' or the document the writer produces is left unbalanced.
            writer.WriteEndElement()   '<valueSet>
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads back what WriteXml produced, in the same order: the original unit first and the
    ''' converted unit second. Swapping the reads or the writes would load the units into the wrong
    ''' properties. A Nothing iterator leaves both units as they are.
    ''' </summary>
    Public Sub ReadXml(iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            'Begin on valueSet Element
            'Move to first valueSet child element
            iterator.MoveNext()
            ' The first MoveNext has already advanced the iterator onto the node that holds the
            ' original unit, which OriginalUnit then reads.
            OriginalUnit.ReadXml(iterator)
            ' This advances to the next node so the converted unit is read from the second
            ' position, mirroring the write order.
            iterator.MoveNext()
            ConvertedUnit.ReadXml(iterator)
        End If
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies every field, including Remainder and the two formatted strings. If
    ''' MeasuresUnit is a reference type, the clone shares the same OriginalUnit and ConvertedUnit
    ''' objects as the source, so running CalculateSolution on either copy changes the converted
    ''' value seen by both.
    ''' </summary>
    Function Clone() As Object Implements ICloneable.Clone

        'Creates a shallow copy of the current Object.
        'Return the clone
        Dim ClonedValueSet As USMeasureValueSet = CType(MemberwiseClone(), USMeasureValueSet)

        ' The result is typed Object to satisfy ICloneable, so callers must cast it back to
        ' USMeasureValueSet.
        Return ClonedValueSet

    End Function


End Class
