' Declares the two task choices for polygon worksheets, Identify and IdentifySidesVertices.
#Region " Polygons "
Namespace Geometry

    Public Enum PolygonsTaskEnumeration
        Identify
        IdentifySidesVertices
    End Enum

End Namespace
#End Region
