' Declares the choices for volume and surface-area worksheets on solids: difficulty level, unit
' size, which measure is asked, how fractional values are written and which solids to include.
Namespace Geometry
    Public Enum CubesTaskDifficultyEnumeration
        Level1
        Level2
        Level3
    End Enum
    Public Enum VolumeUnitSizeEnumeration
        Small
        Medium
        Large
    End Enum
    Public Enum VolumeTaskEnumeration
        Volume
        SurfaceArea
        Both
    End Enum
    Public Enum VolumeFractionalEnumeration
        None
        Decimals
        Common
    End Enum
    ''' <summary>
    ''' Solids combine as bits, e.g. Cylinders Or Spheres = 2 + 8 = 10.
    ''' </summary>
    <Flags>
    Public Enum SolidObjectEnumerations
        RectangularPrisms = 1
        Cylinders = 2
        Cones = 4
        Spheres = 8
        TriangularPrisms = 16
    End Enum
End Namespace
