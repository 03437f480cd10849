' Holds one compound-interest problem: it computes the balance and interest from principal, rate,
' time and compounding, then formats them into the problem text and a solution chosen by SolveFor.
' CreateQuestion must run after the inputs and ProblemTemplate are set, because it fills
' ProblemText, Solution, Balance and Interest. The XML methods store only ProblemText and
' Solution, so a reloaded set can be shown but not recomputed from its numbers.
Imports System.Xml
Imports System.Xml.XPath

Namespace ConsumerMath

Public Class CompoundInterestValueSet

    Implements ICloneable


#Region "*** Properties ***"
    Public Property ItemIndex() As Integer
    Public Property SolveFor() As Integer
    Public Property ProblemTemplate() As String = String.Empty
    Public Property ProblemText() As String = String.Empty

    'Item Specific Properties
    Public Property Time() As Decimal
    Public Property Principal() As Decimal
    Public Property PrincipalShowCents() As Boolean
    Public Property Rate() As Decimal
    Public Property Interest() As Decimal
    Public Property Balance() As Decimal
    Public Property Solution() As String = String.Empty
    Public Property CompoundingRate() As Integer
#End Region

    Public Sub CreateQuestion()
        Dim interestString As String = String.Empty
        Dim principalString As String = String.Empty
        Dim rateString As String = String.Empty
        Dim timeString As String = String.Empty
        Dim balanceString As String = String.Empty
        Dim compoundRateString As String = String.Empty
        Dim periods As Integer = 0

        ' periods must not be zero, because the next step divides the rate by it.
        periods = CompoundInterestUtilities.GetNumberOfPeriods(Me.CompoundingRate)


        ' Rate is a percentage, so 6 becomes 0.06.
        Dim i As Decimal = CDec(Me.Rate * 0.01)

        'If just doing annually, then just use interestRate*0.01
        'Multiply by period trick from T1
        Dim rate As Decimal = New Decimal((((1 + (i / periods)) ^ periods) - 1))

        ' The effective annual rate (1 + i/n)^n − 1 is compounded yearly over Time. For example,
        ' Rate 6 with 12 periods, Principal 1000 and Time 2 gives Balance ≈ 1127.16 and Interest ≈
        ' 127.16. The ^ operator works in Double, and the result is converted back to Decimal.
        Me.Balance = New Decimal(Me.Principal * (1 + rate) ^ Me.Time)

        Me.Interest = Me.Balance - Me.Principal

        ' Only the principal's cents depend on this flag; interest and balance always show two
        ' decimals.
        If (Me.PrincipalShowCents) Then
            principalString = FormatCurrency(Me.Principal, 2)
        Else
            principalString = FormatCurrency(Me.Principal, 0)
        End If

        compoundRateString = CompoundInterestUtilities.GetCompoundRate(Me.CompoundingRate)

        ' Time is written out in words with a year word from StringUtilities, not as a bare
        ' number.
        timeString = StringUtilities.SmallNumToWord(Me.Time) & " " & StringUtilities.TimePluralityYears(Me.Time)
        rateString = Me.Rate & "%"
        interestString = FormatCurrency(Me.Interest, 2)
        balanceString = FormatCurrency(Me.Balance, 2)


        Me.ProblemText = CompoundInterestUtilities.GetProblemText(principalString, rateString, timeString, _
                    interestString, balanceString, compoundRateString, Me.ProblemTemplate)

        ' SolveFor selects which formatted string is the answer. Values outside 0–4 leave Solution
        ' as it was.
        Select Case Me.SolveFor
            Case 0
                Me.Solution = interestString
            Case 1
                Me.Solution = principalString
            Case 2
                Me.Solution = timeString
            Case 3
                Me.Solution = rateString
            Case 4
                Me.Solution = balanceString
        End Select

    End Sub


#Region "*** IO ***"
    ''' <summary>
    ''' Writes ProblemText and Solution as attributes of a valueSet element; a Nothing writer writes
    ''' nothing.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If (writer IsNot Nothing) Then
            writer.WriteStartElement("valueSet")

            'This writes an attribute
            writer.WriteAttributeString("problemText", Me.ProblemText)

            'This writes an attribute
            writer.WriteAttributeString("solution", Me.Solution)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attribute names are matched case-insensitively, and itemText is accepted as a synonym for
    ''' problemText. The iterator's current node should be the valueSet element.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
        If (myIterator IsNot Nothing) Then

            'If we need to, next loop thru everything else
            myIterator.Current.MoveToFirstAttribute()
            Dim name As String = myIterator.Current.Name.ToLowerInvariant()
            If name = "itemText".ToLowerInvariant() OrElse name = "problemText".ToLowerInvariant() Then
                Me.ProblemText = myIterator.Current.Value
            ElseIf name = "solution".ToLowerInvariant() Then
                Me.Solution = myIterator.Current.Value
            End If
            'Get any other attributes
            Do While myIterator.Current.MoveToNextAttribute()
                name = myIterator.Current.Name.ToLowerInvariant()
                If name = "itemText".ToLowerInvariant() OrElse name = "problemText".ToLowerInvariant() Then
                    Me.ProblemText = myIterator.Current.Value
                ElseIf name = "solution".ToLowerInvariant() Then
                    Me.Solution = myIterator.Current.Value
                End If
            Loop
        End If
    End Sub
#End Region


#Region "*** Clone ***"
    'Specific to each Value Set
    Public Function Clone() As Object Implements ICloneable.Clone
        ' A memberwise copy is enough because every field is a value type or an immutable string.
        Dim compoundInterestValueSet As CompoundInterestValueSet = CType(Me.MemberwiseClone, CompoundInterestValueSet)

        Return compoundInterestValueSet
    End Function
#End Region

End Class
End Namespace
