Namespace ConsumerMath
    ''' <summary>One shopping problem a teacher may switch on or off in the problem selector.</summary>
    Public Class ShoppingProblem
        Public Property Active As Boolean = True
        Public Property Value As String = String.Empty
        Public Property Index As Integer
    End Class

    ''' <summary>Word and money helpers of the shopping problems. Rates are percents (8 is 8%).</summary>
    Public Module ShoppingUtilities
        ''' <summary>"an" before a vowel, otherwise "a".</summary>
        Public Function GetArticle(ByVal word As String) As String
            If Not String.IsNullOrEmpty(word) AndAlso "aeiouAEIOU".IndexOf(word.Chars(0)) >= 0 Then Return "an"
            Return "a"
        End Function

        Public Function NumberToWords(ByVal number As Integer) As String
            Return WordProblems.ProblemUtilities.NumberToWords(number).Trim
        End Function

        Public Function ToCurrencyString(ByVal value As Decimal) As String
            Return FormatCurrency(value, 2)
        End Function

        Public Function ToPercentString(ByVal rate As Decimal) As String
            Return rate.ToString("0.##", Globalization.CultureInfo.CurrentCulture) & "%"
        End Function

        ''' <summary>The items as words with their prices, e.g. "a notebook at $1.25 each, two pencils at $0.30 each and three erasers at $0.45 each".</summary>
        Public Function GetItemsString(ByVal items As MyCollections.TCollection(Of ShoppingItem)) As String
            Dim parts As New List(Of String)
            For Each item As ShoppingItem In items
                parts.Add(item.ItemString & " at " & FormatCurrency(item.UnitPrice, 2) & " each")
            Next
            If parts.Count < 2 Then Return String.Join(String.Empty, parts)
            Return String.Join(", ", parts.GetRange(0, parts.Count - 1)) & " and " & parts(parts.Count - 1)
        End Function

        Public Function CalculateTotalItemsCost(ByVal items As MyCollections.TCollection(Of ShoppingItem)) As Decimal
            Dim total As Decimal
            For Each item As ShoppingItem In items
                total += item.UnitPrice * item.Quantity
            Next
            Return total
        End Function

        Public Function CalculateSalesTax(ByVal rate As Decimal, ByVal cost As Decimal) As Decimal
            Return Math.Round(cost * rate / 100D, 2, MidpointRounding.AwayFromZero)
        End Function

        Public Function CalculateDiscount(ByVal rate As Decimal, ByVal cost As Decimal) As Decimal
            Return Math.Round(cost * rate / 100D, 2, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>The smallest usual note above the cost (1, 2, 5, 10, 20, 50, ... 1000), then the next whole hundred.</summary>
        Public Function CalculateAmountPaid(ByVal cost As Decimal) As Decimal
            For Each amount As Decimal In {1D, 2D, 5D, 10D, 20D, 50D, 100D, 200D, 500D, 1000D}
                If amount > cost Then Return amount
            Next
            Return (Decimal.Floor(cost / 100D) + 1D) * 100D
        End Function

        Public Function CalculateChange(ByVal cost As Decimal, ByVal amountPaid As Decimal) As Decimal
            Return amountPaid - cost
        End Function
    End Module
End Namespace
