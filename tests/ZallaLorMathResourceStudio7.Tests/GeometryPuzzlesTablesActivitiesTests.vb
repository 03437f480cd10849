Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Geometry
Imports ZallaLor.MathResourceStudio7.Puzzles

''' <summary>
''' Activities of geometry, puzzles and tables, created by class name as the document creates them:
''' the values they generate follow the activity's rule, and what they write they read back.
''' </summary>
Public Class GeometryPuzzlesTablesActivitiesTests

    ''' <summary>Creates the activity by its class name, as the document does, then loads and generates it.</summary>
    Private Shared Function AddSet(Of T As DocData.ExerciseSet)(className As String) As T
        Dim activity = DirectCast(Activator.CreateInstance(GetType(FormWorkspace).Assembly.GetType("ZallaLor.MathResourceStudio7." & className)), T)
        activity.Load()
        activity.ExerciseSetGenerate()
        Return activity
    End Function

    <Fact>
    Public Sub AdditionBoxCellsAreTheSumsOfTheirRowAndColumnNumbers()
        Dim box = AddSet(Of AdditionBox)("Puzzles.AdditionBox")
        Assert.Equal(box.NumberOfExercises, box.ValueSets.Count)
        For Each valueSet As AdditionBoxValueSet In box.ValueSets
            Dim table = valueSet.ValuesTable
            Dim hidden As Integer = 0
            For r As Integer = 1 To table.Size - 1
                For c As Integer = 1 To table.Size - 1
                    Assert.Equal(table.Cell(r, 0).Value + table.Cell(0, c).Value, table.Cell(r, c).Value)
                    If table.Cell(r, c).Hidden Then hidden += 1
                Next
            Next
            Assert.True(hidden > 0)
        Next
    End Sub

    <Fact>
    Public Sub MultiplicationTableDrillCellsAreProducts()
        Dim drill = AddSet(Of TableDrillMultiplication)("TableDrillMultiplication")
        Assert.Equal(drill.NumberOfExercises, drill.Items.Count)
        For Each exercise As TableDrillMultiplicationExercise In drill.Items
            Dim table = exercise.MyValuesTable
            For r As Integer = 1 To table.Rows - 1
                For c As Integer = 1 To table.Columns - 1
                    Assert.Equal(table.Cells(r * table.Columns).Value * table.Cells(c).Value, table.Cells(r * table.Columns + c).Value)
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub TableDrillReadsBackTheTablesItWrites()
        Dim drill = AddSet(Of TableDrillMultiplication)("TableDrillMultiplication")
        Dim text As New Text.StringBuilder
        Using writer = Xml.XmlWriter.Create(text)
            drill.WriteElement(writer)
        End Using
        Dim iterator = New Xml.XPath.XPathDocument(New IO.StringReader(text.ToString())).CreateNavigator().SelectChildren(Xml.XPath.XPathNodeType.Element)
        iterator.MoveNext()
        Dim opened As New TableDrillMultiplication
        opened.ReadElement(iterator)
        opened.SetupAfterOpen(600)

        Assert.Equal(drill.Items.Count, opened.Items.Count)
        For i As Integer = 0 To drill.Items.Count - 1
            Dim written = DirectCast(drill.Items(i), TableExercise).MyValuesTable.Cells
            Dim read = DirectCast(opened.Items(i), TableExercise).MyValuesTable.Cells
            Assert.Equal(written.Select(Function(c) c.Value), read.Select(Function(c) c.Value))
        Next
    End Sub

    <Fact>
    Public Sub AreaShapeAreaCountsItsSquaresAndPerimeterItsOuterEdges()
        Dim shapes = AddSet(Of AreaShapes)("Geometry.AreaShapes")
        For Each valueSet As AreaShapesValueSet In shapes.ValueSets
            Dim n As Integer = valueSet.AreaSize
            Dim cells As New HashSet(Of Integer)
            For Each part As String In valueSet.VisibleCells.Split("|"c)
                cells.Add(CInt(part))
            Next
            Dim edges As Integer = 0
            For Each index As Integer In cells
                Dim r As Integer = index \ n, c As Integer = index Mod n
                If r = 0 OrElse Not cells.Contains(index - n) Then edges += 1
                If r = n - 1 OrElse Not cells.Contains(index + n) Then edges += 1
                If c = 0 OrElse Not cells.Contains(index - 1) Then edges += 1
                If c = n - 1 OrElse Not cells.Contains(index + 1) Then edges += 1
            Next
            Assert.Equal(CStr(cells.Count), valueSet.Area)
            Assert.Equal(edges, valueSet.Perimeter)
        Next
    End Sub

    <Fact>
    Public Sub DiamondMathSumAndProductMatchTheTwoNumbers()
        Dim diamonds = AddSet(Of DiamondMath)("Puzzles.DiamondMath")
        For Each valueSet As DiamondMathValueSet In diamonds.ValueSets
            Assert.Equal(valueSet.FirstValue + valueSet.SecondValue, valueSet.Sum)
            Assert.Equal(valueSet.FirstValue * valueSet.SecondValue, valueSet.Product)
            Assert.InRange(valueSet.FirstValue, diamonds.RangeLow, diamonds.RangeHigh)
        Next
    End Sub

    <Fact>
    Public Sub CircleDrillAdditionRingAnswersAreTheTargetPlusEachValue()
        Dim drill = AddSet(Of CircleDrills.CircleDrillAddition)("CircleDrills.CircleDrillAddition")
        Assert.NotEmpty(drill.ValueSets)
        For Each valueSet As CircleDrills.CircleDrillValueSet In drill.ValueSets
            Assert.NotEmpty(valueSet.MyRingValues)
            For i As Integer = 0 To valueSet.MyRingValues.Count - 1
                Assert.Equal(valueSet.Target + valueSet.MyRingValues(i), valueSet.MySolutions(i))
            Next
        Next
    End Sub

    ''' <summary>
    ''' The answer key of a slope-intercept grid, built, sized, placed and drawn as its exercise does it,
    ''' is the part of y = slope × x + intercept inside the grid: on a grid whose axes differ, and for a
    ''' line that leaves the grid through its top on the side of x below zero (rising) or above it (falling).
    ''' </summary>
    <Fact>
    Public Sub SlopeInterceptKeyIsThePartOfItsLineInsideTheGrid()
        ' x axis maximum, y axis maximum, slope, intercept, and the x range of the line inside the grid
        For Each c In {({10, 5, 1, 2, -8, 4}), ({7, 7, 1, 9, -8, -1}), ({7, 7, -1, 9, 1, 8})}
            Dim grid As New Coordinates.SlopeInterceptGrid
            grid.Build(New Coordinates.SlopeInterceptValueSet With {.XAxisMaxValue = c(0), .YAxisMaxValue = c(1), .Slope = c(2), .Intercept = c(3)})
            ' One unit is 20 page units: the longer side of the grid is divided into gridSize.
            grid.Refresh(New Font("Arial", 8), Color.Black, Color.Red, 20 * (2 * Math.Max(c(0), c(1)) + 2), True, Color.Silver, Color.DimGray, Color.DimGray, True)
            grid.SetLocationLeft(40)
            grid.SetLocationTop(40)
            Dim centreX As Integer = 40 + 20 * (c(0) + 1), centreY As Integer = 40 + 20 * (c(1) + 1)
            Dim inkLeft As Integer = Integer.MaxValue, inkRight As Integer = Integer.MinValue
            Using picture As New Bitmap(600, 600), g As Graphics = Graphics.FromImage(picture), format As New StringFormat
                g.Clear(Color.White)
                grid.Draw(g, 0, 0, 1.0F, format, True, False)
                For x As Integer = 0 To picture.Width - 1
                    For y As Integer = 0 To picture.Height - 1
                        Dim p = picture.GetPixel(x, y)
                        If p.R > 200 AndAlso p.G < 100 AndAlso p.B < 100 Then
                            Assert.InRange(y, 38, centreY + 20 * (c(1) + 1) + 2)
                            Assert.InRange(Math.Abs((centreY - y) - (c(2) * (x - centreX) + 20 * c(3))) / Math.Sqrt(2), 0, 2.5)
                            inkLeft = Math.Min(inkLeft, x) : inkRight = Math.Max(inkRight, x)
                        End If
                    Next
                Next
            End Using
            Assert.InRange(inkLeft, centreX + 20 * c(4) - 3, centreX + 20 * c(4) + 3)
            Assert.InRange(inkRight, centreX + 20 * c(5) - 3, centreX + 20 * c(5) + 3)
        Next
    End Sub

    ''' <summary>A copy made by Clone is moved and restyled on its own, leaving the original where it was.</summary>
    <Fact>
    Public Sub ClonesMoveAndRestyleApartFromTheirOriginals()
        Dim shapeLine As New ShapeLine
        Dim shapeCopy = DirectCast(shapeLine.Clone(), ShapeLine)
        shapeCopy.Line.AdjustLocationLeft(15)
        shapeCopy.Label.AdjustLocationLeft(15)
        shapeCopy.Label.Color = Color.Red
        Assert.Equal(0.0F, shapeLine.Line.X1)
        Assert.Equal(0, shapeLine.Label.Left)
        Assert.NotEqual(Color.Red, shapeLine.Label.Color)

        ' A fraction line as the Fraction Line element sets it up: 2 units in fifths, numbered.
        Dim fractionLine As New Items.FractionLineItem(Color.Black, Color.Black, 400, 1)
        fractionLine.Setup(0, 0, 2, 0, 5, True, New Font("Arial", 10))
        Dim drawn = DrawnInk(fractionLine)
        Dim lineCopy = DirectCast(fractionLine.Clone(), Items.FractionLineItem)
        lineCopy.AdjustLocationLeft(30)
        lineCopy.AdjustLocationTop(40)
        Assert.Equal(drawn, DrawnInk(fractionLine))
    End Sub

    ''' <summary>The points an item inks when drawn on a white page at zoom 1.</summary>
    Private Shared Function DrawnInk(item As Items.Item) As List(Of Point)
        Dim ink As New List(Of Point)
        Using picture As New Bitmap(500, 120), g As Graphics = Graphics.FromImage(picture), format As New StringFormat
            g.Clear(Color.White)
            item.Draw(g, 0, 0, 1.0F, format, False, False)
            For x As Integer = 0 To picture.Width - 1
                For y As Integer = 0 To picture.Height - 1
                    If picture.GetPixel(x, y).GetBrightness() < 0.5F Then ink.Add(New Point(x, y))
                Next
            Next
        End Using
        Return ink
    End Function

End Class
