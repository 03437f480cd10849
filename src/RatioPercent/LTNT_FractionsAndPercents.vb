' Declares which value kinds ratio conversion tasks display, and whether a ratio compares a part
' to the whole or to another part.
Namespace RatioPercent

    Public Enum RatioConversionsDisplayedValuesEnumeration
        Percent
        Decimals
        Fraction
        Ratio
        Mixed
    End Enum

    Public Enum RatioConversionsRatioAsEnumeration
        PartToWhole
        PartToPart
    End Enum

End Namespace
