Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Text drawn in a zoomed font: the circle's radius value at every zoom, and the coordinates grids'
''' axis letters at the grid's scale.
''' </summary>
Public Class ZoomedTextTests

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

    ''' <summary>The ink of the "x" and "y" drawn at 70, 150 and 300 (print) is the ink at 100 times the zoom squared, within a factor 2.</summary>
    <Theory>
    <InlineData("Cartesian Coordinates: Four Quadrants")>
    <InlineData("Cartesian Coordinates: Single Quadrant")>
    <InlineData("Plot Lines")>
    <InlineData("Graph Lines in Slope-Intercept Form")>
    Public Sub AxisLettersScaleWithTheGrid(listName As String)
        Dim exercise = DirectCast(ActiveElement(NewDocumentWith(listName)), ExerciseSet).Items(0)
        Dim grid = exercise.GetType().GetField("m_coordinatesGrid", Flags).GetValue(exercise)
        Dim inkAt = Function(zoom As Single)
                        Dim ink = 0
                        Using picture As New Bitmap(CInt((grid.Width + 80) * zoom), CInt((grid.Height + 80) * zoom)),
                              graphics As Graphics = Graphics.FromImage(picture), format As New StringFormat()
                            graphics.Clear(Color.White)
                            grid.DrawXYLabels(graphics, CInt((grid.Left - 40) * zoom), CInt((grid.Top - 40) * zoom), zoom, format, False, False)
                            For x = 0 To picture.Width - 1
                                For y = 0 To picture.Height - 1
                                    If IsInk(picture, x, y) Then ink += 1
                                Next
                            Next
                        End Using
                        Return ink
                    End Function
        Dim ink100 As Integer = inkAt(1.0F)
        Assert.True(ink100 > 0)
        For Each zoom As Single In {0.7F, 1.5F, 3.0F}
            Assert.InRange(inkAt(zoom) / ink100, zoom * zoom / 2, zoom * zoom * 2)
        Next
    End Sub

End Class
