Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.CircleDrills
Imports ZallaLor.MathResourceStudio7.Geometry

''' <summary>
''' The pictures the program keeps in itself as metafiles (clock faces, the circle drill's wheel, the
''' polygons) draw their lines where the activities put their hands, numbers and answers.
''' </summary>
Public Class MetafileResourcesTests

    Private Shared Function Paint(size As Integer, draw As Action(Of Graphics)) As Bitmap
        Dim bmp As New Bitmap(size, size)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            draw(g)
        End Using
        Return bmp
    End Function

    ''' <summary>Dark pixels within the given distances of the centre of a square bitmap.</summary>
    Private Shared Function Ink(bmp As Bitmap, fromRadius As Double, toRadius As Double) As Integer
        Dim c As Double = bmp.Width / 2
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                Dim r As Double = Math.Sqrt((x - c) ^ 2 + (y - c) ^ 2)
                If r >= fromRadius AndAlso r <= toRadius AndAlso bmp.GetPixel(x, y).R < 128 Then Ink += 1
            Next
        Next
    End Function

    Private Shared Function InkAt(bmp As Bitmap, x As Integer, y As Integer) As Boolean
        For dy As Integer = -2 To 2
            For dx As Integer = -2 To 2
                If bmp.GetPixel(x + dx, y + dy).R < 128 Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub ClockFacesShowTheirMarksAndNumbersUnderTheHands()
        For face As Integer = 0 To 3
            Dim clock As New AnalogClock(0, 0, 0) With {.ClockFace = face, .Diameter = 200}
            Dim bmp = Paint(200, Sub(g) clock.Draw(g, 1, 0, 0, New StringFormat(), False, False))
            Assert.True(InkAt(bmp, 190, 100), "face " & face & ": hour mark at 3")
            ' Standard (0) and Roman (2) have minute marks; Minimal (1) and No Minute Ticks (3) don't.
            Assert.Equal(face = 0 OrElse face = 2, InkAt(bmp, 110, 7))
            ' Numbers on all but the minimal face.
            Assert.Equal(face <> 1, Ink(bmp, 40, 72) > 0)
        Next
    End Sub

    <Fact>
    Public Sub CircleDrillWheelHasSpokesBetweenItsNumbers()
        Dim drill = NewSet(Of CircleDrillAddition)("Circle Drill Addition")
        Dim exercise = DirectCast(drill.Items(0), CircleDrillExercise)
        Dim d As Integer = exercise.Diameter
        Dim bmp = Paint(d, Sub(g) exercise.Draw(g, exercise.Left + exercise.ExerciseNumberingAreaWidth, exercise.Top, 1, New StringFormat(), False, False))
        ' The numbers sit at 18 + 36k degrees, so a spoke runs at 0 degrees (3 o'clock) between them.
        Assert.True(InkAt(bmp, d \ 2 + CInt(d * 0.3), d \ 2))
        Assert.True(InkAt(bmp, d - 4, d \ 2))
    End Sub

    <Fact>
    Public Sub EveryPolygonOfTheActivityDrawsItsOutline()
        Dim polygons = NewSet(Of Polygons)("Polygons")
        Dim bmps As New Dictionary(Of String, Bitmap)
        For Each item As PolygonItem In polygons.PolygonItems
            Dim shape As New Polygon With {.Name = item.Name, .Width = 200, .Height = 200}
            shape.AcquireMetaImage()
            bmps(item.Name) = Paint(200, Sub(g) shape.Draw(g, 1, 0, 0, New StringFormat()))
            Assert.True(Ink(bmps(item.Name), 0, 200) > 0, item.Name)
        Next
        ' The square's left side but not its middle; the regular pentagon's top corner, which the
        ' irregular one (whose name ends the same way) lacks.
        Assert.True(InkAt(bmps("Square"), 20, 100))
        Assert.False(InkAt(bmps("Square"), 100, 100))
        Assert.True(InkAt(bmps("Regular Pentagon"), 100, 19))
        Assert.False(InkAt(bmps("Irregular Pentagon"), 100, 19))
    End Sub

End Class
