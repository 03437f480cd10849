Namespace ConsumerMath
    ''' <summary>One shopping problem a teacher may switch on or off in the problem selector.</summary>
    Public Class ShoppingProblem
        Public Property Active As Boolean = True
        Public Property Value As String = String.Empty
        Public Property Index As Integer
    End Class

    ''' <summary>Word helpers of the shopping items.</summary>
    Public Module ShoppingUtilities
        ''' <summary>"an" before a vowel, otherwise "a".</summary>
        Public Function GetArticle(ByVal word As String) As String
            If Not String.IsNullOrEmpty(word) AndAlso "aeiouAEIOU".IndexOf(word.Chars(0)) >= 0 Then Return "an"
            Return "a"
        End Function

        Public Function NumberToWords(ByVal number As Integer) As String
            Return WordProblems.ProblemUtilities.NumberToWords(number).Trim
        End Function
    End Module
End Namespace
