Namespace Fractions

    ''' <summary>The element the general settings of a fractions activity are saved under.</summary>
    Public Enum PropertyFullScope
        General
    End Enum

    ''' <summary>
    ''' What a grid exercise asks: write the fraction the shaded grid shows (the fraction is the
    ''' answer), or shade the grid for the fraction (the shading is the answer).
    ''' </summary>
    Public Enum FractionGridsTaskType
        CreateSymbolicRepresentation
        IdentifyFraction
    End Enum

End Namespace
