Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.GraphPaper

''' <summary>
''' Issue 24, items 5 to 7: Angles' Measure task and the table drills' operands after Save As, Close
''' and Open, and where XY Graphs draws its axis numbers.
''' </summary>
Public Class ActivityOptionsFollowUpTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub AnglesMeasureTaskEditsToTheMeasureAfterReopening()
        Dim angles = NewSet(Of Angles)("Angles")
        angles.Task = AnglesTaskEnumeration.Measure
        angles.ExerciseSetUpdate()
        Dim reopened = Reopen(Of Angles)()
        Answer("AnglesEditor", Sub(f)
                                   DirectCast(f, AnglesEditor).TextBox1.Text = "100"
                                   f.DialogResult = DialogResult.OK
                               End Sub)
        Assert.True(reopened.EditItem(reopened.Items(0)))
        Assert.Equal("100" & Chr(186), reopened.ValueSets(0).Solution)
    End Sub

    <Theory>
    <InlineData("Table Drill Addition", "Addend1", "Addend2")>
    <InlineData("Table Drill Subtraction", "Minuend", "Subtrahend")>
    <InlineData("Table Drill Multiplication", "Factor1", "Factor2")>
    <InlineData("Table Drill Division", "Dividend", "Divisor")>
    Public Sub TableDrillKeepsItsOperandsOrderAndRangesAfterReopening(listName As String, first As String, second As String)
        Dim drill = NewSet(Of TableDrill)(listName)
        Dim operand1 As Object = CallByName(drill, first, CallType.Get), operand2 As Object = CallByName(drill, second, CallType.Get)
        operand1.RangeLow = 3 : operand1.RangeHigh = 7 : operand1.Order = OrderEnumeration.Ascending
        operand2.RangeLow = 2 : operand2.RangeHigh = 6 : operand2.Order = OrderEnumeration.Descending
        drill.ExerciseSetGenerate()
        Dim reopened = Reopen(Of TableDrill)()
        operand1 = CallByName(reopened, first, CallType.Get) : operand2 = CallByName(reopened, second, CallType.Get)
        Assert.Equal({3, 7, OrderEnumeration.Ascending, 2, 6, OrderEnumeration.Descending},
                     {operand1.RangeLow, operand1.RangeHigh, operand1.Order, operand2.RangeLow, operand2.RangeHigh, operand2.Order})
    End Sub

End Class
