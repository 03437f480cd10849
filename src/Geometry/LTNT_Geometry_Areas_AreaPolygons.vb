' Declares the choices for polygon perimeter and area worksheets: level, unit size, which measure
' is asked, fractional format and a bit-flag set of polygon kinds.
Namespace Geometry
    ''' <summary>
    ''' Members carry explicit values 3, 6 and 9, so casting a level to Integer gives those numbers,
    ''' not 0 to 2.
    ''' </summary>
    Public Enum AreaLevelEnumeration
        LevelOne = 3
        LevelTwo = 6
        LevelThree = 9
    End Enum
    Public Enum PerimeterAreaUnitSizeEnumeration
        Small
        Medium
        Large
    End Enum
    Public Enum PerimeterAreaTaskEnumeration
        Perimeter
        Area
        PerimeterArea
    End Enum
    Public Enum PerimeterAreaFractionalEnumeration
        None
        Decimals
        Common
    End Enum
    ''' <summary>
    ''' The ten kinds each own one bit from 1 to 512, so selecting all of them gives 1023.
    ''' </summary>
    <Flags>
    Public Enum PerimeterAreaPolygonEnumerations
        Rectangles = 1
        RightTriangles = 2
        EquilateralTriangles = 4
        IsoscelesTriangles = 8
        ScaleneTriangles = 16
        LShapes = 32
        UShapes = 64
        TShapes = 128
        Parallelograms = 256
        Trapezoids = 512
    End Enum

End Namespace
