Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Text
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace MyMath
''' <summary>
''' m_myRandom and the counters below are single module-wide instances, so every caller draws from
''' and advances the same state.
''' </summary>
Module Utilities

  ''' <summary>
  ''' State for the cycling counters further down; each starts at 0.
  ''' </summary>
  Private p As Integer
  Private q As Integer
  Private r As Integer
  Private t As Integer

  ' Provide a single Random object for use throughout
  Private m_myRandom As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))

  Private Pi As Double = Math.PI

  ' Provide Random Integer generator, returns numbers from min up to but not including max
  Public Function GetRandomInteger(ByVal min As Integer, ByVal max As Integer) As Integer
    Return m_myRandom.Next(min, max)
  End Function

  ' Provide Random Integer generator between 0 and the Min value
  Public Function GetRandomInteger(ByVal min As Integer) As Integer
    Return m_myRandom.Next(min)
  End Function

  Public Function GetHorizontalDivisionFormat() As String
    ' Any unlisted setting falls back to the division sign.
    Select Case FormWorkspace.AppSettings.HorizontalDivisionFormat

      Case DivisionFormatEnumeration.Division
        Return My.Resources.SymbolDivision

      Case DivisionFormatEnumeration.Colon
        Return My.Resources.SymbolColon

      Case DivisionFormatEnumeration.Solidus
        Return My.Resources.SymbolSolidus

      Case Else
        Return My.Resources.SymbolDivision
    End Select
  End Function

  ' Gets symbol necessary for multiplication
  Public Function GetMultiplicationFormat(ByVal format As Integer) As String
    Select Case format

      Case 0
        Return "×"
      Case 1
        Return "·"

      Case Else
        Return "×"
    End Select
  End Function

  ' Gets math operand symbols for the current Locale
  Public Sub GetMathSymbols()
    MyGlobalVariables.SubtractionSymbol = Char.ConvertFromUtf32(8722)
    MyGlobalVariables.AdditionSymbol = Char.ConvertFromUtf32(43)
  End Sub

  ' Provide Random Integer with Distribution prioritization
  Public Function GetDistributedRandomInteger(ByVal bottomRange As Integer, ByVal topRange As Integer, ByVal distribution As DistributionEnumeration, ByVal digitRanges As TCollection(Of DigitRange)) As Integer

    ' Balanced picks one digit band with equal chance regardless of its width, then narrows the
    ' range to it. A band bound replaces a range bound only when it lies strictly inside. With
    ' 5..500 and bands 5-9, 10-99 and 100-500, a one-digit value comes up about a third of the
    ' time.
    If distribution = DistributionEnumeration.Balanced Then
      Dim index As Integer = m_myRandom.Next(digitRanges.Count)
      Dim minValue As Integer = CInt(digitRanges.Item(index).Min)
      If minValue > bottomRange And minValue < topRange Then bottomRange = minValue
      Dim maxValue As Integer = CInt(digitRanges.Item(index).Max)
      If maxValue < topRange And maxValue > bottomRange Then topRange = maxValue
    End If

    ' topRange + 1 makes the upper bound inclusive, since Next excludes its maximum.
    Return m_myRandom.Next(bottomRange, topRange + 1)
  End Function

  Public Function GetNonFractionalRootValue(ByVal bottomRange As Integer, ByVal topRange As Integer, ByVal distribution As DistributionEnumeration, ByVal digitRanges As TCollection(Of DigitRange), ByVal root As Integer) As Integer

    If distribution = DistributionEnumeration.Balanced Then
      Dim index As Integer = m_myRandom.Next(digitRanges.Count)
      Dim minValue As Integer = CInt(digitRanges.Item(index).Min)
      If minValue > bottomRange And minValue < topRange Then bottomRange = minValue
      Dim maxValue As Integer = CInt(digitRanges.Item(index).Max)
      If maxValue < topRange And maxValue > bottomRange Then topRange = maxValue
    End If

    ' Takes the root of both bounds, draws a whole root between them and raises it back, so the
    ' result is always a perfect power. CInt rounds to nearest, so a root whose power falls outside
    ' the range is moved one step inward: 10..99 with root 2 gives roots 4..9 and results 16 to 81.
    Dim bottomDouble As Integer = CInt((bottomRange ^ (1 / root)))
    Dim topDouble As Integer = CInt((topRange ^ (1 / root)))
    If bottomDouble ^ root < bottomRange Then bottomDouble += 1
    If topDouble ^ root > topRange Then topDouble -= 1
    Dim mySquare As Integer = GetRandomInteger(bottomDouble, topDouble + 1)
    Return CInt((mySquare ^ root))

  End Function

  ' Check if number is even
  Public Function IsEven(ByVal number As Integer) As Boolean
    Return (number Mod 2 = 0)
  End Function

  ' Check if number is even by checking last digit
  Public Function IsEven(ByVal number As Decimal) As Boolean
    Dim value As String = number.ToString(CultureInfo.InvariantCulture)
    ' Tests the last written digit, so the scale matters: 3.10D counts as even and 3.1D as odd.
    Dim digit As String = value.Substring(value.Length - 1)
    Return (CInt(digit) Mod 2 = 0)
  End Function

  ' Provide Random Integer generator
  Public Function GetRandomLong(ByVal bottomRange As Long, ByVal topRange As Long, ByVal distribution As DistributionEnumeration, ByVal digitRanges As TCollection(Of DigitRange)) As Long

    If distribution = DistributionEnumeration.Balanced Then
      ' Unlike GetDistributedRandomInteger, this skips narrowing when no bands are given.
      If digitRanges.Count > 0 Then
        Dim index As Integer = m_myRandom.Next(digitRanges.Count)
        Dim minValue As Long = digitRanges.Item(index).Min
        If minValue > bottomRange And minValue < topRange Then bottomRange = minValue
        Dim maxValue As Long = digitRanges.Item(index).Max
        If maxValue < topRange And maxValue > bottomRange Then topRange = maxValue
      End If
    End If
    ' CLng rounds to nearest, so topRange itself can be returned and each end value is about half
    ' as likely as the values between. For 0..10, 0 and 10 each come up about 5% of the time
    ' against 10% for the rest.
    Return CLng((topRange - bottomRange) * m_myRandom.NextDouble() + bottomRange)
  End Function

  ' Provide Random Integer generator with prioritization
  Public Function SetRanges(ByVal min As Long, ByVal max As Long) As TCollection(Of DigitRange)
    ' Splits min..max into one band per digit count, each clipped to min and max, e.g. 5..350
    ' gives 5-9, 10-99 and 100-350. Negative digit counts from GetDigits produce negative bands,
    ' so -45..30 gives -45 to -10, -9 to -1, 0 to 9 and 10 to 30. j = 0 never produces a band.
    Dim myReturn As New TCollection(Of DigitRange)

    Dim maxDigits As Integer = GetDigits(max)
    Dim minDigits As Integer = GetDigits(min)

    Dim j As Integer
    For i As Integer = minDigits To maxDigits
      j = i
      Select Case True
        Case j > 0
          Dim goodRange As New DigitRange
          goodRange.Min = CLng(10 ^ (j - 1))
          ' Use intMin value of range is incorrect
          If goodRange.Min < min Then goodRange.Min = min
          goodRange.Max = CLng(10 ^ j) - 1
          'Use intMax value of range is incorrect
          If goodRange.Max > max Then goodRange.Max = max

          ' Ensure intMax does not exceed Max because If range is 40:45 to 950 a range of 1000 to 9999 is constructed
          If j = 1 Then If min <= 0 Then goodRange.Min = 0
          ' When min is at or below 0, the one-digit band is widened down to 0, which no other
          ' band covers.
          myReturn.Add(goodRange)

        Case j < 0
          Dim goodRange As New DigitRange
          ' ChangePositiveToNegative flips any sign, so k is the positive digit count, e.g. 2 for
          ' j = -2, giving the band -99 to -10.
          Dim k As Integer = ChangePositiveToNegative(j)
          goodRange.Min = CLng(10 ^ k) - 1
          goodRange.Min = ChangePositiveToNegative(goodRange.Min)
          ' Use intMin value of range is incorrect
          If goodRange.Min < min Then goodRange.Min = min
          goodRange.Max = CLng(10 ^ (k - 1))
          goodRange.Max = ChangePositiveToNegative(goodRange.Max)
          'Use intMax value of range is incorrect
          If goodRange.Max > max Then goodRange.Max = max

          myReturn.Add(goodRange)

        Case j = 0
          ' No Action
      End Select
    Next
    Return myReturn
  End Function

  ' Gets factors of whole number
  Public Function GetFactors(ByVal number As Integer, ByVal includeOneAndOriginal As Boolean) As String
    Dim factors As New StringBuilder
    Dim myReturn As String
    ' Returns the divisors as a comma list, e.g. 12 gives 1, 2, 3, 4, 6, 12, or 2, 3, 4, 6 without
    ' one and the number. When nothing qualifies, including zero and negatives, the literal "None"
    ' is returned.
    If includeOneAndOriginal Then

      For x As Integer = 1 To number
        If number Mod x = 0 Then
          factors.Append(", " & CStr(x))
        End If
      Next
    Else
      For x As Integer = 2 To number - 1
        If number Mod x = 0 Then
          factors.Append(", " & CStr(x))
        End If
      Next
    End If
    myReturn = factors.ToString
    ' Drops the leading ", " added before the first factor.
    If factors.Length > 1 Then myReturn = myReturn.Substring(2)
    If myReturn = String.Empty Then myReturn = "None"
    Return myReturn
  End Function

  ' Gets random factor of whole number
  Public Function GetRandomFactor(ByVal number As Integer) As Integer
    ' Picks any divisor, including 1 and the number itself, and gives it the input's sign: -12 can
    ' give -1, -2, -3, -4, -6 or -12.
    Dim thisList As New List(Of Integer)
    Dim result As Integer

    Dim negative As Boolean
    If IsNegative(number) Then
      negative = True
      number = ChangeNegativeToPositive(number)
    End If

    For x As Integer = 1 To number
      If number Mod x = 0 Then
        thisList.Add(x)
      End If
    Next
    ' Next(0) returns 0, so an empty list (number 0) does not throw and the result stays 0.
    Dim idx As Integer = m_myRandom.Next(thisList.Count)
    If thisList.Count > 0 Then
      result = thisList(idx)
    End If
    If negative Then result = ChangePositiveToNegative(result)
    Return result
  End Function

  ' Gets factors of whole number
  Public Function GetFactors(ByVal number As Integer) As List(Of Integer)
    ' Factors other than 1 and the number; the list is empty for primes and anything below 4.
    Dim thisList As New List(Of Integer)
    For i As Integer = 2 To number - 1
      If number Mod i = 0 Then
        thisList.Add(i)
      End If
    Next
    Return thisList
  End Function

  ' Gets Greatest Common Divisor and also is used by LCM
  Public Function GreatestCommonDivisor(ByVal n1 As Long, ByVal n2 As Long) As Long
    Dim i As Long, GCD As Long, MinValue As Long
    ' Counts down from the smaller input, so it takes up to that many steps; 12 and 18 stop at 6.
    ' A zero or negative smaller input skips the loop and returns 0.
    If n1 < n2 Then MinValue = n1 Else MinValue = n2
    For i = MinValue To 1 Step -1
      If (n1 Mod i = 0) And (n2 Mod i = 0) Then
        GCD = i
        Exit For
      End If
    Next i
    Return GCD
  End Function

  ' Prime Factorization
  Public Function PrimeFactors(ByVal lngNumber As Long) As Long()
    ' Returns the prime factors in ascending order with repeats, e.g. 60 gives 2, 2, 3, 5. Inputs
    ' below 2 come back as a one-element array holding the input itself, so the result is never
    ' Nothing.
    Dim LngFactor As Long
    Dim LngOccurrences As Integer
    Dim LngPowerResult As Long
    Dim LngPowerOf As Long
    Dim LngLowerBound As Long
    Dim LngToFactor As Long = lngNumber
    Dim RArray() As Long = Nothing
    Dim RCnt As Integer  'array counter
    'number less than 2 will have no factors
    If LngToFactor < 2 Then
      ReDim Preserve RArray(RCnt)
      RArray(RCnt) = LngToFactor
      RCnt += 1
      Return RArray
    End If
    'check the base prime number 2
    If LngToFactor > 2 Then
      LngFactor = 2
      LngOccurrences = 0
      While LngToFactor Mod LngFactor = 0
        ' / yields a Double that is assigned back to the Long; the Mod test beforehand makes the
        ' quotient whole.
        LngToFactor /= LngFactor
        LngOccurrences += 1
      End While
      If LngOccurrences > 0 Then
        For LngLowerBound = 0 to LngOccurrences - 1
          ReDim Preserve RArray(RCnt)
          RArray(RCnt) = LngFactor
          RCnt += 1
        Next LngLowerBound
      End If
    End If
    ' Now check every odd number although, Number will eventually
    ' reach Sqrt(OriginalNumber), given the way this is coded,
    ' Number and Factor will cross and cause infinite loop
    LngFactor = 3
    ' Stops once the trial factor passes half of the remaining cofactor. Every smaller factor has
    ' already been divided out, so a leftover above 1 is prime. For 60, the 2s leave 15, dividing
    ' by 3 leaves 5, then 5 × 2 > 5 ends the loop and 5 is appended below.
    Do Until LngFactor * 2 > LngToFactor
      LngOccurrences = 0
      Do Until Not (LngToFactor Mod LngFactor = 0)
        LngToFactor /= LngFactor
        LngOccurrences += 1
      Loop
      If LngOccurrences > 0 Then
        For LngLowerBound = 0 to LngOccurrences - 1
          ReDim Preserve RArray(RCnt)
          RArray(RCnt) = LngFactor
          RCnt += 1
        Next LngLowerBound
      End If
      LngFactor += 2      'move to the next odd number
    Loop

    ' If we end up with one left over then the Original Number is Prime
    If LngToFactor > 1 Then
      ReDim Preserve RArray(RCnt)
      RArray(RCnt) = LngToFactor
    End If

    Return RArray
  End Function

  ' Check if an integer is a prime number
  Public Function IsNumberPrime(ByVal lngNumber As Long) As Boolean

    Dim i As Long
    ' Works on the absolute value, so -7 counts as prime. Math.Abs throws OverflowException for
    ' Long.MinValue.
    Dim Number As Long = Math.Abs(lngNumber)

    'determine the first two
    Select Case Number
      Case 0, 1
        'neither 1 not 0 are considered prime
        Return False
      Case 2
        ' 2 is the first prime number
        Return True
    End Select

    ' all evens are not prime (except 2)
    If Number Mod 2 = 0 Then return false

    ' Number has not failed the above tests so it could be prime
    Dim TestEven As Boolean = True
    'use the original value in the test to find time saving 
    'we know that every number in the TestEven loop already failed the original test above so they 
    ' cannot divide to exactly into the value we also know that.
    ' that if a number divided does not result in fraction that divisor could not divide Into the number 
    ' either so by taking Number \ 2 we can check any prime number that can divide it exactly
    ' we will start with 3 since we already know that the value is Odd
    For i = 3 To Int(Number / 2) Step 2
      ' Trial division by odd numbers up to half the value. For 3 and 5 the loop does not run.
      If Number Mod i = 0 Then
        TestEven = False
        Exit For
      End If
    Next i

    ' handle the result of testing the value
    Return TestEven
  End Function

  ' Gets multiples of whole number
  Public Function GetMultiples(ByVal value As Integer, ByVal numberOfMultiples As Integer) As String
    Dim multiples As New StringBuilder

    ' Lists value × 1 to value × numberOfMultiples in the current culture: 7 and 4 give 7, 14, 21,
    ' 28.
    For x As Integer = 1 To numberOfMultiples

      If x = 1 Then
        multiples.Append(NumberToCurrentCultureFormat(value * x))
      Else
        multiples.Append(", " & NumberToCurrentCultureFormat(value * x))
      End If
    Next
    Return multiples.ToString
  End Function

  ' Gets random multiple of numeric value
  Public Function GetRandomMultiple(ByVal value As Integer, ByVal maxValue As Integer) As Integer
    Dim thisList As New List(Of Integer)
    Dim result As Integer

    Dim negative As Boolean
    If IsNegative(value) Then
      negative = True
      value = ChangeNegativeToPositive(value)
    End If

    ' Collects value, 2 × value and so on up to maxValue from the absolute value, then restores
    ' the sign. If value alone exceeds maxValue, the list stays empty and result still holds that
    ' first product, so value itself is returned.
    Dim x As Integer = 1
    Do
      result = value * x
      If result <= maxValue Then
        thisList.Add(result)
        x += 1
        If value = 0 Then Exit Do
      Else
        Exit Do
      End If
    Loop

    Dim idx As Integer = m_myRandom.Next(thisList.Count)
    If thisList.Count > 0 Then
      result = thisList(idx)
    End If
    If negative Then result = ChangePositiveToNegative(result)
    Return result
  End Function

  ' Takes an integer value represented as a string in an unknown cultureinfo and converts to a string ready to present to a database.
  ' Uses the invariant culture (En-us) as a common base to ensure that the database is always presented with numbers in the same format.
  Public Function IntegerStringToInvariantInteger(ByVal value As String) As Integer

    ' NumberStyles.Any accepts invariant grouping, a sign and surrounding spaces, so "1,234"
    ' parses directly. Anything else is reduced to its numeric characters, so "12 345" becomes
    ' 12345 and a sign is lost. Input with no digits, or a result too large for Integer, gives 1.
    Dim returnValue As Integer
    ' Try a direct conversion to decimal with the InvariantCulture format
    If Not Integer.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, returnValue) Then

      ' OK, decimal separator is not En-us standard so substitute a known string before trying again.
      Dim cleanedString As String = StripNonNumericCharacters(value)
      If Not Integer.TryParse(cleanedString, NumberStyles.Any, CultureInfo.InvariantCulture, returnValue) Then

        ' OK, so just set value to the default: 1
        returnValue = 1
      End If
    End If
    Return returnValue
  End Function

  ' Takes a decimal value represented as a string in an unknown cultureinfo and converts to a string ready to present to a database.
  ' Uses the invariant culture (En-us) as a common base to ensure that the database is always presented with numbers in the same format.
  Public Function DecimalStringToInvariantDecimal(ByVal value As String) As Decimal

    ' The first parse allows only a sign and a '.' point, so grouped input fails it. A single
    ' comma is then read as the decimal point, so "1,5" gives 1.5. Input with several commas, or
    ' otherwise unparsable input, gives 1.
    Dim returnValue As Decimal
    ' Try a direct conversion to decimal with the InvariantCulture format
    If Not Decimal.TryParse(value, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, returnValue) Then

      ' OK, decimal symbol is not En-us standard so substitute a known string before trying again.
      Dim cleanedString As String = EnsureInvariantDecimalString(value)
      If Not Decimal.TryParse(cleanedString, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, returnValue) Then

        ' OK, so just set value to the default: 1
        returnValue = 1
      End If
    End If
    Return returnValue
  End Function

  ' Removes grouping symbols which are not understood by the Invariantculture, also removes other text such as signs or currency symbols or language identifiers, leaving only numbers.
  Private Function StripNonNumericCharacters(ByVal value As String) As String
    Dim cleanedString As String = String.Empty
    For i As Integer = 0 To (value.Length - 1)
      ' Char.IsNumber matches any Unicode numeric character, not only 0-9.
      If Char.IsNumber(value, i) Then
        cleanedString += value.Substring(i, 1)
      End If
    Next
    ' Input without numeric characters becomes "1", matching the callers' default.
    If cleanedString.Length < 1 Then cleanedString = "1"
    Return cleanedString
  End Function

  ' Gets the Current cultureinfo decimal separator
  Public Function GetCurrentDecimalSeparator() As Char
    ' CChar keeps only the first character of the separator string.
    Return CChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
  End Function

  ' Gets the Current cultureinfo currency symbol
  Public Function GetCurrentCurrencySymbol() As Char
    ' CChar keeps only the first character of a multi-character currency symbol.
    Return CChar(CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol)
  End Function

  ' Gets the Current cultureinfo currency group separator
  Public Function GetCurrentCurrencyGroupSeparator() As Char
    Return CChar(CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator)
  End Function

  ' Gets the Current cultureinfo number group separator
  Public Function GetCurrentNumberGroupSeparator() As Char
    Return CChar(CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)
  End Function

  ' Ensure current cultureinfo decimal separator is always in Invariantculture format
  Public Function EnsureInvariantDecimalString(ByVal value As String) As String
    ' Need to be careful here, it is possible that grouping has also been applied to the comma 
    ' but this is most unlikely in real life, most common grouping is to right of decimal 
    ' which does not affect the comma and also for there to be no fractional part, however possible, more
    ' likely is that that there is a fractional part in which case to return the last comma will exist
    If value.Contains(",") Then
      ' More than one comma is taken as grouping and left alone; exactly one is taken as the
      ' decimal separator. "3,75" becomes "3.75", and "1,234,567" is unchanged.
      If value.LastIndexOf(",", StringComparison.Ordinal) > value.IndexOf(",", StringComparison.Ordinal) Then
        ' Most cases Value is like 1,234,345,345,765 which is definitely a grouping currency/number symbol
        ' Do Nothing

      Else
        ' Assume that comma is cutting off a fractional part and you need a decimal point, 
        value = value.Replace(",", ".")

      End If
    End If
    Return value
  End Function

  ' Round a midpoint value deterministically i.e. away from 0 for values close to zero
  Public Function RoundMidPointAwayFromZero(ByVal number As Decimal, ByVal decimalPlaces As Integer) As Decimal
    'Input e.g. 2.4245
    Dim myReturn As Decimal
    Select Case decimalPlaces
      Case Is > 0
        'Round 1 dp then 2dp Then 3 dp Then 4dp etc
        myReturn = Math.Round(number, decimalPlaces, MidpointRounding.AwayFromZero)
      Case Else
        ' decimalPlaces - decimalPlaces - decimalPlaces is -decimalPlaces, so factor is 1, 10 or
        ' 100 for 0, -1 or -2. The quotient is rounded to one place, so the result is a multiple
        ' of factor / 10: for -1, 1234.56 becomes 123.456, then 123.5, then 1235.
        Dim factor As Decimal = CDec(10 ^ (decimalPlaces - decimalPlaces - decimalPlaces))
        Dim temp As Decimal = number / factor
        myReturn = Math.Round(temp, 1, MidpointRounding.AwayFromZero) * factor
    End Select
    Return myReturn
  End Function

  ' Round a midpoint value deterministically i.e. to even for values close to zero
  Public Function RoundMidPointToEven(ByVal number As Decimal, ByVal decimalPlaces As Integer) As Decimal
    'Input e.g. 2.4245
    Dim myReturn As Decimal
    Select Case decimalPlaces
      Case Is > 0
        'Round 1 dp then 2dp Then 3 dp Then 4dp etc
        myReturn = Math.Round(number, decimalPlaces, MidpointRounding.ToEven)
      Case Else
        ' Same scaling as RoundMidPointAwayFromZero, but with ToEven, so 0 places turns 2.25 into
        ' 2.2 where the other gives 2.3.
        Dim factor As Decimal = CDec(10 ^ (decimalPlaces - decimalPlaces - decimalPlaces))
        Dim temp As Decimal = number / factor
        myReturn = Math.Round(temp, 1, MidpointRounding.ToEven) * factor
    End Select
    Return myReturn
  End Function

  ' Converts Integer to Roman Representation
  Public Function ConvertToRoman(ByVal number As Integer) As String
    Dim myReturn As String
    Dim M, D, C, L, X, V As Long
    Dim rest As Long = number
    ' Greedy split into counts of 1000, 500, 100, 50, 10 and 5 plus a remainder. A count of 4 at a
    ' lower place switches to the subtractive pair, using CM, XC or IX when the matching half-unit
    ' count is 1. 1994 gives M=1, D=1, C=4, L=1, X=4, V=0 and rest 4, hence MCMXCIV. Values from
    ' 4000 repeat M, and 0 gives an empty string. A negative input makes a count negative, and New
    ' String then throws.
    M = rest \ 1000
    rest = rest - (M * 1000)
    D = rest \ 500
    rest = rest - (D * 500)
    C = rest \ 100
    rest = rest - (C * 100)
    L = rest \ 50
    rest = rest - (L * 50)
    X = rest \ 10
    rest = rest - (X * 10)
    V = rest \ 5
    rest = rest - (V * 5)

    myReturn = New String("M"c, CInt(M))
    If C = 4 Then
      If D = 1 Then myReturn = myReturn & "CM" Else myReturn = myReturn & "CD"
    Else
      myReturn = myReturn & New String("D"c, CInt(D)) & New String("C"c, CInt(C))
    End If

    If X = 4 Then
      If L = 1 Then myReturn = myReturn & "XC" Else myReturn = myReturn & "XL"
    Else
      myReturn = myReturn & New String("L"c, CInt(L)) & New String("X"c, CInt(X))
    End If

    If rest = 4 Then
      If V = 1 Then myReturn = myReturn & "IX" Else myReturn = myReturn & "IV"
    Else
      myReturn = myReturn & New String("V"c, CInt(V)) & New String("I"c, CInt(rest))
    End If

    Return myReturn
  End Function

  ' Gets the number of digits in a long value
  Public Function GetDigits(ByVal value As Long) As Integer
    Dim digits As Integer
    ' Returns the character count, negated for negatives so callers can read both sign and width:
    ' 345 gives 3, -45 gives -2, 0 gives 1. It never returns 0.
    If value < 0 Then
      digits = value.ToString(CultureInfo.CurrentCulture).Length - 1
      digits = digits - (digits * 2)
    Else
      digits = value.ToString(CultureInfo.CurrentCulture).Length
    End If
    Return digits
  End Function

  ' Change Positive number to negative
  Public Function ChangePositiveToNegative(ByVal value As Integer) As Integer
    ' value - value - value is -value, so this flips the sign either way: -3 becomes 3.
    value = value - value - value
    Return value
  End Function

  ' Change Positive number to negative
  Public Function ChangePositiveToNegative(ByVal value As Long) As Long
    value = value - value - value
    Return value
  End Function

  ' Change Negative number to positive
  Public Function ChangeNegativeToPositive(ByVal value As Integer) As Integer
    ' Math.Abs throws OverflowException for Integer.MinValue.
    Return Math.Abs(value)
  End Function

  ' Provide counter used to translate random number to decimal place value
  Public Function GetDecimalCounter() As Integer
    ' p cycles 0, 1, ... 98 and starts again. Resetting to 1 on reaching 100 means 99 is never
    ' returned. The state is module-wide, so every caller advances the same sequence.
    p = p + 1
    If p = 100 Then p = 1
    Return p - 1
  End Function

  ' Provide counter used to translate random number to decimal place value
  Public Function GetDecimalCounterToTen() As Integer
    ' q cycles 0 to 8 in the same way.
    q = q + 1
    If q = 10 Then q = 1
    Return q - 1
  End Function

  ' Provide Decimal Value
  Public Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
    ' Scales value down by decimalPlace places, e.g. 1234 with 2 gives 12.34, formatted by this
    ' module's FormatNumber without padding.
    Dim scale As Decimal = CDec(0.1 ^ decimalPlace)
    Dim result As Decimal = value * scale
    Dim myReturn As String = FormatNumber(result, decimalPlace, False)

    Return myReturn
  End Function

  ' Provides public counter to 100
  Public Function GetRandomCounter100() As Integer
    ' r cycles 0 to 98 in the same way.
    r = r + 1
    If r = 100 Then r = 1
    Return r - 1
  End Function

  ' Provides public counter to 200
  Public Function GetRandomCounter200() As Integer
    ' t cycles 0 to 198 in the same way.
    t = t + 1
    If t = 200 Then t = 1
    Return t - 1
  End Function

  ' Check that min is not greater than max.
  Public Function CheckMinValue(ByVal min As Long, ByVal max As Long) As Long
    ' Clamps min down to max; max is never changed.
    If min > max Then min = max
    Return min
  End Function

  ' Adds padding zeros if padding is true
  Public Function FormatNumber(ByVal number As Decimal, ByVal decimalPlaces As Integer, ByVal padding As Boolean) As String
    Try
      Dim myReturn As String = String.Empty
      Dim culture As CultureInfo = CultureInfo.CurrentCulture
      ' With grouping, the value keeps at least its own decimal places, and padding raises that to
      ' decimalPlaces. In en-US, 1234.5 with 3 places gives 1,234.500 with padding and 1,234.5
      ' without. decimalPlaces never shortens the value.
      If FormWorkspace.AppSettings.DigitGrouping Then
        Dim decimalPlacesCount As Integer = GetNumberOfDecimalPlaces(number)
        If padding = False Then
          myReturn = number.ToString("N" & decimalPlacesCount, CultureInfo.CurrentCulture)
        Else
          If decimalPlaces > decimalPlacesCount Then
            myReturn = number.ToString("N" & decimalPlaces, CultureInfo.CurrentCulture)
          Else
            myReturn = number.ToString("N" & decimalPlacesCount, CultureInfo.CurrentCulture)
          End If
        End If
      Else
        If padding = False Then
          myReturn = CStr(number)
        Else
          Dim numberOfDecimalPlaces As Integer = GetNumberOfDecimalPlaces(number)
          Dim padder As String = String.Empty
          ' A whole number needs the separator before the zeros: in en-US, 2 with 2 places gives
          ' 2.00, and 2.5 with 3 places gives 2.500.
          If numberOfDecimalPlaces = 0 AndAlso decimalPlaces > 0 Then padder = CStr(GetCurrentDecimalSeparator())
          For k As Integer = 0 To decimalPlaces - numberOfDecimalPlaces - 1

            padder = padder & "0"
          Next
          myReturn = CStr(number) & padder
        End If
      End If
      Return myReturn
    Catch ex As FormatException
      ' Falls back to the culture's default number of decimals for N.
      Return number.ToString("N", CultureInfo.CurrentCulture)
    End Try
  End Function

  ' Format To Microsoft Currency Format respective of Locale
  Public Function NumberToCurrencyFormat(ByVal value As Decimal) As String
    Dim myReturn As String = String.Empty
    Dim culture As CultureInfo = CultureInfo.CurrentCulture

    ' No currency symbol is added either way. N2 rounds midpoints away from zero and pads to two
    ' places, while Decimal.Round rounds to even and keeps fewer places. So 2.345 gives 2.35 with
    ' grouping and 2.34 without, and 2.5 gives 2.50 against 2.5.
    If FormWorkspace.AppSettings.DigitGrouping Then
      myReturn = value.ToString("N2", CultureInfo.CurrentCulture)
    Else
      myReturn = CStr(Decimal.Round(value, 2))
    End If
    Return myReturn
  End Function

  ' Format To System Currency Format
  Public Function NumberToSystemCurrencyFormat(ByVal value As Decimal) As String
    Dim myReturn As String = String.Empty
    Dim culture As CultureInfo = CultureInfo.CurrentCulture
    If FormWorkspace.AppSettings.DigitGrouping Then

      myReturn = value.ToString("C", CultureInfo.CurrentCulture)
    Else
      Dim groupSymbol As Char = GetCurrentCurrencyGroupSeparator()
      Dim number As String = value.ToString("C", CultureInfo.CurrentCulture)
      myReturn = Regex.Replace(number, Regex.Escape(CStr(groupSymbol)), "")
    End If
    Return myReturn
  End Function

  ' Format To Microsoft Number Format respective of Locale
  Public Function NumberToCurrentCultureFormat(ByVal value As Decimal) As String
    Dim myReturn As String = String.Empty
    Dim culture As CultureInfo = CultureInfo.CurrentCulture
    If FormWorkspace.AppSettings.DigitGrouping Then
      ' Uses the value's own decimal count, so grouping is added without rounding or padding.
      ' Plain N would use the culture default and turn 1234.567 into 1,234.57 in en-US.
      Dim decimalPlaces As Integer = GetNumberOfDecimalPlaces(value)
      Dim format As String = "N" & decimalPlaces

      myReturn = value.ToString(format, CultureInfo.CurrentCulture)
    Else
      myReturn = value.ToString(CultureInfo.CurrentCulture)
    End If

    Return myReturn
  End Function

  ' Format To Microsoft Number Format respective of Locale
  Public Function NumberToCurrentCultureFormat(ByVal value As Integer) As String
    Dim myReturn As String = String.Empty
    Dim culture As CultureInfo = CultureInfo.CurrentCulture
    If FormWorkspace.AppSettings.DigitGrouping Then

      myReturn = value.ToString("N0", CultureInfo.CurrentCulture)

    Else
      myReturn = value.ToString(CultureInfo.CurrentCulture)
    End If
    Return myReturn
  End Function

  ' Checks if value is Negative
  Public Function IsNegative(ByVal value As Integer) As Boolean
    Dim myReturn As Boolean
    If value < 0 Then
      myReturn = True
    End If
    Return myReturn
  End Function

  ' Checks if value is Negative
  Public Function IsNegative(ByVal value As Decimal) As Boolean
    Dim myReturn As Boolean
    If value < 0 Then
      myReturn = True
    End If
    Return myReturn
  End Function

  ' Check for Negative and convert to negative
  Public Function ToNegative(ByVal value As Integer) As Integer
    ' Zero stays 0, and values already negative pass through unchanged.
    If Not IsNegative(value) Then
      value = CInt(value * -1)
    End If
    Return value
  End Function

  ' Check for Negative and convert to negative
  Public Function ToNegative(ByVal value As Decimal) As Decimal
    If Not IsNegative(value) Then
      value = CDec(value * -1)
    End If
    Return value
  End Function

  ' Gets uppercase letter for Number by counting off 1=A,2=B,...25=Y,26=Z then AA, BB etc
  Public Function GetLetterForNumber(ByVal number As Integer) As String
    If number < 1 Then Return "?"
    ' Our input number: 1 to 26 or beyond? I have logic to handle that case...
    Dim alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Dim i As Integer
    Dim j As Integer
    Dim strBuild As New System.Text.StringBuilder
    ' Each full 26 adds one repeat of the same letter: 27 gives AA, 52 gives ZZ, 53 gives AAA.
    While number > 26
      ' Subtract 26 until the int is 1 to 26
      number = number - 26
      j = j + 1
    End While
    For i = 0 To j
      Try
        strBuild.Append(alphabet.Substring(number - 1, 1))
      Catch ex As ArgumentOutOfRangeException
        ' Ignore these
      End Try
    Next
    Return strBuild.ToString
  End Function

  ' Called from Question.Generator to set data-fields
  Public Function AcquireDecimalMultipliers(ByVal decimalPlaces As String, ByVal numberOfMultipliers As Integer) As Decimal()
    ' decimalPlaces is a '|' list of place counts from 0 to 6, each mapped to 10 to the minus that
    ' count; unknown tokens give 1.
    Dim ranges As String() = decimalPlaces.Split(CChar("|"))
    Dim x As Integer = ranges.Length
    Dim index As Integer
    Dim myRandom As New Random

    Dim answers(numberOfMultipliers - 1) As Decimal
    For i As Integer = 0 To answers.Length - 1
      ' Tokens are drawn with equal chance, so repeating a token weights it: "2|2|3" gives 0.01
      ' two times in three.
      index = FormWorkspace.MyRandom.Next(x)
      Select Case ranges(index)

        Case "0"
          answers(i) = 1
        Case "1"
          answers(i) = 0.1D
        Case "2"
          answers(i) = 0.01D
        Case "3"
          answers(i) = 0.001D
        Case "4"
          answers(i) = 0.0001D
        Case "5"
          answers(i) = 0.00001D
        Case "6"
          answers(i) = 0.000001D
        Case Else
          answers(i) = 1

      End Select
    Next
    Return answers
  End Function

  ' Useful if you want to share percentage values with other Generators e.g. PercentDecimal
  Public Function AcquirePercentValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal distribution As DistributionEnumeration) As Integer()
    Dim rangeLo As Integer = rangeLow
    Dim rangeHi As Integer = rangeHigh
    ' answers(100) holds 101 entries, indexes 0 to 100, and all are filled below.
    Dim answers(100) As Integer

    ' After this rangeLo is at most rangeHi, so SetRanges yields at least one band: GetDigits
    ' never returns 0, and the loop always covers a non-zero digit count.
    rangeLo = CheckMinValue(rangeLo, rangeHi)
    Dim ranges As TCollection(Of DigitRange) = SetRanges(rangeLo, rangeHi)

    Dim value As Integer
    For i As Integer = 0 To 100
      value = GetDistributedRandomInteger(rangeLo, rangeHi, distribution, ranges)
      answers(i) = value
    Next
    Return answers
  End Function

  ' Called from Question.Generator to set data-fields
  Public Function GetDecimalPlaces(ByVal range As String, ByVal number As Integer) As Integer()
    If range Is Nothing Then
      Throw New ArgumentNullException("range")
    End If
    Dim x As Integer
    Dim ranges As String() = range.Split(CChar("|"))
    Dim listSize As Integer = ranges.Length
    Dim idx As Integer
    Dim answers(number - 1) As Integer
    For x = 0 To answers.Length - 1
      ' GetRandomInteger excludes its maximum, so idx covers every token; tokens other than "0" to
      ' "6" give 0.
      idx = GetRandomInteger(0, listSize)
      Select Case ranges(idx)

        Case "0"
          answers(x) = 0
        Case "1"
          answers(x) = 1
        Case "2"
          answers(x) = 2
        Case "3"
          answers(x) = 3
        Case "4"
          answers(x) = 4
        Case "5"
          answers(x) = 5
        Case "6"
          answers(x) = 6
        Case Else
          answers(x) = 0

      End Select
    Next
    Return answers
  End Function

  ' Called from Question.Generator to set data-fields
  Public Function GetExponents(ByVal range As String, ByVal number As Integer) As Integer()
    If range Is Nothing Then
      Throw New ArgumentNullException("range")
    End If
    Dim x As Integer
    Dim ranges As String() = range.Split(CChar("|"))
    Dim listSize As Integer = ranges.Length
    Dim idx As Integer
    Dim answers(number - 1) As Integer
    For x = 0 To answers.Length - 1
      idx = GetRandomInteger(0, listSize)
      ' CInt throws InvalidCastException on a non-numeric token, including an empty one left by a
      ' stray '|'.
      answers(x) = CInt(ranges(idx))

    Next
    Return answers
  End Function

  ' Called from Question.Generator to set data-fields
  ' Changes to strings to use underlying string to develop integer values
  ' very import while generating answer to display to user and Strings made computer friendly
  ' Each token of a %RandomMultiples range (e.g. C3|D2|E4) has a letter before its number; the number is
  ' read from the string past the letter.
  Public Function GetRandomMultiplesArray(ByVal range As String, ByVal number As Integer) As Integer()

    If range Is Nothing Then
      Throw New ArgumentNullException("range")
    End If
    ' An empty range gives a one-element array holding 0, not an empty array.
    Dim myReturn(0) As Integer
    If range = String.Empty Then Return myReturn

    ' The values are worked out here from the strings rather than through SF, which is much slower.
    Dim x As Integer
    Dim ranges As String() = range.Split(CChar("|"))
    Dim listSize As Integer = ranges.Length
    Dim idx As Integer
    Dim number1 As Integer
    Dim listString As String = String.Empty
    ' Indexes repeat only after every token has been used, so up to ranges.Length entries come
    ' from distinct tokens.
    Dim indexes As ArrayList = GetRandomIndexArray(ranges.Length, number)

    ReDim myReturn(number - 1)
    For x = 0 To myReturn.Length - 1
      idx = CInt(indexes(x))
      listString = ranges(idx)
      ' Each token carries a one-character prefix before its number, e.g. "C3" gives 3.
      number1 = CInt(listString.Substring(1))
      myReturn(x) = number1
    Next
    Return myReturn

  End Function

  Public Function GetRandomIntegerArray(ByVal range As String, ByVal number As Integer) As Integer()
    If range Is Nothing Then
      Throw New ArgumentNullException("range")
    End If
    ' These values are stored in an array for the variables Vxx and @RVxx. All Vxx are unique, so a Vxx is
    ' the one to use for the correct answer (@RV01 has more than one meaning: a value, or a value of 8).

    Dim myReturn(0) As Integer

    ' As in GetRandomMultiplesArray, an empty range gives a single 0.
    If range = String.Empty Then Return myReturn

    Dim x As Integer
    Dim ranges As String() = range.Split(CChar("|"))
    Dim listSize As Integer = ranges.Length      'remove -1 as generator takes values 1 to 9 rather than 0 to 8 because uneven results from Next(0,9)
    Dim idx As Integer
    Dim indexes As ArrayList = GetRandomIndexArray(ranges.Length, number)

    ReDim myReturn(number - 1)
    For x = 0 To myReturn.Length - 1
      idx = CInt(indexes(x))
      myReturn(x) = CInt(ranges(idx))
    Next

    Return myReturn

  End Function

  ' Returns an ArrayList of values, but used as an indexer - not for in itself!
  Public Function GetRandomIndexArray(ByVal value As Integer, ByVal numberOfValues As Integer) As ArrayList

    ' Builds numberOfValues indexes in 0..value-1 in blocks. Each run of value entries is a fresh
    ' permutation, so an index repeats only after all have been used, e.g. value 3 with 5 entries
    ' might give 2, 0, 1, 1, 2.
    Dim baseArray As New ArrayList
    Dim workArray As New ArrayList
    Dim returnArray As New ArrayList

    If value = 0 Then
      Return returnArray
    End If

    For c As Integer = 0 To value - 1
      baseArray.Add(c)
    Next

    Dim index As Integer
    Dim count As Integer
    Do While count < numberOfValues

      workArray = CType(baseArray.Clone, ArrayList)
      For c As Integer = 0 To workArray.Count - 1

        index = m_myRandom.Next(0, workArray.Count)
        returnArray.Add(workArray(index))
        workArray.RemoveAt(index)
        count += 1
        If count = numberOfValues Then Exit For
      Next
    Loop
    Return returnArray
  End Function

  ' Returns a list of randomly sequenced integers in a set between 0 and value - 1
  Public Function ShuffleListOfIntegers(ByVal value As Integer, ByVal numberOfValues As Integer) As List(Of Integer)

    Dim baseList As New List(Of Integer)
    Dim workList As New List(Of Integer)
    Dim returnList As New List(Of Integer)

    If value = 0 Then
      Return returnList
    End If

    For c As Integer = 0 To value - 1
      baseList.Add(c)
    Next

    Dim index As Integer
    Dim count As Integer
    Do While count < numberOfValues

      ' Same block-wise permutation as GetRandomIndexArray, reusing one work list.
      workList.Clear()
      workList.AddRange(baseList)
      For c As Integer = 0 To workList.Count - 1

        index = m_myRandom.Next(0, workList.Count)
        returnList.Add(workList(index))
        workList.RemoveAt(index)
        count += 1
        If count = numberOfValues Then Exit For
      Next
    Loop
    Return returnList
  End Function

  ' Returns an ArrayList of Integers in ascending order, starting again from 0 when the end is reached
  Public Function GetOrderedIndexArray(ByVal value As Integer, ByVal numberOfValues As Integer) As ArrayList

    Dim baseArray As New ArrayList
    Dim returnArray As New ArrayList

    If value = 0 Then
      Return returnArray
    End If

    For c As Integer = 0 To value - 1
      baseArray.Add(c)
    Next

    Dim index As Integer
    ' Runs numberOfValues times: value 3 with numberOfValues 4 gives 0, 1, 2, 0.
    For c As Integer = 0 To numberOfValues - 1
      returnArray.Add(baseArray(index))

      index += 1
      If index = baseArray.Count Then index = 0
    Next


    Return returnArray
  End Function

  ''' <summary>
  ''' Picks up to returnCount values in a shuffled order while keeping them apart. The first pass
  ''' needs a difference of at least 3 from every value already chosen, the second pass at least 2,
  ''' and the last pass takes values as they come. All passes use the same shuffled order. From 1 to
  ''' 5 asking for 2, a shuffle starting 3, 1 fails the first pass, because nothing is 3 away from
  ''' 3, and the second pass returns 3 and 1.
  ''' </summary>
  Public Function RandomizeIntegerArray(ByVal myIntegerArray As ArrayList, ByVal returnCount As Integer) As ArrayList
    Dim returnArray As New ArrayList
    Dim indexArray As ArrayList = GetRandomIndexArray(myIntegerArray.Count, myIntegerArray.Count)
    Dim index As Integer
    Dim candidate As Integer
    For c As Integer = 0 To indexArray.Count - 1
      index = CInt(indexArray(c))
      candidate = CInt(myIntegerArray(index))
      ' First pass: at least 3 from every value already chosen.
      Dim tooClose As Boolean
      If returnArray.Count > 0 Then
        tooClose = False
        For Each chosen As Integer In returnArray
          If candidate = chosen OrElse candidate + 1 = chosen OrElse candidate + 2 = chosen OrElse candidate - 1 = chosen OrElse candidate - 2 = chosen Then
            ' Too close to a value already chosen
            tooClose = True
            Exit For
          End If
        Next
        If tooClose = False Then
          returnArray.Add(candidate)
        End If
      Else
        returnArray.Add(candidate)
      End If
      If returnArray.Count = returnCount Then Exit For
    Next
    If returnArray.Count < returnCount Then
      returnArray.Clear()
      For c As Integer = 0 To indexArray.Count - 1
        index = CInt(indexArray(c))
        candidate = CInt(myIntegerArray(index))
        ' Second pass: at least 2 from every value already chosen.
        Dim tooClose As Boolean
        If returnArray.Count > 0 Then
          tooClose = False
          For Each chosen As Integer In returnArray
            If candidate = chosen OrElse candidate + 1 = chosen OrElse candidate - 1 = chosen Then
              ' Too close to a value already chosen
              tooClose = True
              Exit For
            End If
          Next
          If tooClose = False Then
            returnArray.Add(candidate)
          End If
        Else
          returnArray.Add(candidate)
        End If
        If returnArray.Count = returnCount Then Exit For
      Next
    End If
    If returnArray.Count < returnCount Then
      returnArray.Clear()
      For c As Integer = 0 To indexArray.Count - 1
        index = CInt(indexArray(c))
        returnArray.Add(myIntegerArray(index))
        If returnArray.Count = returnCount Then Exit For

      Next
    End If
    Return returnArray
  End Function

  ' Shuffles an array of values
  Public Function GetScrambledIntegers(ByVal number As Integer) As TCollection(Of Integer)
    Dim baseValues As New TCollection(Of Integer)
    Dim returnValues As New TCollection(Of Integer)
    Dim index As Integer
    For i As Integer = 0 To number - 1

      baseValues.Add(i)
    Next
    For i As Integer = 0 To number - 1

      ' Draw-and-remove gives a uniform permutation of 0 to number - 1.
      index = m_myRandom.Next(0, baseValues.Count)

      returnValues.Add(baseValues(index))
      baseValues.RemoveAt(index)
    Next
    Return returnValues
  End Function

  ' Returns a List of Integers in a random sequence starting from 0
  Public Function GetScrambledIntegersList(ByVal number As Integer) As List(Of Integer)
    Dim baseValues As New List(Of Integer)
    Dim returnValues As New List(Of Integer)
    Dim index As Integer
    For i As Integer = 0 To number - 1

      baseValues.Add(i)
    Next
    For i As Integer = 0 To number - 1

      index = m_myRandom.Next(0, baseValues.Count)

      returnValues.Add(baseValues(index))
      baseValues.RemoveAt(index)
    Next
    Return returnValues
  End Function

  ' Returns a list of Integers in a randomly selected index sequence but maintaining the original list values
  Public Function RandomizeListOfIntegers(ByVal myList As List(Of Integer)) As List(Of Integer)
    Dim baseValues As New List(Of Integer)
    Dim returnValues As New List(Of Integer)
    Dim index As Integer
    For i As Integer = 0 To myList.Count - 1

      baseValues.Add(myList(i))
    Next
    For i As Integer = 0 To myList.Count - 1

      index = m_myRandom.Next(0, baseValues.Count)

      returnValues.Add(baseValues(index))
      baseValues.RemoveAt(index)
    Next
    Return returnValues
  End Function

  ' Returns a collection of Integers in a randomly selected index sequence but maintaining the original list values
  Public Function RandomizeCollectionOfIntegers(ByVal myList As TCollection(Of Integer)) As TCollection(Of Integer)
    Dim baseValues As New TCollection(Of Integer)
    Dim returnValues As New TCollection(Of Integer)
    Dim index As Integer
    For i As Integer = 0 To myList.Count - 1

      baseValues.Add(myList(i))
    Next
    For i As Integer = 0 To myList.Count - 1

      index = m_myRandom.Next(0, baseValues.Count)

      returnValues.Add(baseValues(index))
      baseValues.RemoveAt(index)
    Next
    Return returnValues
  End Function

  ' Removes all trailing zeros from decimals
  Public Function RemoveTrailingZerosInDecimal(ByVal dec As Decimal) As Decimal
    ' Going through Double drops the scale. The Decimal(Double) constructor keeps at most 15
    ' significant digits, so longer values come back rounded.
    Return New Decimal(Convert.ToDouble(dec))
  End Function

  ' Removes all trailing zeros from decimals
  Public Function RemoveTrailingDecimalZerosInString(ByVal value As String) As String
    Dim myDecimal As Char = GetCurrentDecimalSeparator()
    Dim Returnvalue As String = String.Empty

    ' 12.500 gives 12.5 and 3.000 gives 3. A value without the current separator is returned
    ' unchanged.
    Dim decPosition As Integer = value.LastIndexOf(myDecimal)
    If decPosition = -1 Then Return value   ' No decimal point present so exit

    For i As Integer = value.Length - 1 To decPosition Step -1
      Returnvalue = value
      If Not Returnvalue.LastIndexOf("0", StringComparison.Ordinal) = -1 Then
        Returnvalue = Returnvalue.TrimEnd("0"c)
      End If
    Next

    ' Do not leave trailing zeros and decimal if present
    If Returnvalue.Substring(Returnvalue.Length - 1, 1) = CStr(myDecimal) Then Returnvalue = Returnvalue.TrimEnd(myDecimal)
    Return Returnvalue

  End Function

  ' Gets the number of decimal places for Decimals
  Public Function GetNumberOfDecimalPlaces(ByVal number As Decimal) As Integer
    ' Decimal keeps its scale, so trailing zeros count: 1.50D gives 2 and 1.5D gives 1.
    Dim value As String = number.ToString(CultureInfo.InvariantCulture)
    Dim dPosition As Integer = value.IndexOf(".")
    Dim myNumberOfDecimalPlaces As Integer
    If dPosition = -1 Then
      myNumberOfDecimalPlaces = 0
    Else
      myNumberOfDecimalPlaces = value.Substring(dPosition + 1).Length

    End If
    Return myNumberOfDecimalPlaces
  End Function

  ' Gets the number of decimal places for Doubles
  Public Function GetNumberOfDecimalPlaces(ByVal number As Double) As Integer
    ' Doubles that format with an exponent, such as 1E-05, contain no point and give 0.
    Dim value As String = number.ToString(CultureInfo.InvariantCulture)
    Dim dPosition As Integer = value.IndexOf(".")
    Dim myNumberOfDecimalPlaces As Integer
    If dPosition = -1 Then
      myNumberOfDecimalPlaces = 0
    Else
      myNumberOfDecimalPlaces = value.Substring(dPosition + 1).Length

    End If
    Return myNumberOfDecimalPlaces
  End Function

  ' returns number of digits right of decimal point, deals With text values
  Public Function GetNumberOfDecimalPlaces(ByVal number As String) As Integer
    ' Looks for '.' only, not the culture separator.
    Dim intPosition As Integer = number.LastIndexOf("."c)
    If intPosition = -1 Then
      Return 0
    Else
      Return CInt(number.Length - (intPosition + 1))
    End If
  End Function

  ' Strips trailing zeros either following a decimal separator or not 
  Public Function StripTrailingDecimalZeros(ByVal number As String) As String
    If number Is Nothing Then Throw New ArgumentNullException("number")
    Dim ds As Char = CChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    Dim hasDecimals As Boolean
    If Not number.LastIndexOf(ds) = -1 Then
      hasDecimals = True
    End If

    If hasDecimals = False Then
      Return number
    End If

    ' The separator is left in place, so 3.00 becomes 3 followed by the separator, unlike
    ' RemoveTrailingDecimalZerosInString.
    Do While number.EndsWith("0", StringComparison.Ordinal)
      number = number.Substring(0, number.Length - 1)
    Loop

    Return number

  End Function

  ' Rounds to nearest Highest Value rounding digits to higher value if any number below maximum number of digits
  Public Function RoundToHighestValue(ByVal value As Long) As Long
    ' Keeps the leading digit and zeros the rest, so it truncates toward zero rather than
    ' rounding: 4789 gives 4000, -4789 gives -4000, and a single digit is returned as it is.
    Dim digits As Integer
    Dim negative As Boolean
    If value < 0 Then
      ' Ignore negative numbers except for number of digits
      ' Store negative to Add negative before return
      digits = value.ToString(CultureInfo.CurrentCulture).Length - 2
      negative = True
    Else
      digits = value.ToString(CultureInfo.CurrentCulture).Length - 1
    End If

    Dim leadingDigit As Integer
    If value < 0 Then
      leadingDigit = CInt(value.ToString(CultureInfo.CurrentCulture).Substring(1, 1))
    Else
      leadingDigit = CInt(value.ToString(CultureInfo.CurrentCulture).Substring(0, 1))
    End If

    Dim highest As Long = CLng(10 ^ digits * leadingDigit)
    If negative Then highest = highest * -1
    Return highest
  End Function

  ' Rounds to random Higher Value rounding digits to higher value if any number below maximum number of digits
  Public Function RoundToRandomValue(ByVal value As Long) As Long
    Dim digits As Integer
    Dim negative As Boolean
    If value < 0 Then
      ' Ignore negative numbers except for number of digits
      ' Store negative to Add negative before return
      digits = value.ToString(CultureInfo.CurrentCulture).Length - 1
      negative = True
    Else
      digits = value.ToString(CultureInfo.CurrentCulture).Length
    End If
    ' An integer should not be rounded
    If digits < 1 Then Return value

    ' Choose the number in the upper or lower half ie States 50 the number
    '50**** is upper half 00123456 is lower half

    ' Get a random number between 1and 5 for a one digit number and between
    ' 2 and 5 for a two digits number. this takes into account Lesser digits 
    ' only become lower
    Dim digitRange As Integer = CInt(digits * 0.5)
    Dim lowerDigits As Integer
    ' CInt rounds half to even, so digitRange is 0, 1, 2, 2, 2 and 3 for 1 to 6 digits, and Next
    ' returns its lower bound when the bounds meet. One- and two-digit values therefore come back
    ' unchanged, 3 to 5 digits keep two leading digits, and 6 digits keep two or three, e.g. 45678
    ' becomes 45000.
    If digits = 1 Then
      lowerDigits = m_myRandom.Next(1, digitRange + 1)

    Else
      lowerDigits = m_myRandom.Next(2, digitRange + 1)
    End If

    ' Get digits only
    Dim leadingDigits As Long
    If value < 0 Then
      leadingDigits = CLng(value.ToString(CultureInfo.CurrentCulture).Substring(1, lowerDigits))
    Else
      leadingDigits = CLng(value.ToString(CultureInfo.CurrentCulture).Substring(0, lowerDigits))
    End If
    ' Set all other values to 0
    Dim highest As Long = CLng(10 ^ (digits - lowerDigits) * leadingDigits)
    If negative Then highest = highest * -1
    Return highest
  End Function

  ' Rounds to next Higher whole number
  Public Function RoundToNextWholeNumber(ByVal value As Decimal) As Decimal
    If IsFractional(value) Then
      ' CInt rounds to nearest, so 1 is added only when it rounded down, and the net effect is a
      ' ceiling: 2.3 gives 3, 2.7 gives 3, and -2.7 gives -2. Values outside the Integer range
      ' throw OverflowException.
      Dim temp As Integer = CInt(value)
      If CDec(temp) < value Then temp += 1
      Return CDec(temp)
    Else
      Return value
    End If
  End Function

  ' Check if string uses correct cultureinfo decimal symbol
  Public Function IsDecimalSeparator(ByVal myChar As Char) As Boolean
    Dim myDecimal As Char = GetCurrentDecimalSeparator()
    If myChar = myDecimal Then
      Return True
    Else
      Return False
    End If
  End Function

  ' Check if decimal is a fractional value
  Public Function IsFractional(ByVal value As Decimal) As Boolean
    Dim temp As Integer = CInt(value)
    Dim fraction As Single = CSng(value - temp)
    Return fraction <> 0
  End Function

  ' Check if decimal is a fractional value
  Public Function IsFractional(ByVal value As Single) As Boolean
    Dim temp As Integer = CInt(value)
    Dim fraction As Single = value - temp
    Return fraction <> 0
  End Function

  ' Check if decimal is a fractional value
  Public Function IsFractional(ByVal value As Double) As Boolean
    Dim temp As Long = CLng(value)
    Dim fraction As Double = value - temp
    Return fraction <> 0
  End Function

  ' Check if String Is an Integer
  Public Function IsInteger(ByVal value As String) As Boolean
    Dim returnInt As Integer
    ' Uses the current culture and integer style: a sign and surrounding spaces are allowed, but
    ' grouping such as "1,000" and decimals fail.
    If Integer.TryParse(value, returnInt) = False Then
      Return False
    Else
      Return True
    End If
  End Function

  ' Check if String is a whole number of at least minimum, in digits only: no sign, spaces or grouping.
  Public Function IsWholeNumber(ByVal text As String, ByVal minimum As Integer) As Boolean
    Dim value As Integer
    Return Integer.TryParse(text, NumberStyles.None, CultureInfo.InvariantCulture, value) AndAlso value >= minimum
  End Function

  ' Check if String Is an Integer
  Public Function IsInteger(ByVal value As Char) As Boolean
    Dim returnInt As Integer
    If Integer.TryParse(CStr(value), returnInt) = False Then
      Return False
    Else
      Return True
    End If
  End Function

  ' Remove Decimals Returns a warning if value contains a fraction - disent so just return value as long
  Public Function RemoveDecimals(ByVal number As Decimal) As Long

    Dim mySeparator As Char = GetCurrentDecimalSeparator()
    ' Deletes the separator rather than truncating, so 12.34 gives 1234 and 12 gives 12.
    Dim num As String = CStr(number)
    Dim numS As String = num.Replace(CStr(mySeparator), "")
    Return CLng(numS)
  End Function

  ' Check that min is not greater than max.
  Public Function CheckMinValue(ByVal min As Integer, ByVal max As Integer) As Integer
    If min > max Then min = max
    Return min
  End Function

  ' Check that min is not greater than max.
  Public Function CheckMinValue(ByVal min As Decimal, ByVal max As Decimal) As Decimal
    If min > max Then min = max
    Return min
  End Function

  ' Auxiliary function for Angle Measurement
  Public Function GetAngleBetweenLinesVect(ByVal commonX As Single, ByVal commonY As Single, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single) As Integer
    ' Coincident points give no direction, so 0 is returned before dividing by a zero length.
    If (commonY = Y1 And commonX = X1) Or (commonY = Y2 And commonX = X2) Or (Y1 = Y2 And X1 = X2) Then
      Return 0
    End If
    Dim dX1X As Double = commonX - X1
    Dim dY1Y As Double = commonY - Y1
    Dim dX2X As Double = commonX - X2
    Dim dY2Y As Double = commonY - Y2

    ' Angle at the common point from the dot product, in the range 0 to 180 degrees. Common point
    ' (0,0) with (1,0) and (0,1) gives a cosine of 0 and returns 90.
    Dim dAngle As Double = GetInvCos((dX1X * dX2X + dY1Y * dY2Y) / _
     (Math.Sqrt(dX1X ^ 2 + dY1Y ^ 2) * Math.Sqrt(dX2X ^ 2 + dY2Y ^ 2)))
    dAngle *= 180 / Pi
    Return CInt(dAngle)
  End Function

  ' Auxiliary function for Angle Measurement
  Private Function GetInvCos(ByVal X As Double) As Double
    ' Rounding can push the cosine just past ±1, and those inputs return 0. The exact ends are
    ' handled here because the formula below divides by Sqrt(1 - X²), which is 0 there.
    If X > 1.0# Or X < -1.0# Then
      Return 0
    ElseIf X = 1.0# Then
      Return 0
    ElseIf X = -1.0# Then
      Return Pi
    Else
      ' Arccosine via arctangent: 2 × Atan(1) is π/2, so X = 0 gives π/2.
      Return Math.Atan(-X / Math.Sqrt(-X * X + 1.0#)) + 2.0# * Math.Atan(1.0#)
    End If
  End Function

  ''' <summary>
  ''' Selection sort into a new collection, leaving numbers unchanged. Equal values are all kept,
  ''' since each pass removes only one match.
  ''' </summary>
  Public Function GetOrderedNumbers(ByVal numbers As TCollection(Of Decimal), ByVal leastToGreatest As Boolean) As TCollection(Of Decimal)
    Dim value As Decimal
    Dim smallest As Decimal
    Dim largest As Decimal
    Dim work As New TCollection(Of Decimal)
    Dim returnValue As New TCollection(Of Decimal)

    For i As Integer = 0 To numbers.Count - 1
      work.Add(numbers(i))
    Next

    If leastToGreatest Then

      ' The For limit is read once, so the loop runs the original count even as work shrinks.
      For i As Integer = 0 To work.Count - 1
        ' Each search starts from the largest Decimal, so any value can be picked. The
        ' descending search starts from the smallest Decimal.
        smallest = Decimal.MaxValue
        For p As Integer = 0 To work.Count - 1
          value = work(p)

          If value <= smallest Then smallest = value

        Next
        returnValue.Add(smallest)

        For p As Integer = 0 To work.Count - 1

          value = work(p)
          If value = smallest Then
            work.Remove(smallest)
            Exit For
          End If
        Next
      Next

    Else

      For i As Integer = 0 To numbers.Count - 1
        largest = Decimal.MinValue
        For p As Integer = 0 To work.Count - 1
          value = work(p)

          If value > largest Then largest = value
        Next
        returnValue.Add(largest)

        For p As Integer = 0 To work.Count - 1

          value = work(p)
          If value = largest Then
            work.Remove(largest)
            Exit For
          End If
        Next
      Next
    End If

    Return returnValue
  End Function

  ''' <summary>
  ''' Gets generated array of values following Minimum, Maximum and Distribution, Priority values
  ''' </summary>
  ''' <param name="rangeLow"></param>
  ''' <param name="rangeHigh"></param>
  ''' <param name="distribution"></param>
  ''' <param name="count"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function AcquireGeneratedValueArray(ByVal rangeLow As Integer, ByVal rangeHigh As Integer, ByVal distribution As DistributionEnumeration, ByVal count As Integer) As Integer()
    Dim rangeLo As Integer = rangeLow
    Dim rangeHi As Integer = rangeHigh
    ' answers(count - 1) holds count entries, all filled by the loop.
    Dim answers(count - 1) As Integer

    rangeLo = CheckMinValue(rangeLo, rangeHi)
    Dim ranges As TCollection(Of DigitRange) = SetRanges(rangeLo, rangeHi)

    Dim value As Integer
    For i As Integer = 0 To count - 1
      value = GetDistributedRandomInteger(rangeLo, rangeHi, distribution, ranges)
      answers(i) = value
    Next
    Return answers
  End Function

  ''' <summary>
  ''' Gets appropriate symbol for addition, subtraction, multiplication or division
  ''' </summary>
  ''' <param name="operation"></param>
  ''' <returns></returns>
  ''' <remarks>Will show relevent symbols based on current chosen locale</remarks>
  Public Function GetOperand(ByVal operation As Integer) As String
    Select Case operation
      Case 0
        Return My.Resources.SymbolAddition
      Case 1
        Return My.Resources.SymbolSubtraction
      Case 2
        Return My.Resources.SymbolMultiplication
      Case 3
        Return GetHorizontalDivisionFormat()
      Case Else
        Return String.Empty
    End Select
  End Function

  ''' <summary>
  ''' Picks a numerator below the denominator that shares no factor with it, so the fraction is
  ''' already in lowest terms; for 8 the choices are 1, 3, 5 and 7. The denominator must be at least
  ''' 2, otherwise the list is empty and indexing it throws.
  ''' </summary>
  Public Function GetNonDivisibleNumerator(ByVal denominator As Integer) As Integer
    Dim thisList As New ArrayList
    For numerator As Integer = 1 To denominator - 1
      If GCD(numerator, denominator) = 1 Then
        thisList.Add(numerator)
      End If
    Next
    Return CInt(thisList(m_myRandom.Next(thisList.Count)))
  End Function

  ''' <summary>
  ''' Euclid's algorithm on absolute values, e.g. 12 and 18 give 6. A zero input returns 1, so 0 is
  ''' treated as coprime to everything.
  ''' </summary>
  Private Function GCD(ByVal den1 As Integer, ByVal den2 As Integer) As Integer
    Dim c As Integer
    den1 = Math.Abs(den1)
    den2 = Math.Abs(den2)
    Do
      If den1 < den2 Then
        c = den1
        den1 = den2
        den2 = c
      End If
      If den2 = 0 Then Return 1
      den1 = den1 Mod den2
    Loop While den1 <> 0
    Return den2
  End Function

  ' Get Fractional part of a single value
  Public Function GetDecimalPartOfSingle(ByVal number As Single) As Single
    ' ---- Output is always positive, even for negative numbers, but may be not a true representation of a decimal place value.
    Dim datatype As Integer = CInt(number)
    ' CInt rounds to nearest, so for 2.7 this is 2.7 - 3 = -0.3, made positive below; 2.3 also
    ' gives about 0.3.
    Dim decimalPortion As Single = number - datatype

    If decimalPortion < 0 Then
      decimalPortion = Math.Abs(decimalPortion)  ' Force to Positive because  the number of digits is most important consideration, not the value. 
      ' ' Due to approximations necessary decimalPortion does not always = 1 - decimalportion for negative numbers.
    End If

    Return decimalPortion
  End Function

  Public Function HasRemainder(ByVal numerator As Long, ByVal denominator As Long) As Boolean
    ' A zero denominator throws DivideByZeroException.
    If numerator Mod denominator = 0 Then
      Return False
    Else
      Return True
    End If
  End Function

  Public Function IntegerListToIntegerString(ByVal myIntegerList As List(Of Integer)) As String
    Dim myIntegerString As String = String.Empty
    myIntegerString = String.Join(";", myIntegerList)
    Return myIntegerString
  End Function

  Public Function IntegerStringToIntegerList(ByVal myIntegerString As String) As List(Of Integer)
    ' An empty string yields one empty token, on which CInt throws InvalidCastException.
    Dim myArray As Array = myIntegerString.Split(CChar(";"))
    Dim myList As New List(Of Integer)
    For i As Integer = 0 To myArray.Length - 1
      myList.Add(CInt(myArray.GetValue(i)))
    Next
    Return myList
  End Function


  ' Convert decimal to fraction
  Public Sub Decimal_to_Fraction(ByVal x As Decimal, ByRef Numerator As Long, ByRef Denom As Long, ByVal errMargin As Decimal)
    ' Finds the simplest fraction within errMargin of x by a mediant search on the fractional part
    ' between 0/1 and 1/1, then adds the whole part back, so the result is an improper fraction.
    ' 2.75 with margin 0.01 gives 11/4. -0.25 floors to -1 plus 0.75, giving -1/4. Any exception
    ' is caught, and the ByRef outputs then keep the values they had on entry.
    Try
      Dim D As Long = CLng(Math.Floor(x))
      x -= D
      If x < errMargin Then
        Numerator = D
        Denom = 1
        Return
      End If
      ' A fractional part within errMargin of 1 moves to the next whole number, e.g. 2.995 with
      ' margin 0.01 gives 3/1.
      If x >= 1 - errMargin Then
        Numerator = D + 1
        Denom = 1
        Return
      End If

      Dim Lnum As Long = 0
      Dim Lden As Long = 1
      Dim Rnum As Long = 1
      Dim Rden As Long = 1

      ' Each mediant (Lnum+Rnum)/(Lden+Rden) replaces the bound on its side until it lies within
      ' errMargin of x. For 0.75 with margin 0.01, the mediants 1/2 and 2/3 are both too low, and
      ' 3/4 is accepted.
      Do
        Dim Mnum As Decimal = Lnum + Rnum
        Dim Mden As Decimal = Lden + Rden

        If (Mden * (x + errMargin)) < Mnum Then
          Rnum = CLng(Mnum)
          Rden = CLng(Mden)
        ElseIf Mnum < ((x - errMargin) * Mden) Then
          Lnum = CLng(Mnum)
          Lden = CLng(Mden)
        Else
          Numerator = CLng((D * Mden) + Mnum)
          Denom = CLng(Mden)
          Return
        End If
      Loop
    Catch ex As Exception

    End Try
  End Sub


End Module
End Namespace
