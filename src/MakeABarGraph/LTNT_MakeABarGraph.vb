' Declares bar graph choices for point order, graph kind, coordinate labels and line style. The
' members match those in GraphPaper, but the types are distinct, so moving a value between
' namespaces needs a cast.
#Region " Make a Bar Graph "
Namespace MakeABarGraph

    Public Enum GraphingOrderEnumeration
        Ascending
        Descending
    End Enum

    Public Enum GraphingCoordinatesEnumeration
        Line
        Bar
        XY
    End Enum

    Public Enum GraphingCoordinateStyleEnumeration
        Numbers
        Letters
    End Enum

    Public Enum GraphingLineStyleEnumeration
        Solid
        Dots
    End Enum

End Namespace
#End Region
