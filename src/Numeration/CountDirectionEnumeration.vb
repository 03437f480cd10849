Namespace Numeration

    ''' <summary> Direction of a count: Direction 0 counts up, 1 counts down (CountUpDown.GenerateNewData). </summary>
    Public Enum CountDirectionEnumeration
        Up = 0
        Down = 1
    End Enum

End Namespace
