' Builds the filled arrowhead cap for number line ends, sized from the pen width, the output
' device and the zoom factor.
Imports System.Drawing.Drawing2D

Namespace NumberLines
Module NumberLineUtilities
    Public Function GetAdjustableArrowHeadCap(lineWidth As Integer, toPrinter As Boolean, zoom As Single) As AdjustableArrowCap
        Dim arrowHead As AdjustableArrowCap = Nothing
        Dim arrowHeadWidth As Single
        Dim arrowHeadHeight As Single
        ' GDI+ scales cap dimensions by the pen width, so wider pens take smaller factors. Width 4
        ' with 3.5 gives about 14 units across, compared with 10 for width 2 with 5.
        Select Case lineWidth
            Case Is = 1
                ' Only width 1 tells printer from screen apart. Widths of 0, or above 4, fall to
                ' the Else sizes.
                If toPrinter Then
                    arrowHeadWidth = 7
                    arrowHeadHeight = 9
                Else
                    arrowHeadWidth = 5
                    arrowHeadHeight = 6
                End If
            Case Is = 2
                arrowHeadWidth = 5
                arrowHeadHeight = 6
            Case Is = 3
                arrowHeadWidth = 4
                arrowHeadHeight = 4
            Case Is = 4
                arrowHeadWidth = 3.5
                arrowHeadHeight = 3
            Case Else
                arrowHeadWidth = 7
                arrowHeadHeight = 9
        End Select
        ' Zoom is applied after the size is chosen. For example, width 2 at zoom 1.5 gives a 7.5
        ' by 9 cap.
        arrowHeadWidth = arrowHeadWidth * zoom
        arrowHeadHeight = arrowHeadHeight * zoom
        arrowHead = New AdjustableArrowCap(arrowHeadWidth, arrowHeadHeight, True)
        Return arrowHead
    End Function
End Module
End Namespace
