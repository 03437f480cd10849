' Declares whether a probability is written as a decimal, a percent or a fraction.
#Region " Probability with Marbles "
Namespace Probability

    Public Enum ProbabilityFormatEnumeration
        IsDecimal
        IsPercent
        IsFraction
    End Enum

End Namespace
#End Region
