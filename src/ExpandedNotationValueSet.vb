' Holds one number and a conversion task name, and builds the answer text for exercises that
' convert between a plain number and its words, expanded, full expanded, place-value and
' exponential forms. Callers set Number and Task, through the properties or through ReadXml, and
' then call CalculateSolution. That call fills Standard, NumberSolution, ExpandedSolution,
' Solution and SolutionIsNumber from Number and Task, and nothing refreshes them when those change
' later. Each converter takes the Decimal by value and strips off the highest nonzero place on
' each pass, so the instance's Number is not changed. WriteXml and ReadXml carry only the number
' and the task, and Clone gives a memberwise copy.
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Public Class ExpandedNotationValueSet
    Implements ICloneable
    ''' <summary>
    ''' _task starts empty, so a new instance matches none of the task names in CalculateSolution
    ''' until Task is set. An unmatched name leaves Solution, ExpandedSolution and SolutionIsNumber
    ''' at their previous values.
    ''' </summary>
    Private _task As String = String.Empty
    Public Property Task() As String
        Get
            Return _task
        End Get
        Set(ByVal value As String)
            _task = value
        End Set
    End Property
    ''' <summary>
    ''' Number is the input that CalculateSolution passes to each converter and that WriteXml saves.
    ''' Changing it does not recompute the derived properties until CalculateSolution runs again.
    ''' </summary>
    Private _number As Decimal
    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(value As Decimal)
            _number = value
        End Set
    End Property
    ''' <summary>
    ''' Standard is Number formatted by NumberToCurrentCultureFormat. It becomes Solution for each
    ''' task that converts back to standard form.
    ''' </summary>
    Private _standard As String
    Public Property Standard() As String
        Get
            Return _standard
        End Get
        Set(value As String)
            _standard = value
        End Set
    End Property
    ''' <summary>
    ''' Solution holds the expected answer. Tasks that start from standard form put the rendered
    ''' form here, and tasks that end in standard form put Standard here.
    ''' </summary>
    Private _solution As String
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(value As String)
            _solution = value
        End Set
    End Property
    ''' <summary>
    ''' CalculateSolution copies Standard into NumberSolution, so the two are equal after each call
    ''' whatever the task.
    ''' </summary>
    Private _numberSolution As String
    Public Property NumberSolution() As String
        Get
            Return _numberSolution
        End Get
        Set(value As String)
            _numberSolution = value
        End Set
    End Property
    ''' <summary>
    ''' Every matched task stores its rendered form here, whichever direction it runs, so the worked
    ''' form is available even when Solution is the plain number.
    ''' </summary>
    Private _expandedSolution As String
    Public Property ExpandedSolution() As String
        Get
            Return _expandedSolution
        End Get
        Set(value As String)
            _expandedSolution = value
        End Set
    End Property
    ''' <summary>
    ''' True for exactly the five tasks whose Solution is Standard, so callers can tell numeric
    ''' answers from text answers.
    ''' </summary>
    Private _solutionIsNumber As Boolean
    Public Property SolutionIsNumber() As Boolean
        Get
            Return _solutionIsNumber
        End Get
        Set(value As Boolean)
            _solutionIsNumber = value
        End Set
    End Property
    Public Sub CalculateSolution()
        ' Standard is set before the Select, so it and NumberSolution are filled even when Task
        ' matches no case.
        Standard = MyMath.Utilities.NumberToCurrentCultureFormat(Number)
        NumberSolution = Standard
        Dim expandedStandard As String
        Dim fullExpanded As String
        Dim placeVal As String
        Dim expanded As String
        ' The labels are compared as exact strings. Each pair of tasks shares one rendering and
        ' differs only in whether Solution is that rendering or Standard. For example, with Number
        ' 305.2, "Standard to Place Value" sets Solution to "3 hundreds + 5 ones + 2 tenths",
        ' while "Place Value to Standard" sets it to Standard.
        Select Case Task
            Case "Standard to Words"
                expandedStandard = NumberToWords(Number)
                ExpandedSolution = expandedStandard
                Solution = expandedStandard
                SolutionIsNumber = False
            Case "Words to Standard"
                expandedStandard = NumberToWords(Number)
                ExpandedSolution = expandedStandard
                Solution = Standard
                SolutionIsNumber = True
            Case "Standard to Expanded"
                expanded = AcquireExpanded(Number)
                ExpandedSolution = expanded
                Solution = expanded
                SolutionIsNumber = False
            Case "Expanded to Standard"
                expanded = AcquireExpanded(Number)
                ExpandedSolution = expanded
                Solution = Standard
                SolutionIsNumber = True
            Case "Standard to Full Expanded"
                fullExpanded = AcquireFullExpanded(Number)
                ExpandedSolution = fullExpanded
                Solution = fullExpanded
                SolutionIsNumber = False
            Case "Full Expanded to Standard"
                fullExpanded = AcquireFullExpanded(Number)
                ExpandedSolution = fullExpanded
                Solution = Standard
                SolutionIsNumber = True
            Case "Standard to Place Value"
                placeVal = AcquirePlaceValue(Number)
                ExpandedSolution = placeVal
                Solution = placeVal
                SolutionIsNumber = False
            Case "Place Value to Standard"
                placeVal = AcquirePlaceValue(Number)
                ExpandedSolution = placeVal
                Solution = Standard
                SolutionIsNumber = True
            Case "Standard to Expanded Exponential"
                expanded = AcquireExpandedExponential(Number)
                ExpandedSolution = expanded
                Solution = ExpandedSolution
                SolutionIsNumber = False
            Case "Expanded Exponential to Standard"
                expanded = AcquireExpandedExponential(Number)
                ExpandedSolution = expanded
                Solution = Standard
                SolutionIsNumber = True
        End Select
    End Sub
    'assumes the number is in "standard" form
    Private Function NumberToWords(number As Decimal) As String
        'determine the integer part if any
        Dim [integer] As Long = Convert.ToInt64(Fix(number))

        ' Fix truncates toward zero, so 12.5 gives an integer part of 12 and words "twelve " with
        ' the trailing space every IntegerValueToWords piece carries. An integer part of zero
        ' gives an empty string.
        Dim words As String = IntegerValueToWords([integer])
        'determine the fraction part if any
        Dim fraction As Decimal
        ' For a positive integer part, number Mod [integer] leaves just the fractional digits,
        ' e.g. 12.5 Mod 12 = 0.5. With no integer part, the whole number is already the fraction.
        ' A negative input takes the Else branch, so its fraction is negative and adds no words.
        If [integer] > 0 Then
            fraction = number Mod [integer]
        Else
            fraction = number
        End If
        'now deal with the fraction
        Dim fractionWords As String = String.Empty
        If fraction > 0 Then
            ' The length of the fraction's text picks the unit. "0.5" has 3 characters and is read
            ' as tenths, "0.25" has 4 and is read as hundredths, and "0.125" has 5 and is read as
            ' thousandths. Any trailing zeros in the text count toward the length. A longer
            ' fraction matches no case and adds no words.
            Select Case CStr(fraction).Length
                Case 3
                    'tenths
                    fractionWords += IntegerValueToWords(Convert.ToInt64(fraction * 10))
                    ' The fraction is scaled to a whole count, and a leading "one" chooses the
                    ' singular. So 0.1 becomes "one tenth" and 0.3 becomes "three tenths".
                    If (fractionWords.Substring(0, 3) = "one") Then
                        fractionWords += "tenth"
                    Else
                        fractionWords += "tenths"
                    End If
                Case 4
                    'hundredth
                    fractionWords += IntegerValueToWords(Convert.ToInt64(fraction * 100))
                    If (fractionWords.Substring(0, 3) = "one") Then
                        fractionWords += "hundredth"
                    Else
                        fractionWords += "hundredths"
                    End If
                Case 5
                    'thousandths
                    fractionWords += IntegerValueToWords(Convert.ToInt64(fraction * 1000))
                    ' Here the whole text must equal "one ", which only a count of 1 produces. So
                    ' 0.001 reads "one thousandth", and 0.101 reads "one hundred one thousandths".
                    If (fractionWords = "one ") Then
                        fractionWords += "thousandth"
                    Else
                        fractionWords += "thousandths"
                    End If
            End Select
        End If
        Dim answer As String = String.Empty
        If words = String.Empty Then
            answer = fractionWords
        Else
            If fractionWords = String.Empty Then
                answer = words
            Else
                ' words already ends with a space, so 12.5 joins as "twelve and five tenths". A
                ' whole number keeps its trailing space, e.g. 12 returns "twelve ", and zero
                ' returns an empty string.
                answer = words + "and " + fractionWords
            End If
        End If
        Return answer
    End Function
    ''' <summary>
    ''' Builds words recursively by splitting off the largest group (hundred, thousand, million,
    ''' billion or trillion) and naming the quotient and the remainder separately. Every nonempty
    ''' piece ends with a space so pieces join directly, e.g. 1234 gives "one " + "thousand " + "two
    ''' hundred thirty-four ".
    ''' </summary>
    Private Function IntegerValueToWords(ByVal number As Long) As String
        Select Case number
            ' Zero returns empty so that a zero remainder, as in 300 Mod 100, adds nothing after
            ' "hundred ".
            Case 0
                Return String.Empty
            Case 1 To 19
                Dim arr As String() = {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve",
                   "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
                ' Index 0 holds "one", so the number minus 1 picks the word, e.g. 7 picks index 6,
                ' "seven".
                Return arr(CInt(number - 1)) & " "
            Case 20 To 99
                Dim arr As String() = {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty",
                  "ninety"}
                ' number / 10 is a floating division, so Fix is needed to get the tens digit.
                ' Subtracting 2 maps twenty to index 0, e.g. 47 gives index 2, "forty".
                Dim i As Integer = CInt(Fix(number / 10)) - 2
                Dim num As String = CStr(number)
                Dim hyphen As String = String.Empty
                ' The second character of the number's text is its ones digit. A nonzero digit
                ' gets a hyphen, as in "forty-seven ", while zero gets a space and an empty
                ' remainder, giving "forty ".
                If num.Substring(1, 1) <> "0" Then
                    hyphen = "-"
                Else
                    hyphen = " "
                End If
                Return arr(i) & hyphen & IntegerValueToWords(number Mod 10)
            Case 100 To 999
                ' Integer division gives the group count, e.g. 234 \ 100 = 2 and 234 Mod 100 = 34,
                ' which together give "two hundred thirty-four ".
                Return IntegerValueToWords(number \ 100) & "hundred " & IntegerValueToWords(number Mod 100)
            Case 1000 To 999999
                Return IntegerValueToWords(number \ 1000) & "thousand " & IntegerValueToWords(number Mod 1000)
            Case 1000000 To 999999999
                Return IntegerValueToWords(number \ 1000000) & "million " & IntegerValueToWords(number Mod 1000000)
            Case 1000000000 To 999999999999
                Return IntegerValueToWords(number \ 1000000000) & "billion " & IntegerValueToWords(number Mod 1000000000)
            Case 1000000000000 To 999999999999999
                Return IntegerValueToWords(number \ 1000000000000) & "trillion " & IntegerValueToWords(number Mod 1000000000000)
            ' Values outside 0 to 999999999999999, including every negative number, come back as
            ' their plain digits.
            Case Else
                Return CStr(number)
        End Select
    End Function
    ''' <summary>
    ''' Writes the number as a sum of its nonzero place values, highest first. For example, 305.2
    ''' gives terms for 300, 5 and 0.2, each formatted by NumberToCurrentCultureFormat. Places below
    ''' thousandths are never reached, so digits there are dropped.
    ''' </summary>
    Private Shared Function AcquireExpanded(ByVal number As Decimal) As String
        Dim answer As String = String.Empty
        Dim placeVal As String = String.Empty
        Dim sb As New StringBuilder()
        answer = CStr(number)
        ' find total whole number digits
        Dim digits As Int32 = answer.Length
        Dim pos As Int32 = answer.IndexOf("."c)
        If pos <> -1 Then
            digits -= 1
        End If
        Dim coefficient As Decimal
        Dim expandedValue As Decimal
        Dim tempValue As Decimal
        For i As Int32 = 0 To digits - 1
            ' Select Case takes the first true branch, so testing from the largest place down
            ' always finds the highest place not above the remainder. Zero digits, such as the
            ' tens in 305, therefore produce no term.
            Select Case number
                Case >= 1000000000000
                    ' The digit is the remainder divided by the place and truncated, e.g. 305.2 /
                    ' 100 = 3.052 gives 3 and a term of 300.
                    coefficient = Convert.ToInt32(Fix(number / 1000000000000))
                    expandedValue = coefficient * 1000000000000
                Case >= 100000000000
                    coefficient = Convert.ToInt32(Fix(number / 100000000000))
                    expandedValue = coefficient * 100000000000
                Case >= 10000000000
                    coefficient = Convert.ToInt32(Fix(number / 10000000000))
                    expandedValue = coefficient * 10000000000
                Case >= 1000000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000000))
                    expandedValue = coefficient * 1000000000
                Case >= 100000000
                    coefficient = Convert.ToInt32(Fix(number / 100000000))
                    expandedValue = coefficient * 100000000
                Case >= 10000000
                    coefficient = Convert.ToInt32(Fix(number / 10000000))
                    expandedValue = coefficient * 10000000
                Case >= 1000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000))
                    expandedValue = coefficient * 1000000
                Case >= 100000
                    coefficient = Convert.ToInt32(Fix(number / 100000))
                    expandedValue = coefficient * 100000
                Case >= 10000
                    coefficient = Convert.ToInt32(Fix(number / 10000))
                    expandedValue = coefficient * 10000
                Case >= 1000
                    coefficient = Convert.ToInt32(Fix(number / 1000))
                    expandedValue = coefficient * 1000
                Case >= 100
                    coefficient = Convert.ToInt32(Fix(number / 100))
                    expandedValue = coefficient * 100
                Case >= 10
                    coefficient = Convert.ToInt32(Fix(number / 10))
                    expandedValue = coefficient * 10
                Case >= 1
                    coefficient = Convert.ToInt32(Fix(number))
                    expandedValue = coefficient * 1
                Case >= 0.1D
                    ' For fractional places the remainder is scaled up and truncated to get the
                    ' digit, e.g. 0.2 * 10 = 2. The term is then computed as a Double and stored
                    ' back into the Decimal expandedValue.
                    tempValue = number * 10
                    coefficient = Fix(tempValue)
                    expandedValue = Convert.ToDouble(coefficient) * 0.1
                Case >= 0.01D
                    tempValue = number * 100
                    coefficient = Fix(tempValue)
                    expandedValue = Convert.ToDouble(coefficient) * 0.01
                Case >= 0.001D
                    tempValue = number * 1000
                    coefficient = Fix(tempValue)
                    expandedValue = Convert.ToDouble(coefficient) * 0.001
                ' A remainder of zero, or one below the thousandths place, adds no term, and the
                ' remaining passes run without appending anything.
                Case Else
                    expandedValue = 0
            End Select
            'remove leading zeros
            If expandedValue = 0 Then
                Continue For
            Else
                placeVal = MyMath.Utilities.NumberToCurrentCultureFormat(expandedValue)
                sb.Append(" + " + placeVal)
                ' Subtracting the term leaves the remainder for the next pass: 305.2 becomes 5.2,
                ' then 0.2, then 0.
                number -= expandedValue
            End If
        Next
        Dim expand As String = sb.ToString()
        ' Each term is prefixed with " + ", so when anything was appended the first three
        ' characters are cut off. A zero or negative number appends nothing and comes back as an
        ' empty string.
        If expand.Length > 1 Then
            If expand.Substring(1, 1) = "+" Then
                'remove leading "+"
                expand = expand.Substring(3)
            End If
        End If
        Return expand
    End Function
    ''' <summary>
    ''' Uses the same loop as AcquireExpanded, but writes each term as its digit, the resource
    ''' multiplication symbol and its place value. For example, 305.2 yields the pairs 3 and 100, 5
    ''' and 1, and 2 and 0.1.
    ''' </summary>
    Private Shared Function AcquireFullExpanded(ByVal number As Decimal) As String
        Dim answer As String = String.Empty
        Dim placeVal As String = String.Empty
        Dim sb As New StringBuilder()
        answer = CStr(number)
        ' find total whole number digits
        Dim digits As Int32 = answer.Length
        Dim pos As Int32 = answer.IndexOf("."c)
        If pos <> -1 Then
            digits -= 1
        End If
        Dim coefficient As Decimal
        Dim expandedValue As Decimal
        Dim tempValue As Decimal
        For i As Int32 = 0 To digits - 1
            Select Case number
                Case >= 1000000000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000000000))
                    ' Here expandedValue holds the place value itself rather than the product, so
                    ' it is zero only in the Case Else branch.
                    expandedValue = 1000000000000
                Case >= 100000000000
                    coefficient = Convert.ToInt32(Fix(number / 100000000000))
                    expandedValue = 100000000000
                Case >= 10000000000
                    coefficient = Convert.ToInt32(Fix(number / 10000000000))
                    expandedValue = 10000000000
                Case >= 1000000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000000))
                    expandedValue = 1000000000
                Case >= 100000000
                    coefficient = Convert.ToInt32(Fix(number / 100000000))
                    expandedValue = 100000000
                Case >= 10000000
                    coefficient = Convert.ToInt32(Fix(number / 10000000))
                    expandedValue = 10000000
                Case >= 1000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000))
                    expandedValue = 1000000
                Case >= 100000
                    coefficient = Convert.ToInt32(Fix(number / 100000))
                    expandedValue = 100000
                Case >= 10000
                    coefficient = Convert.ToInt32(Fix(number / 10000))
                    expandedValue = 10000
                Case >= 1000
                    coefficient = Convert.ToInt32(Fix(number / 1000))
                    expandedValue = 1000
                Case >= 100
                    coefficient = Convert.ToInt32(Fix(number / 100))
                    expandedValue = 100
                Case >= 10
                    coefficient = Convert.ToInt32(Fix(number / 10))
                    expandedValue = 10
                Case >= 1
                    coefficient = Convert.ToInt32(Fix(number))
                    expandedValue = 1
                Case >= 0.1D
                    ' Fractional digits come from scaling and truncating. 0.25 matches this tenths
                    ' case first: 0.25 * 10 = 2.5, Fix gives 2, and 0.05 is left for the
                    ' hundredths pass.
                    tempValue = number * 10
                    coefficient = Fix(tempValue)
                    expandedValue = 0.1D
                Case >= 0.01D
                    tempValue = number * 100
                    coefficient = Fix(tempValue)
                    expandedValue = 0.01D
                Case >= 0.001D
                    tempValue = number * 1000
                    coefficient = Fix(tempValue)
                    expandedValue = 0.001D
                Case Else
                    expandedValue = 0
            End Select
            'remove leading zeros
            If expandedValue = 0 Then
                Continue For
            Else
                placeVal = MyMath.Utilities.NumberToCurrentCultureFormat(expandedValue)
                ' The digit and the place are written with CStr, so they follow the current
                ' culture's number text rather than NumberToCurrentCultureFormat.
                sb.Append(" + " + CStr(coefficient) + " " + My.Resources.SymbolMultiplication + " " + CStr(expandedValue))
                ' The remainder drops by digit times place, so 305.2 goes to 5.2 after the
                ' 3-times-100 term.
                number -= expandedValue * coefficient
            End If
        Next
        Dim expand As String = sb.ToString()
        ' A zero or negative number never enters the Else branch, so the builder stays empty and
        ' the trim is skipped.
        If expand.Length > 1 Then
            If expand.Substring(1, 1) = "+" Then
                'remove leading "+"
                expand = expand.Substring(3)
            End If
        End If
        Return expand
    End Function
    ''' <summary>
    ''' Writes each nonzero place as a parenthesized digit times a power of ten. For example, 305.2
    ''' gives three terms with exponents 2, 0 and -1, each exponent rendered by
    ''' StringUtilities.GetExponentString.
    ''' </summary>
    Private Shared Function AcquireExpandedExponential(ByVal number As Decimal) As String
        Dim answer As String
        Dim placeValString As String
        Dim sb As New StringBuilder()
        answer = CStr(number)
        ' find total whole number digits
        Dim digits As Int32 = answer.Length
        Dim coefficient As Decimal
        Dim exponent As Decimal
        Dim tempValue As Decimal
        Dim exponentStr As String
        Dim pos As Int32 = answer.IndexOf("."c)
        If pos <> -1 Then
            digits -= 1
        End If
        ' Unlike the other converters, this loop counts from 1 and can stop early. It exits as
        ' soon as the remainder is exactly zero, and otherwise runs digits passes.
        For i As Int32 = 1 To digits
            Select Case number
                Case >= 1000000000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000000000))
                    exponent = 12
                Case >= 100000000000
                    coefficient = Convert.ToInt32(Fix(number / 100000000000))
                    exponent = 11
                Case >= 10000000000
                    coefficient = Convert.ToInt32(Fix(number / 10000000000))
                    exponent = 10
                Case >= 1000000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000000))
                    exponent = 9
                Case >= 100000000
                    coefficient = Convert.ToInt32(Fix(number / 100000000))
                    exponent = 8
                Case >= 10000000
                    coefficient = Convert.ToInt32(Fix(number / 10000000))
                    exponent = 7
                Case >= 1000000
                    coefficient = Convert.ToInt32(Fix(number / 1000000))
                    exponent = 6
                Case >= 100000
                    coefficient = Convert.ToInt32(Fix(number / 100000))
                    exponent = 5
                Case >= 10000
                    coefficient = Convert.ToInt32(Fix(number / 10000))
                    exponent = 4
                Case >= 1000
                    coefficient = Convert.ToInt32(Fix(number / 1000))
                    exponent = 3
                Case >= 100
                    coefficient = Convert.ToInt32(Fix(number / 100))
                    exponent = 2
                Case >= 10
                    coefficient = Convert.ToInt32(Fix(number / 10))
                    exponent = 1
                Case >= 1
                    coefficient = Convert.ToInt32(Fix(number))
                    exponent = 0
                Case >= 0.1D
                    tempValue = number * 10
                    coefficient = Fix(tempValue)
                    exponent = -1
                Case >= 0.01D
                    tempValue = number * 100
                    coefficient = Fix(tempValue)
                    exponent = -2
                Case >= 0.001D
                    tempValue = number * 1000
                    coefficient = Fix(tempValue)
                    exponent = -3
                Case Else
                    ' Only coefficient is reset here. exponent keeps its previous value, but the
                    ' subtraction below multiplies it by zero, so the remainder does not change.
                    coefficient = 0
            End Select
            'remove leading zeros
            If coefficient <> 0 Then
                exponentStr = StringUtilities.GetExponentString(exponent)
                placeValString = " + (" + CStr(coefficient) + " " + My.Resources.SymbolMultiplication + " 10" + exponentStr + ")"
                sb.Append(placeValString)
            End If
            ' 10 ^ exponent is a Double power, so the term is converted back with CDec before
            ' subtracting, e.g. coefficient 3 and exponent 2 remove 300 from 305.2.
            number -= CDec(coefficient * 10 ^ exponent)
            If (number = 0) Then
                Exit For
            End If
        Next
        Dim expand As String = sb.ToString()
        If expand.Length > 1 Then
            If expand.Substring(1, 1) = "+" Then
                'remove leading "+"
                expand = expand.Substring(3)
            End If
        End If
        Return expand
    End Function
    ''' <summary>
    ''' Names each nonzero place with its count and place word, e.g. 305.2 gives "3 hundreds + 5
    ''' ones + 2 tenths". The word is singular only when the count is 1, as in "1 hundred".
    ''' </summary>
    Private Shared Function AcquirePlaceValue(ByVal number As Decimal) As String
        Dim answerStr As String = String.Empty
        Dim placeVal As String = String.Empty
        Dim multiple As Decimal
        Dim showValue As String = String.Empty
        answerStr = CStr(number)
        ' find total whole number digits
        Dim tempValue As Decimal
        Dim digits As Int32 = answerStr.Length
        Dim pos As Int32 = answerStr.IndexOf("."c)
        If pos <> -1 Then
            digits -= 1
        End If
        For i As Int32 = 0 To digits - 1
            ' Each case removes its own term from number at once, so the next pass sees only the
            ' lower places. Because the cases run from the largest place down, zero digits are
            ' skipped.
            Select Case number
                Case >= 1000000000000
                    multiple = Convert.ToInt32(Fix(number / 1000000000000))
                    number -= multiple * 1000000000000
                    If (multiple = 1) Then
                        showValue = "trillion"
                    Else
                        showValue = "trillions"
                    End If
                Case >= 100000000000
                    multiple = Convert.ToInt32(Fix(number / 100000000000))
                    number -= multiple * 100000000000
                    If (multiple = 1) Then
                        showValue = "hundred billion"
                    Else
                        showValue = "hundred billions"
                    End If
                Case >= 10000000000
                    multiple = Convert.ToInt32(Fix(number / 10000000000))
                    number -= multiple * 10000000000
                    If (multiple = 1) Then
                        showValue = "ten billion"
                    Else
                        showValue = "ten billions"
                    End If
                Case >= 1000000000
                    multiple = Convert.ToInt32(Fix(number / 1000000000))
                    number -= multiple * 1000000000
                    If (multiple = 1) Then
                        showValue = "billion"
                    Else
                        showValue = "billions"
                    End If
                Case >= 100000000
                    multiple = Convert.ToInt32(Fix(number / 100000000))
                    number -= multiple * 100000000
                    If (multiple = 1) Then
                        showValue = "hundred million"
                    Else
                        showValue = "hundred millions"
                    End If
                Case >= 10000000
                    multiple = Convert.ToInt32(Fix(number / 10000000))
                    number -= multiple * 10000000
                    If (multiple = 1) Then
                        showValue = "ten million"
                    Else
                        showValue = "ten millions"
                    End If
                Case >= 1000000
                    multiple = Convert.ToInt32(Fix(number / 1000000))
                    number -= multiple * 1000000
                    If (multiple = 1) Then
                        showValue = "million"
                    Else
                        showValue = "millions"
                    End If
                Case >= 100000
                    multiple = Convert.ToInt32(Fix(number / 100000))
                    number -= multiple * 100000
                    If (multiple = 1) Then
                        showValue = "hundred thousand"
                    Else
                        showValue = "hundred thousands"
                    End If
                Case >= 10000
                    multiple = Convert.ToInt32(Fix(number / 10000))
                    number -= multiple * 10000
                    If (multiple = 1) Then
                        showValue = "ten thousand"
                    Else
                        showValue = "ten thousands"
                    End If
                Case >= 1000
                    multiple = Convert.ToInt32(Fix(number / 1000))
                    number -= multiple * 1000
                    If (multiple = 1) Then
                        showValue = "thousand"
                    Else
                        showValue = "thousands"
                    End If
                Case >= 100
                    multiple = Convert.ToInt32(Fix(number / 100))
                    number -= multiple * 100
                    If (multiple = 1) Then
                        showValue = "hundred"
                    Else
                        showValue = "hundreds"
                    End If
                Case >= 10
                    multiple = Convert.ToInt32(Fix(number / 10))
                    number -= multiple * 10
                    If (multiple = 1) Then
                        showValue = "ten"
                    Else
                        showValue = "tens"
                    End If
                Case >= 1
                    multiple = Convert.ToInt32(Fix(number))
                    number -= multiple
                    If (multiple = 1) Then
                        showValue = "one"
                    Else
                        showValue = "ones"
                    End If
                Case >= 0.1D
                    ' The fractional count comes from scaling and truncating, e.g. 0.2 gives 2
                    ' tenths. The amount removed is computed in Double and converted back with
                    ' CDec.
                    tempValue = number * 10
                    multiple = Convert.ToInt32(Fix(tempValue))
                    number -= CDec(Convert.ToDouble(multiple) * 0.1)
                    If (multiple = 1) Then
                        showValue = "tenth"
                    Else
                        showValue = "tenths"
                    End If
                Case >= 0.01D
                    tempValue = number * 100
                    multiple = Convert.ToInt32(Fix(tempValue))
                    number -= CDec(Convert.ToDouble(multiple) * 0.01)
                    If (multiple = 1) Then
                        showValue = "hundredth"
                    Else
                        showValue = "hundredths"
                    End If
                Case >= 0.001D
                    tempValue = number * 1000
                    multiple = Convert.ToInt32(Fix(tempValue))
                    number -= CDec(Convert.ToDouble(multiple) * 0.001)
                    If (multiple = 1) Then
                        showValue = "thousandth"
                    Else
                        showValue = "thousandths"
                    End If
                Case Else
                    multiple = 0
            End Select
            ' multiple is zero only through Case Else, so zero places add nothing and a zero input
            ' gives an empty string.
            If multiple <> 0 Then
                ' Each term is the count's text, a space and the place word, with a " + " prefix
                ' for joining. The prefix on the first term is removed below.
                placeVal += " + " & CStr(multiple) & " " & showValue
            End If
        Next
        If placeVal.Length > 1 Then
            If placeVal.Substring(1, 1) = "+" Then
                'remove leading "+"
                placeVal = placeVal.Substring(3)
            End If
        End If
        Return placeVal
    End Function
    ''' <summary>
    ''' Writes one empty valueSet element with the number and the task as attributes, in that order.
    ''' The number is written in invariant culture, so the text does not depend on the current
    ''' locale. Derived properties are not saved. A Nothing writer writes nothing, and the writer is
    ''' returned either way so calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        'encode the current state of this object when asked to
        'write its state
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("number", Number.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("task", Task)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the attributes by position rather than by name. The first attribute is taken as the
    ''' number and the next as the task, which is the order WriteXml writes them, so reordering
    ''' either side swaps the values.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        'this is ok only because we're using this to read from a valueset element
        'of the questionMaster file
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            ' The number is parsed by DecimalStringToInvariantDecimal, to match the
            ' invariant-culture text that WriteXml produces.
            Number = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' Only Number and Task are restored. Call CalculateSolution afterwards to fill
            ' Standard, Solution and the other derived properties.
            Task = iterator.Current.Value
        End If
    End Sub
    ''' <summary>
    ''' Cloned <see cref = "ExpandedNotationValueSet"></see>
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies every field. They are all strings, a Decimal or a Boolean, so the
        ' copy shares no mutable state with the original.
        Return MemberwiseClone()
    End Function
End Class
