Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.GraphPaper

''' <summary>
''' Angles' Measure task and the table drills' operands after Save As, Close and Open, and where
''' XY Graphs draws its axis numbers.
''' </summary>
Public Class ActivityOptionsTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub AnglesMeasureTaskEditsToTheMeasureAfterReopening()
        Dim angles = NewSet(Of Angles)("Angles")
        ' Task is set and ExerciseSetUpdate is applied before reopening, so the Measure task has
        ' to be read back from the saved document.
        angles.Task = AnglesTaskEnumeration.Measure
        angles.ExerciseSetUpdate()
        Dim reopened = Reopen(Of Angles)()
        Answer("AnglesEditor", Sub(f)
                                   DirectCast(f, AnglesEditor).TextBox1.Text = "100"
                                   f.DialogResult = DialogResult.OK
                               End Sub)
        Assert.True(reopened.EditItem(reopened.Items(0)))
        ' The key is the typed 100 followed directly by the single sign character the activity
        ' appends.
        Assert.Equal("100" & Chr(186), reopened.ValueSets(0).Solution)
    End Sub

    <Theory>
    <InlineData("Table Drill Addition", "Addend1", "Addend2")>
    <InlineData("Table Drill Subtraction", "Minuend", "Subtrahend")>
    <InlineData("Table Drill Multiplication", "Factor1", "Factor2")>
    <InlineData("Table Drill Division", "Dividend", "Divisor")>
    Public Sub TableDrillKeepsItsOperandsOrderAndRangesAfterReopening(listName As String, first As String, second As String)
        Dim drill = NewSet(Of TableDrill)(listName)
        ' CallByName fetches each operand property by the name given in InlineData, so one test
        ' covers the four drills' differently named operands.
        Dim operand1 As Object = CallByName(drill, first, CallType.Get), operand2 As Object = CallByName(drill, second, CallType.Get)
        ' Distinct ranges, 3–7 against 2–6, and opposite orders mean that a swap of the two
        ' operands, or of either one's bounds, would not compare equal.
        operand1.RangeLow = 3 : operand1.RangeHigh = 7 : operand1.Order = OrderEnumeration.Ascending
        operand2.RangeLow = 2 : operand2.RangeHigh = 6 : operand2.Order = OrderEnumeration.Descending
        drill.ExerciseSetGenerate()
        Dim reopened = Reopen(Of TableDrill)()
        ' The operands are fetched again from the reopened set, because the earlier ones belong to
        ' the drill from before reopening.
        operand1 = CallByName(reopened, first, CallType.Get) : operand2 = CallByName(reopened, second, CallType.Get)
        Assert.Equal({3, 7, OrderEnumeration.Ascending, 2, 6, OrderEnumeration.Descending},
                     {operand1.RangeLow, operand1.RangeHigh, operand1.Order, operand2.RangeLow, operand2.RangeHigh, operand2.Order})
    End Sub

    ''' <summary>
    ''' Draws the first graph at 3 times with white grid lines, with and without its numbers: the
    ''' pixels that differ are the numbers' ink, which must keep off every grid line and inside the
    ''' border.
    ''' </summary>
    <Fact>
    Public Sub XYGraphNumbersStandClearOfTheirLinesAndInsideTheBorder()
        Dim graphs = NewSet(Of XYGraphs)("XY Graphs")
        ' Grid lines drawn white on the white-cleared picture mean that a number's ink falling on
        ' a line still differs between the two drawings, so the checks below can see it.
        graphs.GraphLineColor = Color.White
        Dim draw = Function(numbers As Boolean)
                       graphs.XVisible = numbers : graphs.YVisible = numbers
                       graphs.Refresh()
                       ' Graph is read after each Refresh, so each drawing uses what that Refresh
                       ' produced, drawn at three times its size and offset by its own left and
                       ' top.
                       Dim graph = DirectCast(graphs.Items(0), XYGraphsExercise).Graph
                       Dim picture As New Bitmap(graph.Width * 3, graph.Height * 3)
                       Using g = Graphics.FromImage(picture), format As New StringFormat()
                           g.Clear(Color.White)
                           graph.Draw(g, graph.Left * 3, graph.Top * 3, 3, format, False, False)
                       End Using
                       Return picture
                   End Function
        Dim withNumbers = draw(True), without = draw(False)
        ' Integer division: a GraphSize of 100 would give 300 \ 10 = 30 pixels a square, and the
        ' grid's 300 pixels would end 3 pixels, one unit at scale 3, before the picture's right
        ' edge.
        Dim size = 3 * graphs.GraphSize \ 10, x0 = withNumbers.Width - 3 - 10 * size ' 10 by 10 squares, 1 unit to the right
        Dim ink = 0
        For x = 0 To withNumbers.Width - 1
            For y = 0 To withNumbers.Height - 1
                If withNumbers.GetPixel(x, y) = without.GetPixel(x, y) Then Continue For
                ink += 1
                Assert.InRange(x, x0 + 1, x0 + 10 * size - 1)
                Assert.InRange(y, 1, 10 * size - 1)
                ' A pixel whose offset from the grid's left is a whole number of squares lies on a
                ' vertical line; the next check does the same for horizontal lines.
                Assert.NotEqual(0, (x - x0) Mod size)
                Assert.NotEqual(0, y Mod size)
            Next
        Next
        ' With no differing pixel, every check above would pass untried, so some ink must be
        ' found.
        Assert.True(ink > 0)
    End Sub

End Class
