Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Activities as the main window adds and draws them at the default settings: each number stands
''' in its own part of the picture, and a graph's names stand whole, clear of each other.
''' </summary>
Public Class LayoutCheckTests

    ''' <summary>Adds the activity to a new document and draws its first page, as the page view does.</summary>
    Private Shared Function AddAndDraw(listName As String, ByRef first As Items.Exercise) As Bitmap
        Workspace.NewDocument()
        Dim document As UDocumentView = Workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        first = DirectCast(DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet).Items(0), Items.Exercise)
        Dim page As Page = document.DocumentPages.Pages(0)
        Dim picture As New Bitmap(page.PageWidth, page.PageHeight)
        Using graphics As Graphics = Graphics.FromImage(picture)
            graphics.Clear(Color.White)
            page.Draw(graphics, 0, 0, 1.0F, False, False, document.DocumentPages.Pages.Count)
        End Using
        Return picture
    End Function

    <Fact>
    Public Sub DiamondMathNumbersStandClearOfTheLines()
        Dim first As Items.Exercise = Nothing
        Using picture = AddAndDraw("Diamond Math", first)
            Dim middle = first.Left + first.ExerciseNumberingAreaWidth + first.InnerWidth \ 2
            ' Above the product, in the top part: no line runs through where the number goes.
            Assert.True(picture.GetPixel(middle, first.Top + first.InnerHeight \ 8).GetBrightness() > 0.5)
            ' The X still crosses at the centre.
            Assert.True(picture.GetPixel(middle, first.Top + first.InnerHeight \ 2).GetBrightness() < 0.5)
        End Using
    End Sub

    <Fact>
    Public Sub SelectedDivisorsAskForTheQuotient()
        Dim divisors = NewSet(Of ExerciseSet)("Advanced Division: Selected Divisors")
        Assert.Equal("Find the quotient.", divisors.Instructions.Text)
    End Sub

    <Fact>
    Public Sub LineGraphMonthsStandTurnedUpUnderTheAxis()
        Dim first As Items.Exercise = Nothing
        Using picture = AddAndDraw("Make a Line Graph", first)
            Dim graph = DirectCast(first, MakeALineGraph.LineGraphsExercise).Graph
            Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim axis = CInt(GetType(DataGraph).GetProperty("GridBottom", flags).GetValue(graph))
            Dim january = CInt(GetType(DataGraph).GetMethod("CategoryX", flags).Invoke(graph, {0}))
            ' "January" is twelve to a 300-wide graph: it runs down from the axis, past one line.
            Dim ink = Enumerable.Range(axis + 24, 16).Any(Function(y) Enumerable.Range(january - 4, 9).Any(Function(x) picture.GetPixel(x, y).GetBrightness() < 0.5))
            Assert.True(ink)
        End Using
    End Sub

End Class
