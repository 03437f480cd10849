' Builds and holds one generated algebra word problem. ProblemIndex picks one of the Problem1000
' to Problem1045 routines, which reads GeneratedValue1 and sometimes GeneratedValue2, draws extra
' random values, and writes the wording to ProblemText and the answer to ProblemSolution. The
' caller sets the index and generated values first, then calls CalculateSolution. Wording and
' answer come from the same routine and the same numbers. WriteXml and ReadXml store and restore
' the five properties as attributes of a valueSet element, and ReadXml reads them back by
' position. Clone gives a separate copy of a value set.
Namespace Algebra
''' <summary>
''' Every field is an Integer or a String, which is what lets Clone rely on a plain memberwise copy.
''' </summary>
Public Class NumberProblemsValueSet
    Implements ICloneable

    ''' <summary>
    ''' Starts both text properties as empty strings rather than Nothing, so they read as empty
    ''' until CalculateSolution or ReadXml fills them.
    ''' </summary>
    Public Sub New()
        _problemText = String.Empty
        _problemSolution = String.Empty
    End Sub

    ''' <summary>
    ''' Chooses which routine CalculateSolution runs. Any value outside 1000 to 1045 falls back to
    ''' Problem1000. It is also the first attribute WriteXml writes and ReadXml reads.
    ''' </summary>
    Private _problemIndex As Integer
    Public Property ProblemIndex() As Integer
        Get
            Return _problemIndex
        End Get
        Set(ByVal value As Integer)
            _problemIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Wording of the problem, overwritten on every CalculateSolution call. It can contain numbers
    ''' that were drawn at random inside a routine and are not kept in any property, so it cannot be
    ''' rebuilt from the properties alone.
    ''' </summary>
    Private _problemText As String
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    ''' <summary>
    ''' Main input number for the routines. Depending on the routine it is the unknown, the answer,
    ''' a constant, a coefficient or the start of a run of consecutive numbers. Several routines
    ''' reshape it first, by rounding it to a multiple, forcing its parity or doubling it.
    ''' </summary>
    Private _generatedValue1 As Integer
    Public Property GeneratedValue1() As Integer
        Get
            Return _generatedValue1
        End Get
        Set(ByVal value As Integer)
            _generatedValue1 = value
        End Set
    End Property

    ''' <summary>
    ''' Second input, read only by Problem1000, 1001, 1002, 1003, 1005, 1018 and 1032; every other
    ''' routine ignores it.
    ''' </summary>
    Private _generatedValue2 As Integer
    Public Property GeneratedValue2() As Integer
        Get
            Return _generatedValue2
        End Get
        Set(ByVal value As Integer)
            _generatedValue2 = value
        End Set
    End Property

    ''' <summary>
    ''' Answer text: a single number, or a comma-separated list when the problem asks for several
    ''' numbers. Lists are in the order the routine writes them, which is not always smallest first.
    ''' </summary>
    Private _problemSolution As String
    Public Property ProblemSolution() As String
        Get
            Return _problemSolution
        End Get
        Set(ByVal value As String)
            _problemSolution = value
        End Set
    End Property


    ''' <summary>
    ''' Dispatches on ProblemIndex to the matching routine, which overwrites ProblemText and
    ''' ProblemSolution. GeneratedValue1 and GeneratedValue2 must be set before the call because the
    ''' routines read them. Most routines also draw fresh random values, so two calls with the same
    ''' inputs can give different wording and, in routines such as Problem1004 or Problem1014, a
    ''' different answer.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case ProblemIndex
            Case 1000
                Problem1000()
            Case 1001
                Problem1001()
            Case 1002
                Problem1002()
            Case 1003
                Problem1003()
            Case 1004
                Problem1004()
            Case 1005
                Problem1005()
            Case 1006
                Problem1006()
            Case 1007
                Problem1007()
            Case 1008
                Problem1008()
            Case 1009
                Problem1009()
            Case 1010
                Problem1010()
            Case 1011
                Problem1011()
            Case 1012
                Problem1012()
            Case 1013
                Problem1013()
            Case 1014
                Problem1014()
            Case 1015
                Problem1015()
            Case 1016
                Problem1016()
            Case 1017
                Problem1017()
            Case 1018
                Problem1018()
            Case 1019
                Problem1019()
            Case 1020
                Problem1020()
            Case 1021
                Problem1021()
            Case 1022
                Problem1022()
            Case 1023
                Problem1023()
            Case 1024
                Problem1024()
            Case 1025
                Problem1025()
            Case 1026
                Problem1026()
            Case 1027
                Problem1027()
            Case 1028
                Problem1028()
            Case 1029
                Problem1029()
            Case 1030
                Problem1030()
            Case 1031
                Problem1031()
            Case 1032
                Problem1032()
            Case 1033
                Problem1033()
            Case 1034
                Problem1034()
            Case 1035
                Problem1035()
            Case 1036
                Problem1036()
            Case 1037
                Problem1037()
            Case 1038
                Problem1038()
            Case 1039
                Problem1039()
            Case 1040
                Problem1040()
            Case 1041
                Problem1041()
            Case 1042
                Problem1042()
            Case 1043
                Problem1043()
            Case 1044
                Problem1044()
            Case 1045
                Problem1045()
            ' Any unknown index, including 0 on a new instance, silently yields a Problem1000
            ' problem rather than an error.
            Case Else
                Problem1000()
        End Select

    End Sub

    ''' <summary>
    ''' Writes one valueSet element. The integers are formatted with the invariant culture, so the
    ''' text does not depend on the machine's locale. A Nothing writer is returned unchanged without
    ''' writing anything. The same writer is returned so calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' This attribute order is what ReadXml depends on: index, text, solution, value 1,
            ' value 2.
            writer.WriteAttributeString("problemIndex", Me.ProblemIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("problemText", Me.ProblemText)
            writer.WriteAttributeString("problemSolution", Me.ProblemSolution)
            writer.WriteAttributeString("generatedValue1", Me.GeneratedValue1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("generatedValue2", Me.GeneratedValue2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Expects iterator.Current to sit on a valueSet element written by WriteXml. It walks the
    ''' attributes by position, not by name. Renamed attributes would still load, but reordered ones
    ''' would land in the wrong properties. A Nothing iterator leaves the instance untouched.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            ' The first attribute is problemIndex in WriteXml's order. Integer attributes go
            ' through MyMath.Utilities.IntegerStringToInvariantInteger, while the two text
            ' attributes are taken as they are.
            Me.ProblemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.ProblemText = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.ProblemSolution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.GeneratedValue1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.GeneratedValue2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' A memberwise copy is enough here because every field is an Integer or an immutable String,
    ''' so setting a property on the copy never changes the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim c As NumberProblemsValueSet
        c = CType(Me.MemberwiseClone, NumberProblemsValueSet)

        Return c
    End Function

