' Declares number line choices for placement points and shown values. Members count from 0, so
' casting Two gives 0 and Ten gives 5.
Namespace NumberLines

    Public Enum NumberOfPlacementPointsEnumeration
        Two
        Four
        Five
        Six
        Eight
        Ten
    End Enum

    Public Enum DisplayedValuesEnumeration
        FirstLast
        Random2
        Random3
        Random4
    End Enum
End Namespace
