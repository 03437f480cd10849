Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' The forms and drop-downs whose designers read their own resources: each is made as the grid and
''' the Document menu make it.
''' </summary>
Public Class FormResourcesTests

    <Fact>
    Public Sub EachFormWithResourcesIsMade()
        Dim workspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        ' Factories rather than instances, so each control is made inside the loop and disposed
        ' before the next one is made.
        Dim makers As New List(Of Func(Of Control)) From {
            Function() New Algebra.PatternsEditor(New TCollection(Of Algebra.PatternItem), ""),
            Function() New Algebra.EquationsIPatternsEditor(New TCollection(Of Algebra.PatternItem), ""),
            Function() New ConsumerMath.CompoundInterestTemplateEditor(New TCollection(Of WordProblems.WordProblemTemplate), ""),
            Function() New DesignElements.FormEpigraphs(),
            Function() New Algebra.SimplifyExpressionsPatternsEditor(New TCollection(Of Algebra.PatternItem), ""),
            Function() New Algebra.ProblemSelector(New TCollection(Of Algebra.NumberProblem)),
            Function() New Algebra.ExpressionSelector(New TCollection(Of Algebra.PatternItem)),
            Function() New Fractions.PatternsEditor(New TCollection(Of Fractions.PatternItem), ""),
            Function() New CustomWordProblems.WordProblemsNumberEditor(),
            Function() New ConsumerMath.FormCurrencyCollection(),
            Function() New ConsumerMath.ProblemSelector(New TCollection(Of ConsumerMath.ShoppingProblem)),
            Function() New Properties.Editors.EditorAddendsControl(),
            Function() New Properties.Editors.EditorSubtrahendsControl(),
            Function() New Properties.Editors.EditorValuesControl(),
            Function() New Properties.Editors.EditorDenominatorsHundredthsControl(),
            Function() New Properties.Editors.EditorSpinnerValuesControl(),
            Function() New FormNumbering(),
            Function() New FormColorDialog(),
            Function() New FormAnswerLines()}
        For Each make In makers
            Using made = make()
                ' Child controls exist only if the designer code ran, including its reads of the
                ' form's resources.
                Assert.True(made.Controls.Count > 0)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub DropDownsShowTheirChoicesInOrder()
        Dim editors As Control() = {New Properties.Editors.EditorAddendsControl(), New Properties.Editors.EditorSubtrahendsControl(),
            New Properties.Editors.EditorValuesControl(), New Properties.Editors.EditorDenominatorsHundredthsControl(),
            New Properties.Editors.EditorSpinnerValuesControl()}
        For Each editor In editors
            Using editor
                ' Single fails the test unless each editor has exactly one TableLayoutPanel at its
                ' top level.
                Dim table = editor.Controls.OfType(Of TableLayoutPanel)().Single()
                ' Layout is performed first, so GetPositionFromControl reports the settled cells.
                table.PerformLayout()
                ' The key row * 100 + column gives reading order. Row 1, column 2 becomes 102,
                ' which sorts after row 0, column 9 (9). This holds while rows have fewer than 100
                ' columns. CInt throws if a box's text is not a number.
                Dim shown = table.Controls.OfType(Of CheckBox)().OrderBy(Function(box) table.GetPositionFromControl(box).Row * 100 + table.GetPositionFromControl(box).Column).Select(Function(box) CInt(box.Text)).ToList()
                ' Reading order must already be ascending numeric order.
                Assert.Equal(shown.OrderBy(Function(value) value), shown)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub GlobalColorsDialogIsMade_ItsColorColumnTakesItsMinWidth()
        Using dialog As New FormGlobalColor
            ' The color column must be at least 100 pixels wide.
            Assert.InRange(dialog.MyRadGridView1.Columns("columnColor").Width, 100, Integer.MaxValue)
        End Using
    End Sub

    <Fact>
    Public Sub CountingMoneyMakesExercisesFromTheCurrencyCollectionThatShips()
        ' The collection as it ships beside the program (the test host starts from elsewhere).
        Dim paths = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace.AppSettings.MyFilePaths
        ' The path is kept, so the workspace's setting can be put back once the set is generated.
        Dim saved = paths.CurrentCurrencyCollectionFilePath
        ' Points to the collection beside the test binaries, found from the AppDomain's base
        ' directory.
        paths.CurrentCurrencyCollectionFilePath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Currency Collections", "currency collection USD.xml")
        ' Created by its full type name, the way the program creates activities.
        Dim counting = DirectCast(MyMath.Utilities.CreateInstance("ZallaLor.MathResourceStudio7.ConsumerMath.CountingMoney"), ConsumerMath.CountingMoney)
        counting.Load()
        counting.ExerciseSetGenerate()
        paths.CurrentCurrencyCollectionFilePath = saved
        Assert.Equal(counting.NumberOfExercises, counting.Items.Count)
        ' Every value set must hold at least one currency unit from the loaded collection.
        Assert.All(counting.ValueSets, Sub(valueSet) Assert.NotEmpty(valueSet.CurrencyUnits))
    End Sub

    <Fact>
    Public Sub NumberProblemsSelectorRowsHaveRoomForTheirText()
        Dim problems As New TCollection(Of Algebra.NumberProblem) From {New Algebra.NumberProblem With {.Value = "A number increased by x is y."}}
        Using selector As New Algebra.ProblemSelector(problems)
            Dim row = selector.DataGridView.Rows(0)
            ' The row's height without its vertical padding must still fit one line of the grid's
            ' font.
            Assert.True(row.Height - row.DefaultCellStyle.Padding.Vertical >= selector.DataGridView.Font.Height)
        End Using
    End Sub

End Class