#Region "Problem Calculation Functions"

    ''' <summary>
    ''' Builds "A number increased by k is s": the answer is GeneratedValue1 and k is
    ''' GeneratedValue2, written with SmallNumToWord. Example: values 7 and 5 give s = 12 and the
    ''' answer 7.
    ''' </summary>
    Private Sub Problem1000()
        Dim iNumber As Integer
        Dim iNumberAdded As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        ' Randomize reseeds Visual Basic's Rnd generator from the system timer. This routine makes
        ' no Rnd call itself, but every routine opens the same way.
        Randomize()

        iNumber = GeneratedValue1
        iNumberAdded = GeneratedValue2
        iSum = iNumber + iNumberAdded

        sWord = StringUtilities.SmallNumToWord(iNumberAdded)

        ProblemText = "A number increased by " & sWord & " is " & CStr(iSum) & ". Find the number."
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "A number decreased by k is d", where k is GeneratedValue1 and d is GeneratedValue2,
    ''' so the answer is k + d. Example: values 4 and 9 give the answer 13.
    ''' </summary>
    Private Sub Problem1001()
        Dim iOriginalNumber As Integer
        Dim iNumberSubtracted As Integer
        Dim iDifference As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumberSubtracted = GeneratedValue1
        iDifference = GeneratedValue2
        iOriginalNumber = iNumberSubtracted + iDifference

        ' Rnd returns values from 0 up to but not including 1, so Int(2 * Rnd()) is 0 or 1. Each
        ' verb is picked about half the time, and both mean the same subtraction.
        Select Case Int(2 * Rnd())
            Case 0
                sWord = "decreased"
            Case 1
                sWord = "diminished"
        End Select

        sPartialQuestion = sWord & " by " & CStr(iNumberSubtracted)

        ProblemText = "A number " & sPartialQuestion & " is " & CStr(iDifference) & ". Find the number."
        ProblemSolution = CStr(iOriginalNumber)
    End Sub
    ''' <summary>
    ''' Builds "k more than a number is s" with the answer from GeneratedValue1 and k from
    ''' GeneratedValue2. Example: values 6 and 3 give s = 9 and the answer 6.
    ''' </summary>
    Private Sub Problem1002()
        Dim iNumber As Integer
        Dim iNumberAdded As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumber = GeneratedValue1
        iNumberAdded = GeneratedValue2
        iSum = iNumberAdded + iNumber

        ' Trim drops any surrounding spaces from the words, and CapFirstChar capitalizes them
        ' because they open the sentence.
        sWord = Trim(StringUtilities.NumberToWords(iNumberAdded))
        sWord = StringUtilities.CapFirstChar(sWord)
        sPartialQuestion = sWord & " more than a number"

        ProblemText = sPartialQuestion & " is " & CStr(iSum) & ". What is the number?"
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "k less than a number is r": k comes from GeneratedValue2, r from GeneratedValue1,
    ''' and the answer is r + k. Example: GeneratedValue1 10 and GeneratedValue2 4 give the answer
    ''' 14.
    ''' </summary>
    Private Sub Problem1003()
        Dim iNumber As Integer
        Dim iNumberSubtracted As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumberSubtracted = GeneratedValue1
        iNumber = GeneratedValue2
        iSum = iNumber + iNumberSubtracted

        sWord = Trim(StringUtilities.NumberToWords(iNumber))
        sWord = StringUtilities.CapFirstChar(sWord)
        sPartialQuestion = sWord & " less than a number"

        ProblemText = sPartialQuestion & " is " & CStr(iNumberSubtracted) & ". Find the number."
        ProblemSolution = CStr(iSum)
    End Sub
    ''' <summary>
    ''' Builds "n/d of a number is p". It picks a fraction and rounds GeneratedValue1 to a multiple
    ''' of d so that n/d of it is whole. Example: GeneratedValue1 17, d 5, n 3: 17 \ 5 is 3, the
    ''' number is 15, p is 9 and the answer is 15.
    ''' </summary>
    Private Sub Problem1004()
        Dim iSum As Integer
        Dim iNumber As Integer
        Dim sPartialQuestion As String = String.Empty
        Dim iDenominator As Integer
        Dim iNumerator As Integer
        Dim nLoopCount As Integer

        Randomize()

        ' The loop retries with a new fraction while the rounded number is 0. Because \ truncates
        ' toward zero, that happens whenever GeneratedValue1 is smaller in size than d. After 51
        ' passes it stops and keeps its last result.
        While iNumber = 0
            iDenominator = MyMath.Utilities.GetRandomInteger(2, 6)
            iNumerator = MyMath.Utilities.GetRandomInteger(1, iDenominator)
            iNumber = CInt(GeneratedValue1)
            iNumber = CInt((iNumber \ iDenominator) * iDenominator)
            iSum = CInt((iNumber \ iDenominator) * iNumerator)
            nLoopCount += 1

            'to prevent infinite loops
            If nLoopCount > 50 Then
                Exit While
            End If
        End While

        ' GetFraction builds the fraction wording. Its third argument is True here and in
        ' Problem1012 and 1013, and False in Problem1025.
        sPartialQuestion = StringUtilities.GetFraction(iNumerator, iDenominator, True)

        ProblemText = sPartialQuestion & " of a number is " & CStr(iSum) & ". Find the number."
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "The sum of a number and k is s" from the same inputs as Problem1000. Example: values
    ''' 8 and 6 give s = 14 and the answer 8.
    ''' </summary>
    Private Sub Problem1005()
        Dim iNumber As Integer
        Dim iNumberAdded As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumber = GeneratedValue1
        iNumberAdded = GeneratedValue2
        iSum = iNumber + iNumberAdded

        sWord = StringUtilities.SmallNumToWord(iNumberAdded)
        sPartialQuestion = "The sum of a number and " & sWord & " is " & CStr(iSum)

        ProblemText = sPartialQuestion & ". Find the number."
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "The product of k and a number is p" with the answer GeneratedValue1 and k from
    ''' GetRandomInteger(2, 11).
    ''' </summary>
    Private Sub Problem1006()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumber = GeneratedValue1
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)

        ' A negative GeneratedValue1 makes the multiplier negative as well, so the stated product
        ' is positive. Example: -4 with multiplier 3 becomes -3 × -4 = 12, and the answer is -4.
        If MyMath.Utilities.IsNegative(iNumber) Then

            iNumberMultiplied = MyMath.Utilities.ToNegative(iNumberMultiplied)
        End If

        iProd = iNumberMultiplied * iNumber

        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied))
        sPartialQuestion = "The product of " & sWord & " and a number"

        ProblemText = sPartialQuestion & " is " & CStr(iProd) & ". What is the number?"
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "The quotient of a number and k is q", where q is GeneratedValue1, so the answer is k
    ''' × q. Example: q 5 and k 7 give 35. For a negative q, k is negated too, so -5 with k -7 still
    ''' gives 35.
    ''' </summary>
    Private Sub Problem1007()
        Dim iNumber As Integer
        Dim iNumberDivided As Integer
        Dim iQuotient As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumberDivided = GeneratedValue1

        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)

        If MyMath.Utilities.IsNegative(iNumberDivided) Then
            iNumber = MyMath.Utilities.ToNegative(iNumber)
        End If

        iQuotient = iNumber * iNumberDivided
        sWord = Trim(StringUtilities.NumberToWords(iNumber))

        sPartialQuestion = "The quotient of a number and " & sWord

        ProblemText = sPartialQuestion & " is " & CStr(iNumberDivided) & ". Find the number."
        ProblemSolution = CStr(iQuotient)
    End Sub
    ''' <summary>
    ''' Builds "k times a number is p". It rounds GeneratedValue1 to a multiple of k so the answer
    ''' is whole. Example: GeneratedValue1 20 and k 6: 20 \ 6 is 3, p is 18 and the answer is 3.
    ''' </summary>
    Private Sub Problem1008()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String
        Dim nLoopCount As Integer

        Randomize()

        ' Retries while the answer would be 0, 1 or -1. It is capped at 51 passes, after which the
        ' last values stand.
        While iProd = 0 Or iProd = 1 Or iProd = -1

            iNumber = GeneratedValue1
            iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
            iProd = iNumber \ iNumberMultiplied
            iNumber = iNumberMultiplied * iProd
            nLoopCount += 1

            'to prevent infinite loops
            If nLoopCount > 50 Then
                Exit While
            End If
        End While

        ' A multiplier of 2 is worded "Twice" instead of "Two times". Other multipliers become
        ' capitalized words followed by "times". Later routines repeat this pattern, using
        ' lowercase "twice" when it falls mid-sentence.
        If iNumberMultiplied <> 2 Then
            sWord = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iNumberMultiplied))) & " times"
        Else
            sWord = "Twice"
        End If

        sPartialQuestion = sWord & " a number"

        ProblemText = sPartialQuestion & " is " & CStr(iNumber) & ". What is the number?"
        ProblemSolution = CStr(iProd)
    End Sub
    ''' <summary>
    ''' Builds a sum of 2 to 4 consecutive integers starting at GeneratedValue1. Example: start 7
    ''' with count 3 gives 7 + 8 + 9 = 24 and the solution "7, 8, 9".
    ''' </summary>
    Private Sub Problem1009()
        Dim iNumber As Integer
        Dim iNumberOfConsecutiveNumbers As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberOfConsecutiveNumbers = MyMath.Utilities.GetRandomInteger(2, 5)

        ' Only counts 2, 3 and 4 have a branch, and each branch sets the sum and the solution list
        ' together from the same terms.
        Select Case iNumberOfConsecutiveNumbers
            Case 2
                iSum = iNumber + (iNumber + 1)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 1)
            Case 3
                iSum = iNumber + (iNumber + 1) + (iNumber + 2)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 1) & ", " & CStr(iNumber + 2)
            Case 4
                iSum = iNumber + (iNumber + 1) + (iNumber + 2) + (iNumber + 3)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 1) & ", " & CStr(iNumber + 2) & ", " & CStr(iNumber + 3)
        End Select

        sWord = Trim(StringUtilities.NumberToWords(iNumberOfConsecutiveNumbers))

        ProblemText = "The sum of " & sWord & " consecutive numbers is " & CStr(iSum) & ". What are the numbers?"
    End Sub
    ''' <summary>
    ''' Builds the same kind of sum with consecutive odd numbers that step by 2. Example:
    ''' GeneratedValue1 8 becomes 9, and with count 3 the sum is 9 + 11 + 13 = 33.
    ''' </summary>
    Private Sub Problem1010()
        Dim iNumber As Integer
        Dim iNumberOfConsecutiveNumbers As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberOfConsecutiveNumbers = MyMath.Utilities.GetRandomInteger(2, 5)

        ' An even start is bumped to the next odd value so every term stays odd. For example, -4
        ' becomes -3.
        If MyMath.Utilities.IsEven(iNumber) Then
            iNumber = iNumber + 1
        End If

        Select Case iNumberOfConsecutiveNumbers
            Case 2
                iSum = iNumber + (iNumber + 2)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2)
            Case 3
                iSum = iNumber + (iNumber + 2) + (iNumber + 4)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2) & ", " & CStr(iNumber + 4)
            Case 4
                iSum = iNumber + (iNumber + 2) + (iNumber + 4) + (iNumber + 6)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2) & ", " & CStr(iNumber + 4) & ", " & CStr(iNumber + 6)
        End Select

        sWord = Trim(StringUtilities.NumberToWords(iNumberOfConsecutiveNumbers))

        ProblemText = "The sum of " & sWord & " consecutive odd numbers is " & CStr(iSum) & ". Find the numbers."
    End Sub
    ''' <summary>
    ''' Same as the odd version but with even numbers. Example: GeneratedValue1 5 becomes 6, and
    ''' with count 2 the sum is 6 + 8 = 14.
    ''' </summary>
    Private Sub Problem1011()
        Dim iNumber As Integer
        Dim iNumberOfConsecutiveNumbers As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberOfConsecutiveNumbers = MyMath.Utilities.GetRandomInteger(2, 5)

        If Not MyMath.Utilities.IsEven(iNumber) Then
            iNumber = iNumber + 1
        End If

        Select Case iNumberOfConsecutiveNumbers
            Case 2
                iSum = iNumber + (iNumber + 2)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2)
            Case 3
                iSum = iNumber + (iNumber + 2) + (iNumber + 4)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2) & ", " & CStr(iNumber + 4)
            Case 4
                iSum = iNumber + (iNumber + 2) + (iNumber + 4) + (iNumber + 6)
                ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2) & ", " & CStr(iNumber + 4) & ", " & CStr(iNumber + 6)
        End Select

        sWord = Trim(StringUtilities.NumberToWords(iNumberOfConsecutiveNumbers))
        ProblemText = "The sum of " & sWord & " consecutive even numbers is " & CStr(iSum) & ". What are the numbers?"
    End Sub
    ''' <summary>
    ''' Builds "n/d of a number decreased by c is r". It doubles GeneratedValue1 and rounds it to a
    ''' multiple of d. Example: GeneratedValue1 9, d 4, n 3: 18 becomes 16, n/d of it is 12, and
    ''' with c = 5, r is 7 and the answer is 16.
    ''' </summary>
    Private Sub Problem1012()
        Dim iSum As Integer
        Dim iNumber As Integer
        Dim sPartialQuestion As String = String.Empty
        Dim iDenominator As Integer
        Dim iNumerator As Integer
        Dim iConstant As Integer
        Dim iDiff As Integer
        Dim nOperator As Integer
        Dim sWord As String = String.Empty
        Dim nLoopCount As Integer

        Randomize()

        While iNumber = 0
            iDenominator = MyMath.Utilities.GetRandomInteger(2, 6)
            iNumerator = MyMath.Utilities.GetRandomInteger(1, iDenominator)

            iNumber = CInt(GeneratedValue1) * 2
            iNumber = (iNumber \ iDenominator) * iDenominator

            iSum = (iNumber \ iDenominator) * iNumerator

            ' The constant takes the number's sign. For a negative number it is drawn from half
            ' the absolute value and then negated, so the constant and the number share a sign.
            If iNumber < 0 Then
                iConstant = MyMath.Utilities.GetRandomInteger(((iNumber * -1) \ 2)) + 1
                iConstant = iConstant * -1
            Else
                iConstant = MyMath.Utilities.GetRandomInteger(iNumber \ 2) + 1
            End If

            iDiff = iSum - iConstant
            nLoopCount += 1

            'to prevent infinite loops
            If nLoopCount > 50 Then
                Exit While
            End If
        End While

        ' Same coin flip as in Problem1001; the two verbs only vary the wording.
        nOperator = Int(2 * Rnd())

        Select Case nOperator
            Case 0
                sWord = "decreased"
            Case 1
                sWord = "diminished"
        End Select

        sPartialQuestion = StringUtilities.GetFraction(iNumerator, iDenominator, True)

        ProblemText = sPartialQuestion & " of a number " & CStr(sWord) & " by " & CStr(iConstant) & " is " & CStr(iDiff) & ". Find the number."
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Same construction as Problem1012, but adds the constant. Example: GeneratedValue1 9, d 4, n
    ''' 3 give 16 and 12; with c = 5 the stated result is 17 and the answer is 16.
    ''' </summary>
    Private Sub Problem1013()
        Dim iSum As Integer
        Dim iNumber As Integer
        Dim sPartialQuestion As String = String.Empty
        Dim iDenominator As Integer
        Dim iNumerator As Integer
        Dim iConstant As Integer
        Dim iAdd As Integer
        Dim nLoopCount As Integer

        Randomize()

        While iNumber = 0
            iDenominator = MyMath.Utilities.GetRandomInteger(2, 6)
            iNumerator = MyMath.Utilities.GetRandomInteger(1, iDenominator)

            iNumber = CInt(GeneratedValue1) * 2
            iNumber = (iNumber \ iDenominator) * iDenominator

            iSum = (iNumber \ iDenominator) * iNumerator

            If iNumber < 0 Then
                iConstant = MyMath.Utilities.GetRandomInteger(((iNumber * -1) \ 2)) + 1
                iConstant = iConstant * -1
            Else
                iConstant = MyMath.Utilities.GetRandomInteger(iNumber \ 2) + 1
            End If

            iAdd = iSum + iConstant
            nLoopCount += 1

            'to prevent infinite loops
            If nLoopCount > 50 Then
                Exit While
            End If
        End While

        sPartialQuestion = StringUtilities.GetFraction(iNumerator, iDenominator, True)

        ProblemText = sPartialQuestion & " of a number increased by " & CStr(iConstant) & " is " & CStr(iAdd) & ". What is the number?"
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "k times a number increased by c is s". Here c is GeneratedValue1, while k and the
    ''' answer are both drawn at random. Example: k 4, answer 7 and c 3 give s = 31.
    ''' </summary>
    Private Sub Problem1014()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iSum As Integer
        Dim iNum As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNum = GeneratedValue1
        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 13)
        iSum = iNumber * iNumberMultiplied + iNum

        If iNumber <> 2 Then
            sWord = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iNumber))) & " times"
        Else
            sWord = "Twice"
        End If

        sPartialQuestion = sWord & " a number increased by " & CStr(iNum)

        ProblemText = sPartialQuestion & " is " & CStr(iSum) & ". Find the number."
        ProblemSolution = CStr(iNumberMultiplied)
    End Sub
    ''' <summary>
    ''' Uses neither generated value. It builds "k times a number decreased by d is r" with d =
    ''' GetRandomInteger(k × m) + 1. Example: k 3, answer 5 and d 4 give r = 11.
    ''' </summary>
    Private Sub Problem1015()
        Dim iNumber As Integer
        Dim iDiff As Integer
        Dim iNumberMultiplied As Integer
        Dim iResult As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String
        Dim nOperator As Integer
        Dim sOperator As String = String.Empty

        Randomize()

        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 13)
        iDiff = MyMath.Utilities.GetRandomInteger(iNumber * iNumberMultiplied) + 1
        iResult = iNumber * iNumberMultiplied - iDiff

        If iNumber <> 2 Then
            sWord = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iNumber))) & " times"
        Else
            sWord = "Twice"
        End If

        nOperator = Int(2 * Rnd())

        Select Case nOperator
            Case 0
                sOperator = "decreased"
            Case 1
                sOperator = "diminished"
        End Select

        sPartialQuestion = sWord & " a number " & sOperator & " by " & CStr(iDiff)

        ProblemText = sPartialQuestion & " is " & CStr(iResult) & ". Find the number."
        ProblemSolution = CStr(iNumberMultiplied)
    End Sub
    ''' <summary>
    ''' Builds "c more than k times a number is s", where c is GeneratedValue1 spelled out and the
    ''' answer is random. Example: c 6, k 3 and answer 4 give s = 18.
    ''' </summary>
    Private Sub Problem1016()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iSum As Integer
        Dim iNum As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNum = GeneratedValue1

        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 13)
        iSum = iNumber * iNumberMultiplied + iNum

        sWord = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iNum)))

        If iNumber <> 2 Then
            sWord2 = Trim(StringUtilities.NumberToWords(iNumber)) & " times"
        Else
            sWord2 = "twice"
        End If

        sPartialQuestion = sWord & " more than " & sWord2 & " a number"

        ProblemText = sPartialQuestion & " is " & CStr(iSum) & ". What is the number?"
        ProblemSolution = CStr(iNumberMultiplied)
    End Sub
    ''' <summary>
    ''' Uses neither generated value. Example: multiplier 5, answer 6 and d 7 give r = 5 × 6 - 7 =
    ''' 23, worded as d less than five times a number.
    ''' </summary>
    Private Sub Problem1017()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iDiff As Integer
        Dim iResult As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 9)
        iNumber = MyMath.Utilities.GetRandomInteger(2, 13)
        iDiff = MyMath.Utilities.GetRandomInteger(iNumberMultiplied * iNumber) + 1
        iResult = iNumberMultiplied * iNumber - iDiff

        sWord = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iDiff)))

        If iNumberMultiplied <> 2 Then
            sWord2 = Trim(StringUtilities.NumberToWords(iNumberMultiplied)) & " times"
        Else
            sWord2 = "twice"
        End If

        ProblemText = sWord & " less than " & sWord2 & " a number is " & CStr(iResult) & ". Find the number."
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "the quotient of a number and k increased by a is s": a is GeneratedValue1, the
    ''' quotient is GeneratedValue2, s is their sum and the answer is k × quotient. Example: values
    ''' 3 and 4 with k 6 give s = 7 and the answer 24.
    ''' </summary>
    Private Sub Problem1018()
        Dim iNumber As Integer
        Dim iNumberDivided As Integer
        Dim iNumberAdded As Integer
        Dim iQuotient As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sPartialQuestion As String

        Randomize()

        iNumberAdded = GeneratedValue1
        iNumberDivided = GeneratedValue2

        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)
        iQuotient = iNumber * iNumberDivided
        iSum = iNumberDivided + iNumberAdded
        sWord = Trim(StringUtilities.NumberToWords(iNumber))

        sPartialQuestion = "The quotient of a number and " & sWord

        ProblemText = sPartialQuestion & " increased by " & CStr(iNumberAdded) & " is " & CStr(iSum) & ". What is the number?"
        ProblemSolution = CStr(iQuotient)
    End Sub
    ''' <summary>
    ''' The smaller number is GeneratedValue1 and the other is k times it. Example: 5 with k 3 gives
    ''' 15 and a sum of 20, so the solution is "5, 15".
    ''' </summary>
    Private Sub Problem1019()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iSum As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberMultiplied = GeneratedValue1
        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)
        iProd = iNumberMultiplied * iNumber
        iSum = iNumberMultiplied + iProd
        sWord = Trim(StringUtilities.NumberToWords(iNumber))

        ProblemText = "One number is " & sWord & " times another. Their sum is " & CStr(iSum) & ". Find the numbers."
        ProblemSolution = CStr(iNumberMultiplied) & ", " & CStr(iProd)
    End Sub
    ''' <summary>
    ''' The numbers are GeneratedValue1 + k and GeneratedValue1, and the solution lists the larger
    ''' one first. Example: 10 with k 4 gives 14 and 10, with a sum of 24.
    ''' </summary>
    Private Sub Problem1020()
        Dim iNumber As Integer
        Dim iSum As Integer
        Dim iNumberReduced As Integer
        Dim iOriginal As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberReduced = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumber = GeneratedValue1
        iOriginal = iNumber
        iNumber = iNumber + iNumberReduced
        iSum = iNumber + iOriginal
        sWord = Trim(StringUtilities.NumberToWords(iNumberReduced))

        ProblemText = "The sum of two numbers is " & CStr(iSum) & ". One number is " & sWord & " less than the other. Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iOriginal)
    End Sub
    ''' <summary>
    ''' Same pair as Problem1020, but states their product. Example: 10 with k 4 gives 14 × 10 =
    ''' 140.
    ''' </summary>
    Private Sub Problem1021()
        Dim iNumber As Integer
        Dim iProd As Integer
        Dim iNumberReduced As Integer
        Dim iOriginal As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberReduced = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumber = GeneratedValue1
        iOriginal = iNumber
        iNumber = iNumber + iNumberReduced
        iProd = iNumber * iOriginal
        sWord = Trim(StringUtilities.NumberToWords(iNumberReduced))

        ProblemText = "The product of two numbers is " & CStr(iProd) & ". One number is " & sWord & " less than the other. What are the numbers?"
        ProblemSolution = CStr(iNumber) & ", " & CStr(iOriginal)
    End Sub
    ''' <summary>
    ''' The numbers are GeneratedValue1 and GeneratedValue1 + k, smaller first. Example: 10 with k 3
    ''' gives 13 and a sum of 23.
    ''' </summary>
    Private Sub Problem1022()
        Dim iNumber As Integer
        Dim iSum As Integer
        Dim iNumberAdded As Integer
        Dim iOriginal As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberAdded = MyMath.Utilities.GetRandomInteger(2, 11)
        iOriginal = iNumber + iNumberAdded
        iSum = iNumber + iOriginal
        sWord = Trim(StringUtilities.NumberToWords(iNumberAdded))

        ProblemText = "One of two numbers is " & sWord & " more than the other. The sum of the numbers is " & CStr(iSum) & ". Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iOriginal)
    End Sub
    ''' <summary>
    ''' Builds "a times the sum of x and b times x is p", so p = a × (x + b × x). Example: x 2, a 3,
    ''' b 4 gives 3 × (2 + 8) = 30.
    ''' </summary>
    Private Sub Problem1023()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iNumberMultiplied2 As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied2 = MyMath.Utilities.GetRandomInteger(2, 11)
        iProd = iNumberMultiplied * (iNumber + iNumberMultiplied2 * iNumber)

        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied))
        sWord = StringUtilities.CapFirstChar(sWord)
        sWord2 = Trim(StringUtilities.NumberToWords(iNumberMultiplied2))

        ProblemText = sWord & " times the sum of a number and " & sWord2 & " times the number is " & CStr(iProd) & ". Find the number."
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Example: GeneratedValue1 6 and k 4 give a larger number of 24 and a sum of 30, so the
    ''' solution is "6, 24".
    ''' </summary>
    Private Sub Problem1024()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iSum As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumber = GeneratedValue1
        iProd = iNumber * iNumberMultiplied
        iSum = iNumber + iProd
        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied))

        ProblemText = "The sum of two numbers is " & CStr(iSum) & ". The larger number is " & sWord & " times the smaller number. What are the numbers?"
        ProblemSolution = CStr(iNumber) & ", " & CStr(iProd)
    End Sub
    ''' <summary>
    ''' The numbers are GeneratedValue1 rounded down to a multiple of d, and n/d of that. Example:
    ''' 14 with d 4 and n 3: 14 \ 4 is 3, giving 12 and 9 with a sum of 21. Despite its prefix, sSum
    ''' is an Integer.
    ''' </summary>
    Private Sub Problem1025()
        Dim iNumber As Integer
        Dim iNumber2 As Integer
        Dim iPart As Integer
        Dim sSum As Integer
        Dim iNum1 As Integer
        Dim iNum2 As Integer
        Dim sPartialQuestion As String = String.Empty
        Dim nLoopCount As Integer

        Randomize()

        ' Retries until both numbers are nonzero, capped at 51 passes like the other retry loops.
        While iPart = 0 Or iNumber = 0
            iNum2 = MyMath.Utilities.GetRandomInteger(2, 6)
            iNum1 = MyMath.Utilities.GetRandomInteger(1, iNum2)
            iNumber = GeneratedValue1
            iNumber2 = iNumber \ iNum2
            iNumber = iNumber2 * iNum2
            iPart = iNumber2 * iNum1
            nLoopCount += 1

            'to prevent infinite loops
            If nLoopCount > 50 Then
                Exit While
            End If
        End While


        sSum = iNumber + iPart
        sPartialQuestion = StringUtilities.GetFraction(iNum1, iNum2, False)

        ProblemText = "One of two numbers is " & sPartialQuestion & " of the other number. The sum of the numbers is " & CStr(sSum) & ". Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iPart)
    End Sub
    ''' <summary>
    ''' Builds "k times the difference of N minus a number is p" with N = GeneratedValue1 + a, so p
    ''' = GeneratedValue1 × k and the answer is a. Example: 10, a 3 and k 4 give N 13 and p 40.
    ''' </summary>
    Private Sub Problem1026()
        Dim iNumber As Integer
        Dim iNumberAdded As Integer
        Dim iNumberMultiplied As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberAdded = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumber = GeneratedValue1 + iNumberAdded
        iProd = (iNumber - iNumberAdded) * iNumberMultiplied
        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied))
        sWord = StringUtilities.CapFirstChar(sWord)

        ProblemText = sWord & " times the difference of " & CStr(iNumber) & " minus a number is " & CStr(iProd) & ". What is the number?"
        ProblemSolution = CStr(iNumberAdded)
    End Sub
    ''' <summary>
    ''' The numbers are GeneratedValue1 and GeneratedValue1 + t, and t is the stated difference. A
    ''' negative GeneratedValue1 makes t negative as well. Example: 8 and t 5 give 13 and 8, with a
    ''' sum of 21.
    ''' </summary>
    Private Sub Problem1027()
        Dim iNumber As Integer
        Dim iNumber2 As Integer
        Dim iSum As Integer
        Dim iDiff As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumber2 = MyMath.Utilities.GetRandomInteger(2, 11)
        iDiff = GeneratedValue1

        If MyMath.Utilities.IsNegative(iDiff) Then
            iNumber2 = MyMath.Utilities.ToNegative(iNumber2)
        End If

        iNumber = iDiff + iNumber2
        iSum = iDiff + iNumber
        sWord = Trim(StringUtilities.NumberToWords(iNumber2))

        ProblemText = "The sum of two numbers is " & CStr(iSum) & ". The difference of the same two numbers is " & sWord & ". Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iDiff)
    End Sub
    ''' <summary>
    ''' The smaller number is GeneratedValue1 and the larger is k × smaller + a. Example: 4, a 3 and
    ''' k 5 give 23, a difference of 19 and the solution "4, 23".
    ''' </summary>
    Private Sub Problem1028()
        Dim iNumber As Integer
        Dim iDiff As Integer
        Dim iNumberAdded As Integer
        Dim iNumberMultiplied As Integer
        Dim iOriginal As Integer
        Dim iSum As Integer
        Dim iNumberMultiplied2 As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberMultiplied = GeneratedValue1
        iNumberAdded = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied2 = MyMath.Utilities.GetRandomInteger(2, 11)
        If iNumberMultiplied < 0 Then
            ' x - x - x equals -x, so this negates the multiplier when GeneratedValue1 is
            ' negative.
            iNumberMultiplied2 = iNumberMultiplied2 - iNumberMultiplied2 - iNumberMultiplied2
        End If

        iNumber = iNumberMultiplied * iNumberMultiplied2 + iNumberAdded
        iOriginal = iNumberMultiplied
        iSum = iNumber
        iDiff = iSum - iOriginal
        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied2))

        ProblemText = "The difference of two numbers is " & CStr(iDiff) & ". The larger number is " & CStr(iNumberAdded) & " more than " & sWord & " times the smaller number. What are the numbers?"
        ProblemSolution = CStr(iOriginal) & ", " & CStr(iSum)
    End Sub
    ''' <summary>
    ''' The smaller number is GeneratedValue1 and the greater is m × smaller - r. Example: 6, r 4
    ''' and m 3 give 14 and a sum of 20, so the solution is "14, 6".
    ''' </summary>
    Private Sub Problem1029()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iNumberReduced As Integer
        Dim iOriginal As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberReduced = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iOriginal = GeneratedValue1
        iNumber = iOriginal * iNumberMultiplied - iNumberReduced
        iSum = iNumber + iOriginal
        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied))

        ProblemText = "The greater of two numbers is " & CStr(iNumberReduced) & " less than " & sWord & " times the smaller number. Their sum is " & CStr(iSum) & ". Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iOriginal)
    End Sub
    ''' <summary>
    ''' Builds "r times a number equals N less than m times the number" with m = r + s. That makes N
    ''' = x × m - x × r = x × s, and iSum holds s, the gap. Example: x 5, r 3, s 2 give m 5 and N
    ''' 10, since 3 × 5 = 25 - 10.
    ''' </summary>
    Private Sub Problem1030()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iNumberReduced As Integer
        Dim iOriginal As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iNumberReduced = MyMath.Utilities.GetRandomInteger(2, 7)
        iSum = MyMath.Utilities.GetRandomInteger(2, 5)
        iNumberMultiplied = iSum + iNumberReduced
        iOriginal = GeneratedValue1
        iNumber = iOriginal * iNumberMultiplied - iOriginal * iNumberReduced

        sWord = Trim(StringUtilities.NumberToWords(iNumberReduced))
        sWord = StringUtilities.CapFirstChar(sWord)
        sWord2 = Trim(StringUtilities.NumberToWords(iNumberMultiplied))

        ProblemText = sWord & " times a number equals " & CStr(iNumber) & " less than " & sWord2 & " times the number. What is the number?"
        ProblemSolution = CStr(iOriginal)
    End Sub
    ''' <summary>
    ''' Builds "p is equal to the product of k and some number" with the answer GeneratedValue1.
    ''' Because k takes that value's sign, p is positive. Example: -6 with k 4 gives -4 × -6 = 24.
    ''' </summary>
    Private Sub Problem1031()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iProd As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iProd = GeneratedValue1
        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)

        If MyMath.Utilities.IsNegative(iProd) Then
            iNumber = MyMath.Utilities.ToNegative(iNumber)
        End If

        iNumberMultiplied = iNumber * iProd
        sWord = Trim(StringUtilities.NumberToWords(iNumber))
        sWord2 = Trim(StringUtilities.NumberToWords(iNumberMultiplied))
        sWord2 = StringUtilities.CapFirstChar(sWord2)

        ProblemText = CStr(iNumberMultiplied) & " is equal to the product of " & sWord & " and some number. Find the number."
        ProblemSolution = CStr(iProd)
    End Sub
    ''' <summary>
    ''' Builds "the difference of a number and a is d", where d is GeneratedValue1 and a is
    ''' GeneratedValue2, so the answer is a + d. Example: values 9 and 4 give 13.
    ''' </summary>
    Private Sub Problem1032()
        Dim iNumberSubtracted As Integer
        Dim iNumberAdded As Integer
        Dim iDifference As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberSubtracted = GeneratedValue1
        iNumberAdded = GeneratedValue2
        iDifference = iNumberAdded + iNumberSubtracted

        sWord = Trim(StringUtilities.NumberToWords(iNumberAdded))

        ProblemText = "The difference of a number and " & sWord & " is equal to " & CStr(iNumberSubtracted) & ". What is the number?"
        ProblemSolution = CStr(iDifference)
    End Sub
    ''' <summary>
    ''' Builds "k is equal to the quotient of a number and q", where q is GeneratedValue1 and k
    ''' takes q's sign. The answer is k × q. Example: q 3 and k 7 give 21.
    ''' </summary>
    Private Sub Problem1033()
        Dim iNumber As Integer
        Dim iNumberDivided As Integer
        Dim iQuotient As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberDivided = GeneratedValue1
        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)

        If MyMath.Utilities.IsNegative(iNumberDivided) Then

            iNumber = MyMath.Utilities.ToNegative(iNumber)
        End If

        iQuotient = iNumber * iNumberDivided
        sWord = Trim(StringUtilities.NumberToWords(iNumber))
        sWord = StringUtilities.CapFirstChar(sWord)

        ProblemText = sWord & " is equal to the quotient of a number and " & CStr(iNumberDivided) & ". Find the number."
        ProblemSolution = CStr(iQuotient)
    End Sub
    ''' <summary>
    ''' Builds "k times x equals x plus s" with s = (k - 1) × x and x = GeneratedValue1. Example: x
    ''' 5 and k 4 give s 15, since 4 × 5 = 5 + 15.
    ''' </summary>
    Private Sub Problem1034()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberMultiplied = GeneratedValue1
        iNumber = MyMath.Utilities.GetRandomInteger(2, 11)
        iSum = (iNumber - 1) * iNumberMultiplied
        sWord = Trim(StringUtilities.NumberToWords(iNumber))

        ProblemText = "The product of " & sWord & " and some number is equal to the sum of that number and " & CStr(iSum) & ". What is the number?"
        ProblemSolution = CStr(iNumberMultiplied)
    End Sub
    ''' <summary>
    ''' The smaller number is GeneratedValue1 and the larger is k more. The stated sum is larger + 2
    ''' × smaller. Example: 6 and k 4 give 10 and a sum of 22, so the solution is "10, 6".
    ''' </summary>
    Private Sub Problem1035()
        Dim iLarger As Integer
        Dim iSmaller As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iLarger = MyMath.Utilities.GetRandomInteger(2, 11)
        iSmaller = GeneratedValue1
        iSum = 2 * iSmaller + (iSmaller + iLarger)
        sWord = Trim(StringUtilities.NumberToWords(iLarger))

        ProblemText = "One number is " & sWord & " more than another number. The sum of the larger number and twice the smaller number is " & CStr(iSum) & ". Find the numbers?"
        ProblemSolution = CStr(iSmaller + iLarger) & ", " & CStr(iSmaller)
    End Sub
    ''' <summary>
    ''' Builds "a number divided by k is q" with q = GeneratedValue1 and k carrying q's sign.
    ''' Example: q 4 and k 9 give the answer 36.
    ''' </summary>
    Private Sub Problem1036()
        Dim iNumber As Integer
        Dim iNumberDivided As Integer
        Dim iQuotient As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iQuotient = GeneratedValue1
        iNumberDivided = MyMath.Utilities.GetRandomInteger(2, 11)

        If MyMath.Utilities.IsNegative(iQuotient) Then
            iNumberDivided = MyMath.Utilities.ToNegative(iNumberDivided)
        End If

        iNumber = iNumberDivided * iQuotient
        sWord = Trim(StringUtilities.NumberToWords(iNumberDivided))

        ProblemText = "When a number is divided by " & sWord & ", the result is " & CStr(iQuotient) & ". What is the number?"
        ProblemSolution = CStr(iNumber)
    End Sub
    ''' <summary>
    ''' Builds "k times x increased by c is s", where c is GeneratedValue1 and the answer x is
    ''' random. Example: k 3, x 8 and c 5 give s = 29.
    ''' </summary>
    Private Sub Problem1037()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iNumberMultiplied2 As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty

        Randomize()

        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumber = GeneratedValue1
        iNumberMultiplied2 = MyMath.Utilities.GetRandomInteger(2, 13)
        iSum = iNumberMultiplied * iNumberMultiplied2 + iNumber

        sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied))

        ProblemText = "If the product of " & sWord & " and a number is increased by " & CStr(iNumber) & ", the result is " & CStr(iSum) & ". Find the number?"
        ProblemSolution = CStr(iNumberMultiplied2)
    End Sub
    ''' <summary>
    ''' Builds "c more than m times x equals x increased by s", where c is GeneratedValue1, so s = m
    ''' × x + c - x. Example: c 4, m 3 and x 6 give s = 16, since 4 + 18 = 6 + 16.
    ''' </summary>
    Private Sub Problem1038()
        Dim iNumber As Integer
        Dim iNumberMultiplied As Integer
        Dim iNumberMultiplied2 As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied2 = MyMath.Utilities.GetRandomInteger(2, 13)
        iSum = iNumberMultiplied * iNumberMultiplied2 + iNumber - iNumberMultiplied2

        sWord = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iNumber)))

        If iNumberMultiplied <> 2 Then
            sWord2 = Trim(StringUtilities.NumberToWords(iNumberMultiplied)) & " times"
        Else
            sWord2 = "twice"
        End If

        ProblemText = sWord & " more than " & sWord2 & " a number is equal to the number increased by " & CStr(iSum) & ". What is the number?"
        ProblemSolution = CStr(iNumberMultiplied2)
    End Sub
    ''' <summary>
    ''' The first and third of three consecutive integers starting at GeneratedValue1 sum to 2n + 2.
    ''' Example: 7 gives 16 and the solution "7, 8, 9".
    ''' </summary>
    Private Sub Problem1039()
        Randomize()
        Dim iNum As Integer
        iNum = GeneratedValue1
        Dim iSum As Integer = iNum + (iNum + 2)
        ProblemText = "The sum of the first and third of three consecutive numbers is " & CStr(iSum) & ". Find the numbers."
        ProblemSolution = CStr(iNum) & ", " & CStr(iNum + 1) & ", " & CStr(iNum + 2)
    End Sub
    ''' <summary>
    ''' States largest + k × smallest for n, n + 1, n + 2, where n is GeneratedValue1. Example: 5
    ''' with k 3 gives 7 + 15 = 22.
    ''' </summary>
    Private Sub Problem1040()
        Dim iNumber As Integer
        Dim iTwice As Integer
        Dim iSum As Integer
        Dim sResult As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iTwice = MyMath.Utilities.GetRandomInteger(2, 11)
        iSum = iNumber + 2 + iNumber * iTwice

        If iTwice <> 2 Then
            sResult = Trim(StringUtilities.NumberToWords(iTwice)) & " times"
        Else
            sResult = "twice"
        End If

        ProblemText = "The sum of the largest and " & sResult & " the smallest of three consecutive numbers is equal to " & CStr(iSum) & ". Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 1) & ", " & CStr(iNumber + 2)
    End Sub
    ''' <summary>
    ''' Forces an even start, then states k × smaller - larger for n and n + 2. Example: 7 becomes
    ''' 8, and with k 3 this gives 24 - 10 = 14.
    ''' </summary>
    Private Sub Problem1041()
        Dim iDiff As Integer
        Dim iNumber As Integer
        Dim iTwice As Integer
        Dim sResult As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        If Not MyMath.Utilities.IsEven(iNumber) Then
            iNumber = iNumber + 1
        End If

        iTwice = MyMath.Utilities.GetRandomInteger(2, 11)
        iDiff = iNumber * iTwice - (iNumber + 2)

        If iTwice <> 2 Then
            sResult = Trim(StringUtilities.NumberToWords(iTwice)) & " times"
        Else
            sResult = "twice"
        End If

        ProblemText = "Find two consecutive even integers such that " & sResult & " the smaller decreased by the larger is " & CStr(iDiff) & "."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2)
    End Sub
    ''' <summary>
    ''' Forces an odd start, then states k × larger - smaller. Example: 4 becomes 5, and with k 2
    ''' this gives 2 × 7 - 5 = 9.
    ''' </summary>
    Private Sub Problem1042()
        Dim iDiff As Integer
        Dim iNumber As Integer
        Dim iTwice As Integer
        Dim iNumber2 As Integer
        Dim sResult As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        If MyMath.Utilities.IsEven(iNumber) Then
            iNumber = iNumber + 1
        End If

        iTwice = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumber2 = iNumber + 2
        iDiff = iNumber2 * iTwice - iNumber

        If iTwice <> 2 Then
            sResult = Trim(StringUtilities.NumberToWords(iTwice)) & " times"
        Else
            sResult = "twice"
        End If

        ProblemText = "Find two consecutive odd integers such that " & sResult & " the larger decreased by the smaller is " & CStr(iDiff) & "."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2)
    End Sub
    ''' <summary>
    ''' Forces an even start so the listed n, n + 2 and n + 4 are consecutive even integers. The
    ''' stated amount is derived from k × n through iSum and iDiff.
    ''' </summary>
    Private Sub Problem1043()
        Dim iDiff As Integer
        Dim iNumber As Integer
        Dim iTwice As Integer
        Dim iSum As Integer
        Dim sResult As String = String.Empty
        Dim sResult2 As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        If Not MyMath.Utilities.IsEven(iNumber) Then
            iNumber = iNumber + 1
        End If

        iTwice = MyMath.Utilities.GetRandomInteger(2, 11)
        iSum = iTwice * iNumber - (iNumber + 4)
        iDiff = iSum - (iNumber + 2)
        sResult2 = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(iDiff)))

        If iTwice <> 2 Then
            sResult = Trim(StringUtilities.NumberToWords(iTwice)) & " times"
        Else
            sResult = "twice"
        End If

        ProblemText = sResult2 & " more than the second of three consecutive even integers is the same as the difference between the third and " & sResult & " the first. Find the numbers."
        ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + 2) & ", " & CStr(iNumber + 4)
    End Sub
    ''' <summary>
    ''' The smaller number is GeneratedValue1 and the larger is a more. The sum is m × larger + m2 ×
    ''' smaller. Example: 3, a 5, m 2 and m2 4 give 2 × 8 + 4 × 3 = 28, so the solution is "3, 8".
    ''' </summary>
    Private Sub Problem1044()
        Dim iNumber As Integer
        Dim iNumberAdded As Integer
        Dim iNumberMultiplied As Integer
        Dim iNumberMultiplied2 As Integer
        Dim iSum As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iNumber = GeneratedValue1
        iNumberAdded = MyMath.Utilities.GetRandomInteger(2, 13)
        iNumberMultiplied = MyMath.Utilities.GetRandomInteger(2, 11)
        iNumberMultiplied2 = MyMath.Utilities.GetRandomInteger(2, 11)
        iSum = iNumberMultiplied * (iNumber + iNumberAdded) + (iNumberMultiplied2 * iNumber)

        If iNumberMultiplied <> 2 Then
            sWord = Trim(StringUtilities.NumberToWords(iNumberMultiplied)) & " times"
        Else
            sWord = "twice"
        End If

        If iNumberMultiplied2 <> 2 Then
            sWord2 = Trim(StringUtilities.NumberToWords(iNumberMultiplied2)) & " times"
        Else
            sWord2 = "twice"
        End If

        ProblemText = "One number is " & CStr(iNumberAdded) & " more than another number. The sum of " & sWord & " the larger number and " & sWord2 & " the smaller is " & CStr(iSum) & ". What are the numbers?"
        ProblemSolution = CStr(iNumber) & ", " & CStr(iNumber + iNumberAdded)
    End Sub
    Private Sub Problem1045()
        Dim iTotal As Integer
        Dim iLargest As Integer
        Dim iSmallest As Integer
        Dim iMiddle As Integer
        Dim iFactor As Integer
        Dim iGap As Integer
        Dim sWord As String = String.Empty
        Dim sWord2 As String = String.Empty

        Randomize()

        iSmallest = GeneratedValue1
        ' A zero smallest value is replaced by 2. Otherwise the largest, which is the factor times
        ' the smallest, would also be 0.
        If iSmallest = 0 Then
            iSmallest = 2
        End If
        iFactor = MyMath.Utilities.GetRandomInteger(5, 11)
        iGap = MyMath.Utilities.GetRandomInteger(6, 8)

        ' A negative smallest value makes the factor negative too, so the largest is positive. For
        ' example, -3 with factor -5 gives a largest of 15.
        If MyMath.Utilities.IsNegative(iSmallest) Then
            iFactor = MyMath.Utilities.ToNegative(iFactor)
        End If

        ' Example: smallest 3, factor 5, gap 6 gives middle 9, largest 15 and total 27; the
        ' solution lists smallest, middle, largest.
        iLargest = iFactor * iSmallest
        iMiddle = iSmallest + iGap
        iTotal = iSmallest + iMiddle + iLargest

        If iFactor <> 2 Then
            sWord = Trim(StringUtilities.NumberToWords(iFactor)) & " times"
        Else
            sWord = "twice"
        End If

        sWord2 = Trim(StringUtilities.NumberToWords(iGap))

        ProblemText = "The sum of three numbers is " & CStr(iTotal) & ". The largest number is " & sWord & " the smallest, and the smallest is " & sWord2 & " less than the middle number. Find the numbers."
        ProblemSolution = CStr(iSmallest) & ", " & CStr(iMiddle) & ", " & CStr(iLargest)
    End Sub


#End Region

End Class
End Namespace
