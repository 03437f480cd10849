Namespace Geometry.Pythagorean

    Partial Public Class PythagoreanTheoremValueSet

        ''' <summary>The values ShapeType takes: the right triangle and its mirror image.</summary>
        Public Enum ShapeTypeEnumeration
            [Default]
            Alternate
        End Enum

    End Class

End Namespace
