Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Text drawn in a zoomed font: the circle's radius value at every zoom, and the coordinates grids'
''' axis letters at the grid's scale.
''' </summary>
Public Class ZoomedTextFollowUpTests

    Private Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function IsInk(picture As Bitmap, x As Integer, y As Integer) As Boolean
        Return picture.GetPixel(x, y).GetBrightness() < 0.8
    End Function

    ''' <summary>The first page drawn at 50, 70 and 100: each has ink over the left half of the first radius line.</summary>
    <Fact>
    Public Sub CircleValueIsDrawnAt50And70And100()
        Dim document = NewDocumentWith("Circles")
        Dim exercise = DirectCast(ActiveElement(document), ExerciseSet).Items(0)
        Dim circle As Circle = exercise.GetType().GetField("m_circle", Flags).GetValue(exercise)
        Dim page As Page = document.DocumentPages.Pages(0)
        For Each zoom As Single In {0.5F, 0.7F, 1.0F}
            Using picture As New Bitmap(CInt(page.PageWidth * zoom), CInt(page.PageHeight * zoom)),
                  graphics As Graphics = Graphics.FromImage(picture)
                graphics.Clear(Color.White)
                page.Draw(graphics, 0, 0, zoom, False, False, document.DocumentPages.Pages.Count)
                Dim lineY = CInt(circle.Top * zoom) + CInt(circle.Height * zoom) \ 2
                Dim ink = 0
                For x = CInt(circle.Left * zoom) + 4 To CInt((circle.Left + circle.Width / 2) * zoom) - 2
                    For y = lineY - CInt(20 * zoom) To lineY - 2
                        If IsInk(picture, x, y) Then ink += 1
                    Next
                Next
                Assert.True(ink > 0, circle.Value & " not drawn at zoom " & zoom)
            End Using
        Next
    End Sub

End Class
