Namespace Fractions

    Partial Public Class Fraction

        ''' <summary>
        ''' The fraction a label shows; a part showing no number ("#") counts as 0.
        ''' </summary>
        Public Sub New(ByVal label As Components.XFractionLabel)
            If label Is Nothing Then Return
            Long.TryParse(label.Numerator.Text, Numerator)
            Long.TryParse(label.Denominator.Text, Denominator)
            Dim whole As Decimal
            If Decimal.TryParse(label.CardinalNumber.Text, whole) Then CardinalNumber = CLng(whole)
        End Sub

    End Class

End Namespace
