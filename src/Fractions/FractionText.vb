Imports System.Globalization

Namespace Fractions

    Partial Public Class Fraction

        ''' <summary>"2 3/4", "3/4" when the cardinal number is 0, "2" when there is no fraction part.</summary>
        Public Overrides Function ToString() As String
            ' A whole number or a zero numerator shows the cardinal number alone, so 2 0/4 shows
            ' "2". Numbers are formatted in the current culture, unlike the invariant XML form.
            If Numerator = 0 OrElse Denominator = 0 Then Return CardinalNumber.ToString(CultureInfo.CurrentCulture)
            Dim part As String = String.Format(CultureInfo.CurrentCulture, "{0}/{1}", Numerator, Denominator)
            ' A sign kept on the numerator shows as "-1/3". With AllowCardinalNumberZero set, the
            ' result is "0 3/4" instead of "3/4".
            If CardinalNumber = 0 AndAlso Not AllowCardinalNumberZero Then Return part
            Return CardinalNumber.ToString(CultureInfo.CurrentCulture) & " " & part
        End Function

        ''' <summary>The value in hundredths: 3/8 gives 37.5.</summary>
        Public Function ToPercent() As Decimal
            Return ToDecimal() * 100D
        End Function

        ''' <summary>Compares values: 1/2 and 2/4 are equal.</summary>
        Private Shared Function Compare(ByVal f1 As Fraction, ByVal f2 As Fraction) As Integer
            ' Cross-multiplies the two values. ImproperDenominator is always positive, so the
            ' result's sign gives the order of the values: 1/2 against 2/4 compares 4 with 4,
            ' which is equal.
            Return (f1.ImproperNumerator() * f2.ImproperDenominator()).CompareTo(f2.ImproperNumerator() * f1.ImproperDenominator())
        End Function

        Public Shared Operator =(ByVal f1 As Fraction, ByVal f2 As Fraction) As Boolean
            If f1 Is Nothing OrElse f2 Is Nothing Then Return f1 Is f2
            ' Compares the stored parts, not the values, so 1/2 = 2/4 is False even though neither
            ' is < or > the other. Two Nothing values are equal, and a single Nothing is not equal
            ' to anything.
            Return f1.CardinalNumber = f2.CardinalNumber AndAlso f1.Numerator = f2.Numerator AndAlso f1.Denominator = f2.Denominator
        End Operator

        Public Shared Operator <>(ByVal f1 As Fraction, ByVal f2 As Fraction) As Boolean
            Return Not f1 = f2
        End Operator

        Public Shared Operator <(ByVal f1 As Fraction, ByVal f2 As Fraction) As Boolean
            Return Compare(f1, f2) < 0
        End Operator

        Public Shared Operator >(ByVal f1 As Fraction, ByVal f2 As Fraction) As Boolean
            Return Compare(f1, f2) > 0
        End Operator

    End Class

End Namespace
