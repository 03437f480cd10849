' Declares graph paper choices for point order, graph kind, coordinate labels and line style.
' MakeABarGraph and MakeALineGraph declare same-named but separate types.
#Region " Graph Paper "
Namespace GraphPaper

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
