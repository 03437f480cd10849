Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' How an activity lays out its exercises in the column, opens its font dialog, and keeps its
''' shuffled order through a save and an open; each activity added as the main window adds it.
''' </summary>
Public Class LayoutTests
    Inherits DialogAnsweringTests

    Private Shared Function AddActivity(listName As String) As UDocumentView
        Workspace.NewDocument()
        Dim document As UDocumentView = Workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        Return document
    End Function

    Private Shared Function ActiveSet(document As UDocumentView) As ExerciseSet
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet)
    End Function

    ''' <summary>
    ''' Counting Patterns' tables are wider than a quarter of the column; a word problem's text is
    ''' wider than the whole column until the activity fits it to its cell.
    ''' </summary>
    <Theory>
    <InlineData("Counting Patterns")>
    <InlineData("Word Problems: Addition")>
    Public Sub NoTwoExercisesOverlapAtTheDefaultFourPerRow(listName As String)
        Dim document = AddActivity(listName)
        Dim activity = ActiveSet(document)
        Assert.Equal(4, activity.ExercisesPerRow)
        For Each a As Items.Item In activity.Items
            Assert.True(a.Width > 0)
            For Each b As Items.Item In activity.Items
                If a IsNot b AndAlso a.PageNumber = b.PageNumber AndAlso a.Top < b.Top + b.Height AndAlso b.Top < a.Top + a.Height Then
                    Assert.True(a.Left + a.Width <= b.Left OrElse b.Left + b.Width <= a.Left, $"{a.Left}+{a.Width} overlaps {b.Left}+{b.Width}")
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A fraction word problem is cut into lines of its cell's width: the problem, the gap and the
    ''' answer take more than three lines' height.
    ''' </summary>
    <Fact>
    Public Sub AFractionWordProblemWrapsInsideItsCell()
        Dim activity = ActiveSet(AddActivity("Word Problems: Fractions Addition"))
        For Each problem As Items.Item In activity.Items
            Assert.True(problem.Height > 3 * activity.Appearance.MyFont.Height, $"height {problem.Height}")
        Next
    End Sub

    ''' <summary> Counting Patterns' tables fit one to a row, so numbering by column counts down that column. </summary>
    <Fact>
    Public Sub NumberingByColumnFollowsTheRowsThatFitted()
        Dim document = AddActivity("Counting Patterns")
        Dim activity = ActiveSet(document)
        activity.Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByColumn
        document.RefreshActiveElementAndBuild()
        Dim numbers = activity.Items.Cast(Of Items.Exercise)().Select(Function(e) e.ExerciseNumberValue).ToList()
        Assert.Equal(Enumerable.Range(1, activity.Items.Count).ToList(), numbers)
    End Sub

    Private Shared Function Solutions(activity As ExerciseSet) As List(Of String)
        Return activity.Items.Cast(Of Items.Exercise)().Select(Function(e) e.AcquireStringSolution()).ToList()
    End Function

    <Fact>
    Public Sub ShuffledExponentsOpenInTheShuffledOrder()
        Dim document = AddActivity("Exponents")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Dim generated = Solutions(ActiveSet(document))
            Do
                document.ShuffleSet()
            Loop While Solutions(ActiveSet(document)).SequenceEqual(generated)
            Dim shuffled = Solutions(ActiveSet(document))
            Assert.True(document.Save())
            Workspace.CloseActiveDocument()

            Workspace.OpenDocument(path, False)
            Assert.Equal(shuffled, Solutions(ActiveSet(Workspace.ActiveDocument)))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    ''' <summary>
    ''' The "..." of the exercises' font row, with the id that row passes, opens the font dialog;
    ''' the dialog is answered with OK and a 20 point font.
    ''' </summary>
    <Fact>
    Public Sub TheFontRowOpensTheFontDialogAndOkAppliesTheFont()
        Dim document = AddActivity("Basic Addition")
        Dim activity = ActiveSet(document)
        Dim fontRowId As Integer = -1
        Dim row = document.MyPropertyGrid1.FirstProperty
        While row.Property IsNot Nothing
            If row.Property.DisplayName = "Exercise Set Display" Then
                Dim child = row.Children.GetSiblingEnumerator()
                While child.Property IsNot Nothing
                    If child.Property.DisplayName = "Font" Then fontRowId = child.Property.Id
                    child.MoveNext()
                End While
            End If
            row.MoveNext()
        End While

        Answer("FormFontDialog", Sub(dialog)
                                     DirectCast(dialog, FormFontDialog).MyFont = New Font(activity.Appearance.MyFont.FontFamily, 20)
                                     dialog.DialogResult = DialogResult.OK
                                 End Sub)
        Assert.True(activity.EditItem(CType(fontRowId, Enumerations.PropertyIdEnumeration)))
        Assert.Equal(20, activity.Appearance.MyFont.Size)
    End Sub

    ''' <summary>
    ''' A two-column section whose column 1 set comes first in the element list: that set is numbered
    ''' after column 0's ten exercises, so its numbering area fits two-digit numbers.
    ''' </summary>
    <Fact>
    Public Sub ASetNumberedAfterTheOtherColumnHasRoomForItsNumbers()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        document.AddSection(Enumerations.SectionTypeEnumeration.TwoColumn)
        document.AcquireActiveDataSection().ActiveSegmentColumnIndex = 1
        document.AddExerciseSetElement("Basic Addition", True, True)
        Dim secondColumnSet = ActiveSet(document)
        document.AcquireActiveDataSection().ActiveSegmentColumnIndex = 0
        document.AddExerciseSetElement("Basic Addition", True, True)
        secondColumnSet.NumberOfExercises = 5
        ActiveSet(document).NumberOfExercises = 10
        document.GenerateSets()
        Dim last = secondColumnSet.Items.OfType(Of Items.Exercise)().Last()
        Assert.Equal(15, last.ExerciseNumberValue)
        Assert.True(last.ExerciseNumberingWidth >= MyMath.Utilities.GetStringWidth("15", secondColumnSet.Numbering.MyFont), $"width {last.ExerciseNumberingWidth}")
    End Sub

End Class
