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

End Namespace
