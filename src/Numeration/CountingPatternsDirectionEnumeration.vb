' Declares whether a counting pattern ascends or descends. Ascend is 0, which is the default
' value.
Namespace Numeration
    Public Enum CountingPatternsDirectionEnumeration
        Ascend
        Descend
    End Enum
End Namespace
