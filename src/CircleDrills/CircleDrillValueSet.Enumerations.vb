Namespace CircleDrills

    Partial Public Class CircleDrillValueSet

        ''' <summary>The values Operation takes (0 to 3).</summary>
        Public Enum CircleDrillNumOperation
            Addition
            Subtraction
            Multiplication
            Division
        End Enum

    End Class

    ''' <summary>The operation of a circle drill, in the order of CircleDrillValueSet.Operation.</summary>
    Public Enum OperationType
        Add
        Subtract
        Multiply
        Divide
    End Enum

End Namespace
