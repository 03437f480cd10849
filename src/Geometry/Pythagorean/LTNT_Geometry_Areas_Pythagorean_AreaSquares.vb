' Declares the choices for the Pythagorean perimeter and area worksheets: which measure is asked,
' a bit-flag set of shapes, unit size and how fractional values are written.
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Geometry.Pythagorean
    Public Enum TaskEnumeration
        Perimeter
        Area
        PerimeterArea
    End Enum
    ''' <summary>
    ''' Shapes combine as bits, e.g. Rectangles Or LShapes = 1 + 4 = 5.
    ''' </summary>
    <Flags>
    Public Enum PolygonEnumerations
        Rectangles = 1
        Triangles = 2
        LShapes = 4
    End Enum
    Public Enum UnitSizeEnumeration
        Small
        Medium
        Large
    End Enum
    Public Enum FractionalEnumeration
        None
        Decimals
        Common
    End Enum
End Namespace
