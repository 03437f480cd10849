Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' The page as the main window builds and draws it: exercise text at every zoom, numbers beside
''' their exercises, design elements, wrapped text, the background and the activities' pictures.
''' </summary>
Public Class PageDrawingTests

    ''' <summary>The first page drawn as the page view draws it, on white.</summary>
    Private Shared Function DrawFirstPage(document As UDocumentView, zoom As Single) As Bitmap
        Dim page As Page = document.DocumentPages.Pages(0)
        ' The bitmap is the page size scaled by zoom, so a page 850 wide at zoom 0.5 is 425 pixels
        ' wide.
        Dim picture As New Bitmap(CInt(page.PageWidth * zoom), CInt(page.PageHeight * zoom))
        Using graphics As Graphics = Graphics.FromImage(picture)
            ' The bitmap is cleared to white first, so any dark pixel came from the page's own
            ' drawing.
            graphics.Clear(Color.White)
            page.Draw(graphics, 0, 0, zoom, False, False, document.DocumentPages.Pages.Count)
        End Using
        Return picture
    End Function

    Private Shared Function IsInk(picture As Bitmap, x As Integer, y As Integer) As Boolean
        ' Brightness runs from 0 for black to 1 for white. Anything under half counts as ink.
        Return picture.GetPixel(x, y).GetBrightness() < 0.5
    End Function

    ''' <summary>
    ''' This gathers the items of every element segment with that data element index, across all
    ''' section segments and columns of the first page only. The list is empty if the element is not
    ''' laid out on page 1.
    ''' </summary>
    Private Shared Function ItemsOf(document As UDocumentView, elementIndex As Integer) As List(Of Items.Item)
        Dim found As New List(Of Items.Item)
        For Each segment As PageSectionSegment In document.DocumentPages.Pages(0).SectionSegments
            For Each column As PageSectionColumn In segment.Columns
                For Each elementSegment As PageElementSegment In column.ElementSegments
                    If elementSegment.DataElementIndex = elementIndex Then found.AddRange(elementSegment.Items)
                Next
            Next
        Next
        Return found
    End Function

    <Fact>
    Public Sub ExerciseNumbersAreDrawnAtEveryZoom()
        Dim document = NewDocumentWith("Basic Addition")
        Dim number = DirectCast(DirectCast(ActiveElement(document), ExerciseSet).Items(0), Items.Exercise).ExerciseNumber
        ' The zooms include values that are not round, such as 0.7 and 1.23, so positions scaled
        ' by zoom are rounded in different ways.
        For Each zoom As Single In {0.5F, 0.7F, 1.0F, 1.23F, 1.5F}
            Using picture = DrawFirstPage(document, zoom)
                Dim ink As Integer
                ' The number's rectangle is in page units and is scaled by zoom. Both ends of each
                ' loop are inclusive.
                For x = CInt(number.Left * zoom) To CInt((number.Left + number.Width) * zoom)
                    For y = CInt(number.Top * zoom) To CInt((number.Top + number.Height) * zoom)
                        If IsInk(picture, x, y) Then ink += 1
                    Next
                Next
                Assert.True(ink > 0, "no number drawn at zoom " & zoom)
            End Using
        Next
    End Sub

    Private Shared Sub AssertNumbersBesideTheirExercises(document As UDocumentView)
        For Each exercise As Items.Exercise In DirectCast(ActiveElement(document), ExerciseSet).Items
            Assert.NotEqual(0, exercise.ExerciseNumber.Width)
            ' The number's right edge must meet the end of the numbering width. For example, an
            ' exercise at Left 50 with numbering width 30 needs the number to end at 80.
            Assert.Equal(exercise.Left + exercise.ExerciseNumberingWidth, exercise.ExerciseNumber.Left + exercise.ExerciseNumber.Width)
        Next
    End Sub

    <Fact>
    Public Sub NumbersStandBesideTheirExercisesAfterGenerateAndUndo()
        Dim document = NewDocumentWith("Basic Addition")
        ' The layout is checked after a fresh generation and again after Undo restores the earlier
        ' state.
        document.GenerateSet()
        AssertNumbersBesideTheirExercises(document)
        document.Undo()
        AssertNumbersBesideTheirExercises(document)
    End Sub

    <Fact>
    Public Sub TitleGroupAndPictureAreLaidOutOnThePage()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        document.AddDesignElement("Title Group")
        ' A non-empty list means the element just added was laid out on the first page.
        Assert.NotEmpty(ItemsOf(document, ActiveElement(document).Index))
        document.AddDesignElement("Picture")
        Assert.IsType(Of ImageElement)(ActiveElement(document))
        Assert.NotEmpty(ItemsOf(document, ActiveElement(document).Index))
    End Sub

    <Fact>
    Public Sub TextBlockWrapsInItsColumn_AndAnEmptyOneShowsNoWord()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        document.AddDesignElement("Text Block")
        Dim textBlock = DirectCast(ActiveElement(document), TextElement)
        Dim text = "Add the numbers in each exercise and write the answer below the line. Fractions must be written in their simplest form. Check every answer twice before you hand in the worksheet."
        textBlock.Text = text
        document.RefreshNoElementsAndBuild()
        Dim lines = ItemsOf(document, textBlock.Index).Cast(Of Items.TextLineItem)().Select(Function(line) line.Text).ToList()
        ' The text is longer than one column line, so it must wrap into several line items.
        Assert.True(lines.Count > 1)
        ' Joining the lines with no separator and trimming must give the text back exactly, so
        ' wrapping neither drops nor adds any character.
        Assert.Equal(text, String.Concat(lines).Trim())

        textBlock.Text = String.Empty
        document.RefreshNoElementsAndBuild()
        ' An empty text still yields exactly one line item. Single fails on zero or on several
        ' items, and that one line must be blank.
        Assert.Equal(String.Empty, ItemsOf(document, textBlock.Index).Cast(Of Items.TextLineItem)().Single().Text.Trim())
    End Sub

    <Fact>
    Public Sub AWordProblemNarrowedToItsCellGetsTallerAsItWraps()
        Dim document = NewDocumentWith("Word Problems: Addition")
        Dim problem = DirectCast(DirectCast(ActiveElement(document), ExerciseSet).Items(0), Items.Exercise)
        ' A width of 5000 lets the problem lay out wide, and 200 forces it to wrap, so the inner
        ' height must grow.
        problem.ReCalculateDimensions(5000)
        Dim oneLine = problem.InnerHeight
        problem.ReCalculateDimensions(200)
        Assert.True(problem.InnerHeight > oneLine)
    End Sub

    <Fact>
    Public Sub EachBackgroundStretchChoiceFillsItsOwnArea()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        Dim settings = document.DocumentPages.PrintSettings
        ' The printable area is inset by 25 on every side of the page.
        settings.PrintableAreaLeft = 25
        settings.PrintableAreaTop = 25
        settings.PrintableAreaWidth = document.DocumentPages.PageWidth - 50
        settings.PrintableAreaHeight = document.DocumentPages.PageHeight - 50
        Dim background = document.DocumentData.Properties.MyBackgroundProperties
        ' A 200 × 200 black image makes any pixel it covers count as ink.
        background.MyBackgroundImage = New Bitmap(200, 200)
        Using graphics As Graphics = Graphics.FromImage(background.MyBackgroundImage)
            graphics.Clear(Color.Black)
        End Using
        background.Visible = True
        ' Page corner, inside the printable area only, inside the margins.
        Dim expected = {({False, True, True}), ({False, False, True}), ({True, True, True})}
        ' The points are (5,5) outside the printable area, (35,35) just inside it, and (60,60)
        ' further in. Choice 1 covers the printable area, choice 2 only the inner region, and
        ' choice 3 the whole page.
        For choice = 1 To 3
            background.Stretch = choice
            ' The page is rebuilt after each Stretch change, before it is drawn.
            document.RefreshNoElementsAndBuild()
            Using picture = DrawFirstPage(document, 1.0F)
                Assert.Equal(expected(choice - 1), {IsInk(picture, 5, 5), IsInk(picture, 35, 35), IsInk(picture, 60, 60)})
            End Using
        Next
    End Sub

    <Fact>
    Public Sub CountedPicturesStartBesideTheNumbers()
        For Each listName In {"Count How Many", "Pictorial Addition"}
            Dim document = NewDocumentWith(listName)
            Dim exercises = DirectCast(ActiveElement(document), ExerciseSet).Items
            Dim black As New Bitmap(16, 16)
            Using graphics As Graphics = Graphics.FromImage(black)
                graphics.Clear(Color.Black)
            End Using
            For Each exercise As Object In exercises
                ' The two activity types differ, so the picture is set late-bound through Object.
                exercise.Picture = black
            Next
            Dim first = DirectCast(exercises(0), Items.Exercise)
            ' Pictures must begin at the edge of the numbering area. At Top + 8, inside the
            ' 16-pixel black picture, the pixel just left of that edge must be white and the one
            ' just right of it black.
            Dim picturesLeft = first.Left + first.ExerciseNumberingAreaWidth
            Using picture = DrawFirstPage(document, 1.0F)
                Assert.False(IsInk(picture, picturesLeft - 1, first.Top + 8), listName)
                Assert.True(IsInk(picture, picturesLeft + 1, first.Top + 8), listName)
            End Using
        Next
    End Sub

End Class
