' Builds, stores and edits a worksheet of two-number subtraction exercises, where each column's
' borrowing is steered by per-column settings. GenerateNewData creates one two-Number group per
' exercise, and GenerateNumberPairs fills each group. It draws a random minuend and lets GetZeros
' clear chosen low place digits. It then draws a subtrahend from a range capped at that minuend,
' and SetRegrouping and ApplyRegrouping reshape both numbers digit by digit. The
' single-digit-subtrahend fields are set by GenerateNumberPairs and read by ApplyRegrouping, so
' they hold meaningful values only once generation has begun. CreateExercises turns the groups
' into exercise items, the XML write/read pairs save and restore settings, exercises and hidden
' values, and GetProperties exposes the settings in a property grid.
Option Strict On
Option Explicit On
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

Public Class BasicSubtractionRegrouping
    Inherits BasicOperations
    Private m_rangeLow2Array() As Integer
    Private m_rangeHigh2Array() As Integer
    ''' <summary>
    ''' Set by GenerateNumberPairs when SetRanges returns exactly one range for the subtrahend;
    ''' ApplyRegrouping then redraws a too-large subtrahend digit from this minimum and maximum
    ''' instead of from 0 upward.
    ''' </summary>
    Private m_singleDigitSubtrahend As Boolean
    Private m_singleDigitSubtrahendMinimum As Integer
    Private m_singleDigitSubtrahendMaximum As Integer

    ''' <summary>
    ''' Both settings objects supply range and distribution to GenerateNumberPairs and are written
    ''' and read as their own property groups in XML; Clone gives the copy its own instances.
    ''' </summary>
    Private _minuend As New BasicSubtractionRegroupingMinuend
    Private _subtrahend As New BasicSubtractionRegroupingSubtrahend
    ''' <summary>
    ''' Regrouping10 governs the ones digits in SetRegrouping, Regrouping100 the tens and
    ''' Regrouping1000 the hundreds; in ApplyRegrouping, Random, like any value other than No or
    ''' Yes, leaves the drawn digits unchanged.
    ''' </summary>
    Private _regrouping10 As Enumerations.RegroupingEnumeration = Enumerations.RegroupingEnumeration.No
    Private _regrouping100 As Enumerations.RegroupingEnumeration = Enumerations.RegroupingEnumeration.No
    Private _regrouping1000 As Enumerations.RegroupingEnumeration = Enumerations.RegroupingEnumeration.No
    ''' <summary>
    ''' Combination of place flags read by GetZeros; the default Ones zeroes the ones digit of every
    ''' minuend with two or more digits.
    ''' </summary>
    Private _zeros As ZerosEnumerations = ZerosEnumerations.Ones

    Public Property Minuend As BasicSubtractionRegroupingMinuend
        Get
            Return _minuend
        End Get
        Set(ByVal Value As BasicSubtractionRegroupingMinuend)
            _minuend = Value
        End Set
    End Property
    Public Property Subtrahend As BasicSubtractionRegroupingSubtrahend
        Get
            Return _subtrahend
        End Get
        Set(ByVal Value As BasicSubtractionRegroupingSubtrahend)
            _subtrahend = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property Regrouping10() As Enumerations.RegroupingEnumeration
        Get
            Return _regrouping10
        End Get
        Set(ByVal value As Enumerations.RegroupingEnumeration)
            _regrouping10 = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property Regrouping100() As Enumerations.RegroupingEnumeration
        Get
            Return _regrouping100
        End Get
        Set(ByVal value As Enumerations.RegroupingEnumeration)
            _regrouping100 = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Property Regrouping1000() As Enumerations.RegroupingEnumeration
        Get
            Return _regrouping1000
        End Get
        Set(ByVal value As Enumerations.RegroupingEnumeration)
            _regrouping1000 = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute({"Ones", "Tens", "Hundreds"})>
    Public Property Zeros() As ZerosEnumerations
        Get
            Return _zeros
        End Get
        Set(ByVal value As ZerosEnumerations)
            _zeros = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the base's secondary category with the minuend and subtrahend subcategories, then the
    ''' three regrouping radio groups and the Zeros check boxes, and calls GetFinalProperties last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim secondaryEnum As PropertyEnumerator = Nothing
        Dim append As PropertyEnumerator = Nothing
        secondaryEnum = GetSecondaryProperties(propGrid)

        Minuend.GetProperties(propGrid, secondaryEnum, "Minuend")
        Subtrahend.GetProperties(propGrid, secondaryEnum, "Subtrahend")

        append = propGrid.AppendProperty(secondaryEnum, 3, "Regrouping from 10s", Me,
                                         "Regrouping10", "")
        append.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        append.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizing the row by the number of displayed values keeps every radio option visible at
        ' once; the same pattern repeats for each list-style property below.
        append.Property.HeightMultiplier = append.Property.Value.GetDisplayedValues.Length
        append.Property.Comment = "Specifies regrouping from the tens column where regrouping is possible. " &
            "May override range settings for minuend or subtrahend."
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        append = propGrid.AppendProperty(secondaryEnum, 3, "Regrouping from 100s", Me,
                                         "Regrouping100", "")
        append.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        append.Property.Value.Look = New PropertyRadioButtonLook()
        append.Property.HeightMultiplier = append.Property.Value.GetDisplayedValues.Length
        append.Property.Comment = "Specifies regrouping from the hundreds column where regrouping is possible. " &
            "May override range settings for minuend or subtrahend."
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        append = propGrid.AppendProperty(secondaryEnum, 3, "Regrouping from 1000s", Me,
                                         "Regrouping1000", "")
        append.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        append.Property.Value.Look = New PropertyRadioButtonLook()
        append.Property.HeightMultiplier = append.Property.Value.GetDisplayedValues.Length
        append.Property.Comment = "Specifies regrouping from the thousands column where regrouping is possible. " &
            "May override range settings for minuend or subtrahend."
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' A check-box look lets several places be chosen together, producing the combined flag
        ' values that GetZeros tests.
        append = propGrid.AppendProperty(secondaryEnum, 2, "Zeros In", Me, "Zeros", "")
        append.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        append.Property.Value.Look = New PropertyCheckboxLook()
        append.Property.HeightMultiplier = append.Property.Value.GetDisplayedValues.Length
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        append.Property.Comment = "Limits the selected place values to zero."

        GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' ElementName doubles as the XML element name written by WriteElement; the title starts out as
    ''' the display name.
    ''' </summary>
    Public Sub New()
        ElementName = "BasicSubtractionRegrouping"
        Name = "Basic Subtraction and Regrouping"
        Instructions.Text = My.Resources.InstructionsSubtraction
        Title.Text = Name
    End Sub

    ''' <summary>
    ''' Rebuilds the set from scratch: one group per exercise, each holding two Numbers (index 0 the
    ''' minuend, index 1 the subtrahend), which GenerateNumberPairs then fills in place. With
    ''' NumberOfExercises at 0 the set is left empty.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim g As NumberGroup
        Dim n As Number
        'Two numbers in group, a pair
        NumberSet.Groups.Clear()
        Dim i As Integer

        For i = 0 To NumberOfExercises - 1
            g = New NumberGroup()
            n = New Number()
            g.Numbers.Add(n)
            n = New Number()
            g.Numbers.Add(n)
            NumberSet.Groups.Add(g)
        Next
        GenerateNumberPairs()
    End Sub
    ''' <summary>
    ''' For each group, draws a minuend and a subtrahend, reshapes them for the regrouping settings,
    ''' and retries up to 101 times (j from 0 to 100) until NumberSet reports the pair is not a
    ''' duplicate; a group still duplicated on its last try is counted in DuplicateCount and keeps
    ''' its final pair.
    ''' </summary>
    Private Sub GenerateNumberPairs()
        Dim rangeLow1 As Integer = Minuend.RangeLow
        Dim rangeLow2 As Integer = Subtrahend.RangeLow
        Dim rangeHigh1 As Integer = Minuend.RangeHigh
        Dim rangeHigh2 As Integer = Subtrahend.RangeHigh
        Dim distribution1 As Enumerations.DistributionEnumeration = Minuend.Distribution
        Dim distribution2 As Enumerations.DistributionEnumeration = Subtrahend.Distribution

        DuplicateCount = 0

        ' Both lows are passed through CheckMinValue against their highs before any digit range is
        ' built from them.
        rangeLow1 = NumberSet.CheckMinValue(rangeLow1, rangeHigh1)
        rangeLow2 = NumberSet.CheckMinValue(rangeLow2, rangeHigh2)

        Dim ng As NumberGroup
        Dim n1 As Number
        Dim n2 As Number
        Dim i As Integer
        Dim j As Integer
        Dim tempLow As Integer
        Dim tempHigh As Integer
        Dim m As Integer
        Dim r1 As MyCollections.TCollection(Of DigitRange)
        Dim r2 As MyCollections.TCollection(Of DigitRange)
        ' Digit ranges are built once per call and reused for every random draw below.
        r1 = Utilities.SetRanges(rangeLow1, rangeHigh1)
        r2 = Utilities.SetRanges(rangeLow2, rangeHigh2)
        'Test to see the subtrahend's range is a single digit range.
        If r2.Count = 1 Then
            m_singleDigitSubtrahend = True
            m_singleDigitSubtrahendMinimum = rangeLow2
            m_singleDigitSubtrahendMaximum = rangeHigh2
        Else
            m_singleDigitSubtrahend = False
        End If
        'Get the subtrahend value in a reversed array.
        m_rangeLow2Array = NumberSet.NumberToReversedArray(rangeLow2)
        m_rangeHigh2Array = NumberSet.NumberToReversedArray(rangeHigh2)
        For Each ng In NumberSet.Groups
            n1 = ng.Numbers(0)
            n2 = ng.Numbers(1)
            j = 0
            'Try to get a unique number.
            Do
                ' Zeroing happens before the subtrahend range is chosen, so the cap below compares
                ' against the zeroed minuend.
                n1.GeneratedValue = Utilities.GetRandomLong(rangeLow1, rangeHigh1, distribution1, r1)
                n1.GeneratedValue = Me.GetZeros(n1.GeneratedValue)
                ' When the subtrahend's upper bound exceeds the minuend, the minuend itself
                ' becomes the upper bound; e.g. minuend 250 with subtrahend range 100 to 999 caps
                ' the range at 250, with CheckMinValue reconciling the low end.
                If rangeHigh2 > n1.GeneratedValue Then
                    tempHigh = CInt(n1.GeneratedValue)
                    tempLow = NumberSet.CheckMinValue(rangeLow2, tempHigh)
                Else
                    tempLow = rangeLow2
                    tempHigh = rangeHigh2
                End If
                m = 0
                ' The subtrahend is redrawn and reshaped while the difference stays below 3, but m
                ' stops this after four draws, so a pair differing by less than 3 can still be
                ' kept.
                Do
                    n2.GeneratedValue = Utilities.GetRandomLong(tempLow, tempHigh, distribution2, r2)
                    ' SetRegrouping takes both values ByRef; with properties as arguments, Visual
                    ' Basic writes the adjusted values back into both GeneratedValue properties
                    ' after the call, which is why the minuend can also change here.
                    Me.SetRegrouping(n1.GeneratedValue, n2.GeneratedValue)
                    m += 1
                    If m = 4 Then Exit Do
                Loop While n1.GeneratedValue - n2.GeneratedValue < 3
                ' i is the group's position in the set and advances once per group, whether or not
                ' a unique pair was found.
                If NumberSet.CheckForDuplicates(i, ng) Then
                    If j = 100 Then DuplicateCount += 1
                Else
                    Exit Do
                End If
                j += 1
            Loop While j <= 100
            i += 1
        Next
        ' Set only when at least one group stayed duplicated after all its attempts.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Forces chosen place digits of value to zero, but never the number's leading digit: a place
    ''' is cleared only if the number has more digits than that place, and places above the hundreds
    ''' are untouched. Example with Zeros = Ones Or Tens: 4567 becomes 4500, 57 becomes 50, and 7
    ''' stays 7.
    ''' </summary>
    Private Function GetZeros(ByVal value As Long) As Long
        Dim testZero As ZerosEnumerations = Zeros
        Dim zeroOnes As Boolean
        ' Each Select lists the exact flag combinations that contain its place, so a place is set
        ' only when Zeros equals one of those combinations; any other value leaves all three flags
        ' False.
        Select Case testZero
            Case ZerosEnumerations.Ones
                zeroOnes = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Tens
                zeroOnes = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Hundreds
                zeroOnes = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Tens Or ZerosEnumerations.Hundreds
                zeroOnes = True
        End Select

        Dim zeroTens As Boolean
        Select Case testZero
            Case ZerosEnumerations.Tens
                zeroTens = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Tens
                zeroTens = True
            Case ZerosEnumerations.Tens Or ZerosEnumerations.Hundreds
                zeroTens = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Tens Or ZerosEnumerations.Hundreds
                zeroTens = True
        End Select

        Dim zeroHundreds As Boolean
        Select Case testZero
            Case ZerosEnumerations.Hundreds
                zeroHundreds = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Hundreds
                zeroHundreds = True
            Case ZerosEnumerations.Tens Or ZerosEnumerations.Hundreds
                zeroHundreds = True
            Case ZerosEnumerations.Ones Or ZerosEnumerations.Tens Or ZerosEnumerations.Hundreds
                zeroHundreds = True
        End Select
        ' Index 0 holds the ones digit, 1 the tens and 2 the hundreds.
        Dim a() As Integer = NumberSet.NumberToReversedArray(value)
        For i As Integer = 0 To a.Length - 1
            Select Case i
                Case 0
                    If zeroOnes Then
                        If a.Length > 1 Then
                            a(i) = 0
                        End If
                    End If
                Case 1
                    If zeroTens Then
                        If a.Length > 2 Then
                            a(i) = 0
                        End If
                    End If
                Case 2
                    If zeroHundreds Then
                        If a.Length > 3 Then
                            a(i) = 0
                        End If
                    End If
            End Select
        Next
        Return NumberSet.ReversedArrayToNumber(a)
    End Function
    ''' <summary>
    ''' Walks the minuend's digits from the ones upward, letting ApplyRegrouping adjust each column
    ''' pair where the subtrahend also has a digit, then makes sure equal-length numbers differ in
    ''' the top column. The minuend's leading digit is never passed to ApplyRegrouping, because each
    ''' case requires a longer minuend than its position; the rebuilt values go back through the
    ''' ByRef parameters.
    ''' </summary>
    Private Sub SetRegrouping(ByRef firstNumber As Long, ByRef secondNumber As Long)
        Dim minuendHundredsArray() As Integer = NumberSet.NumberToReversedArray(firstNumber)
        Dim subtrahendHundredsArray() As Integer = NumberSet.NumberToReversedArray(secondNumber)
        Dim isLeadingDigit As Boolean
        Dim borrowedFrom As Boolean
        For i As Integer = 0 To minuendHundredsArray.Length - 1
            ' Positions beyond the subtrahend's length have no digit to compare, so they are
            ' skipped entirely, including the final equal-digit check.
            If subtrahendHundredsArray.Length - 1 < i Then Continue For
            isLeadingDigit = False
            ' Marks the subtrahend's highest digit so ApplyRegrouping can keep it from becoming 0
            ' and shortening the subtrahend.
            If subtrahendHundredsArray.Length - 1 = i Then isLeadingDigit = True
            Select Case i
                Case 0
                    If minuendHundredsArray.Length > 1 Then
                        ' The ones column always starts with borrowedFrom False.
                        borrowedFrom = False
                        Me.ApplyRegrouping(Regrouping10, minuendHundredsArray(i),
                                           subtrahendHundredsArray(i), False, borrowedFrom)
                    End If
                Case 1
                    If minuendHundredsArray.Length > 2 Then
                        ' borrowedFrom is declared outside the loop, so it keeps the previous
                        ' column's value unless set here; it becomes True when the column below
                        ' was set to Yes, which makes ApplyRegrouping's No case require a strictly
                        ' larger minuend digit.
                        If Regrouping10 = Enumerations.RegroupingEnumeration.Yes Then borrowedFrom = True
                        Me.ApplyRegrouping(Regrouping100, minuendHundredsArray(i),
                                           subtrahendHundredsArray(i), isLeadingDigit, borrowedFrom)
                    End If
                Case 2
                    If minuendHundredsArray.Length > 3 Then
                        If Regrouping100 = Enumerations.RegroupingEnumeration.Yes Then borrowedFrom = True
                        Me.ApplyRegrouping(Regrouping1000, minuendHundredsArray(i),
                                           subtrahendHundredsArray(i), isLeadingDigit, borrowedFrom)
                    End If
            End Select
            'Final check if leading digits are the same
            'And leadingDigit part answer will be 0
            If minuendHundredsArray.Length > 1 Then
                If i = minuendHundredsArray.Length - 1 Then
                    If subtrahendHundredsArray.Length = minuendHundredsArray.Length Then
                        Dim m1 As Integer = minuendHundredsArray(i)
                        Dim s1 As Integer = subtrahendHundredsArray(i)
                        ' If the top digits match, as with 345 and 312, the minuend's top digit
                        ' rises to give 445; with 9 on both, the subtrahend's top digit drops to 8
                        ' instead, so the first column's answer is never 0.
                        If m1 - s1 = 0 Then
                            If minuendHundredsArray(i) < 9 Then
                                minuendHundredsArray(i) += 1
                            Else
                                subtrahendHundredsArray(i) -= 1
                            End If
                        End If
                    End If
                End If
            End If
        Next
        firstNumber = NumberSet.ReversedArrayToNumber(minuendHundredsArray)
        secondNumber = NumberSet.ReversedArrayToNumber(subtrahendHundredsArray)
    End Sub
    ''' <summary>
    ''' Adjusts one column's digits in place: No makes the minuend digit cover the subtrahend digit
    ''' (strictly, when borrowedFrom is True), Yes makes the subtrahend digit larger so the column
    ''' must borrow, and any other value changes nothing.
    ''' </summary>
    Private Sub ApplyRegrouping(ByVal regroupOption As Enumerations.RegroupingEnumeration,
                                ByRef digit1 As Integer, ByRef digit2 As Integer,
                                ByVal leadingDigitSubtrahend As Boolean,
                                ByVal borrowedFrom As Boolean)
        'Borrowed From means that subtrahend will be larger
        Dim minimumValue As Integer
        Dim maximumValue As Integer
        Select Case regroupOption
            Case Enumerations.RegroupingEnumeration.Random

            Case Enumerations.RegroupingEnumeration.No
                ' Here the minuend digit must exceed the subtrahend digit by at least 1. A 9
                ' subtrahend digit is first lowered to 8. If the gap is still too small, the digit
                ' is redrawn with Next(0, digit1), giving 0 to digit1 - 1; e.g. digit1 5 gives 0
                ' to 4. When digit1 is 0, Next(0, 0) returns 0.
                If borrowedFrom Then
                    If digit1 - digit2 < 1 Then
                        If digit2 = 9 Then digit2 = 8
                    End If
                    If digit1 - digit2 < 1 Then
                        If (digit1 + 1) < 0 Then digit1 = 0
                        digit2 = FormWorkspace.MyRandom.Next(0, digit1)
                    End If
                Else
                    ' Without a borrow below, equal digits are allowed, so only a larger
                    ' subtrahend digit is replaced; Next(0, digit1 + 1) yields 0 through digit1
                    ' inclusive.
                    If digit1 - digit2 < 0 Then
                        If (digit1 + 1) < 0 Then digit1 = 0
                        ' For a single-range subtrahend, up to 21 draws come from that range's
                        ' minimum up to, but excluding, its maximum, stopping at the first digit
                        ' not above digit1; if the 21st draw still exceeds it, the digit falls
                        ' back to 0 through digit1.
                        If m_singleDigitSubtrahend Then
                            Dim j As Integer
                            For j = 0 To 20
                                digit2 = FormWorkspace.MyRandom.Next(m_singleDigitSubtrahendMinimum, m_singleDigitSubtrahendMaximum)
                                If digit1 - digit2 > -1 Then Exit For
                                If j = 20 Then
                                    If digit1 - digit2 < 0 Then
                                        digit2 = FormWorkspace.MyRandom.Next(0, digit1 + 1)
                                    End If
                                End If
                            Next
                        Else
                            digit2 = FormWorkspace.MyRandom.Next(0, digit1 + 1)
                        End If
                    End If
                End If
                ' A zero in the subtrahend's leading position would drop a digit, so it is
                ' replaced by a value from 1 up to one less than (first digit of
                ' Subtrahend.RangeHigh minus digit1). Example: RangeHigh 999 and digit1 4 give
                ' Next(1, 5), so 1 to 4. With RangeHigh 300 and digit1 5, the bound is -2 and is
                ' reset to 2, so the digit becomes 1. A 9 in digit1 is first lowered to 8.
                If leadingDigitSubtrahend And digit2 = 0 Then
                    If digit1 = 9 Then digit1 = 8
                    minimumValue = CInt(Subtrahend.RangeHigh.ToString(System.Globalization.CultureInfo.InvariantCulture).Substring(0, 1)) - digit1
                    If minimumValue < 1 Then minimumValue = 2
                    digit2 = FormWorkspace.MyRandom.Next(1, minimumValue)
                End If
            Case Enumerations.RegroupingEnumeration.Yes
                ' Yes forces a borrow. digit1 is capped at 8 so a larger digit exists, and a
                ' subtrahend digit that does not exceed it is redrawn from digit1 + 1 to 9; e.g.
                ' digit1 4 and digit2 2 give 5 to 9. A subtrahend digit already above digit1 is
                ' kept.
                If digit1 = 9 Then digit1 = 8
                If digit1 - digit2 > -1 Then
                    maximumValue = digit1 + 1
                    If maximumValue > 10 Then maximumValue = 9
                    digit2 = FormWorkspace.MyRandom.Next(maximumValue, 10)
                End If
                If leadingDigitSubtrahend And digit2 = 0 Then digit2 = 1

        End Select
    End Sub
    ''' <summary>
    ''' Replaces all items with one solved exercise per number group, in group order; ExerciseIndex
    ''' matches the group's position, which EditItem later uses to update the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        Dim i As Integer
        Dim e As BasicSubtractionRegroupingExercise
        For i = 0 To NumberSet.Groups.Count - 1
            e = New BasicSubtractionRegroupingExercise(NumberSet.Groups(i))
            e.CalculateSolution()
            e.ExerciseIndex = i
            Items.Add(e)
        Next
    End Sub
    ''' <summary>
    ''' Writes settings, exercises and hidden values as one element. ReadElement takes each exercise
    ''' number's first attribute as the value and its second as the decimal places, so the attribute
    ''' order written by the exercise items matters.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write all properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")
        writer = MyBase.WriteElement(writer)

        'Write Items
        Dim item As BasicSubtractionRegroupingExercise
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each item In Me.Items
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement() 'Exercises

        'Write Hidden Values
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        Dim i As Integer
        ' Each hidden value becomes its own value element inside HiddenValues.
        For Each i In HiddenValues
            writer.WriteElementString("value", CStr(i))
        Next
        writer.WriteEndElement() 'HiddenValues

        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Saves only the settings, without exercises or hidden values, for ReadOptions to restore.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write all properties

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Restores what WriteElement saved. Number groups from the file are appended to
    ''' NumberSet.Groups, each with as many Numbers as its exercise element has child elements, and
    ''' hidden values are appended to HiddenValues. A Nothing iterator makes this a no-op.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
            XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

            MyBase.ReadElement(iterator)

            'Read Exercise Items
            Dim childiterator As System.Xml.XPath.XPathNodeIterator
            childiterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ' Moves onto the first Exercises element found below the current node before listing
            ' its child exercise elements.
            childiterator.MoveNext()
            childiterator = childiterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            Dim itemIterator As System.Xml.XPath.XPathNodeIterator
            If childiterator.Count > 0 Then
                Dim g As Number
                Do While childiterator.MoveNext
                    Dim nGroup As New NumberGroup()
                    itemIterator = childiterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    Do While itemIterator.MoveNext
                        g = New Number()
                        ' The value and the decimal places are taken by attribute position, not by
                        ' name.
                        itemIterator.Current.MoveToFirstAttribute()
                        g.GeneratedValue = Long.Parse(itemIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                        itemIterator.Current.MoveToNextAttribute()
                        g.DecimalPlaces = Integer.Parse(itemIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                        nGroup.Numbers.Add(g)
                        ' Moves the navigator back from the attribute to its element before the
                        ' iterator advances.
                        itemIterator.Current.MoveToParent() '4-19-08
                    Loop
                    NumberSet.Groups.Add(nGroup)
                Loop
            End If

            'Read Hidden Value List
            Dim childiterator2 As System.Xml.XPath.XPathNodeIterator
            childiterator2 = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
            ' Without a HiddenValues element, no hidden values are read.
            If childiterator2.Count > 0 Then
                childiterator2.MoveNext()
                childiterator2 = childiterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                If childiterator2.Count > 0 Then
                    Do While childiterator2.MoveNext
                        HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(childiterator2.Current.Value))
                    Loop
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores only the settings saved by WriteOptions.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
            XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

            MyBase.ReadOptions(iterator)

        End If
    End Sub
    ''' <summary>
    ''' Only exercise items of this class can be edited. After a successful edit, the answer bank
    ''' entry at the exercise's index gets the group's solution text, and True is returned; every
    ''' other case returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As MathResourceStudio7.Items.Item) As Boolean
        If Not item Is Nothing Then
            Select Case item.ItemType
                Case Enumerations.ItemTypeEnumeration.Exercise
                    Dim thisItem As BasicSubtractionRegroupingExercise = TryCast(item, BasicSubtractionRegroupingExercise)
                    If Not thisItem Is Nothing AndAlso thisItem.Edit() Then
                        AnswerBank.ChangeAnswerBank(thisItem.ExerciseIndex, thisItem.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
            End Select
        End If
        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing NumberSet, Minuend and Subtrahend with
    ''' this instance, so each is cloned separately before the result is passed through the
    ''' Clone(Object) overload and returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim t As BasicSubtractionRegrouping = DirectCast(MemberwiseClone(), BasicSubtractionRegrouping)
        t.NumberSet = DirectCast(NumberSet.Clone, NumberSet)
        t.Minuend = DirectCast(Minuend.Clone(), BasicSubtractionRegroupingMinuend)
        t.Subtrahend = DirectCast(Subtrahend.Clone(), BasicSubtractionRegroupingSubtrahend)
        t = DirectCast(Clone(t), BasicSubtractionRegrouping)
        Return t
    End Function
End Class
