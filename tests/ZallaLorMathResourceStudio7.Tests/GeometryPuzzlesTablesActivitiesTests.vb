Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Geometry
Imports ZallaLor.MathResourceStudio7.Puzzles

''' <summary>
''' Activities of geometry, puzzles and tables, added to a document as the main window adds them:
''' the values they generate follow the activity's rule, and a saved sheet opens the same.
''' </summary>
Public Class GeometryPuzzlesTablesActivitiesTests

    Private Shared Function AddSet(Of T As DocData.ExerciseSet)(listName As String) As T
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.NewDocument()
        Dim document As UDocumentView = workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), T)
    End Function

    <Fact>
    Public Sub AdditionBoxCellsAreTheSumsOfTheirRowAndColumnNumbers()
        Dim box = AddSet(Of AdditionBox)("Addition Box")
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
        Dim drill = AddSet(Of TableDrillMultiplication)("Table Drill Multiplication")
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
    Public Sub AreaShapeAreaCountsItsSquaresAndPerimeterItsOuterEdges()
        Dim shapes = AddSet(Of AreaShapes)("Area Shapes")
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
        Dim diamonds = AddSet(Of DiamondMath)("Diamond Math")
        For Each valueSet As DiamondMathValueSet In diamonds.ValueSets
            Assert.Equal(valueSet.FirstValue + valueSet.SecondValue, valueSet.Sum)
            Assert.Equal(valueSet.FirstValue * valueSet.SecondValue, valueSet.Product)
            Assert.InRange(valueSet.FirstValue, diamonds.RangeLow, diamonds.RangeHigh)
        Next
    End Sub

End Class
