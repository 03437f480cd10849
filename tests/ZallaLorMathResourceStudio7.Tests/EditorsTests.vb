Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' The editors as the worksheet opens them: custom word problem templates written with the
''' editor's buttons, custom questions, the pattern and template editors' OK, the epigraph and
''' picture editors, and the spelling pre-check.
''' </summary>
Public Class EditorsTests
    Inherits DialogAnsweringTests

    ''' <summary>Adds the activity or design element to a new document, as the Insert menu does.</summary>
    Private Shared Function AddToNewDocument(ByVal listName As String, ByVal isActivity As Boolean) As Element
        ' Each call starts a new document; isActivity chooses between inserting an exercise set
        ' and inserting a design element.
        Workspace.NewDocument()
        Dim document As UDocumentView = Workspace.ActiveDocument
        If isActivity Then document.AddExerciseSetElement(listName, True, True) Else document.AddDesignElement(listName)
        ' The element just inserted is the active element of the active section.
        Return document.AcquireActiveDataSection().AcquireActiveDataElement()
    End Function

    Private Shared Sub Click(ByVal button As Button)
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub TemplateEditorOpensFromTheGrid_AndATemplateWrittenWithItsButtonsGenerates()
        ' Numbers shown as numerals keep the question's numbers as digits, which the \d+ match at
        ' the end relies on.
        Dim custom = DirectCast(AddToNewDocument("Custom Word Problems", True), CustomWordProblems.MyWordProblems)
        custom.NumberFormat = WordProblems.NumberFormatType.AllNumbersAsNumerals
        ' An empty template collection, so the one template written in the editor ends up as the
        ' only template.
        custom.ProblemTemplates = New MyCollections.TCollection(Of CustomWordProblems.WordProblemTemplate)
        Answer("WordProblemsTemplateEditor",
               Sub(f)
                   ' type makes the box the editor's current box and then replaces its selection
                   ' with the text, as typing at the caret does.
                   Dim editor = DirectCast(f, CustomWordProblems.WordProblemsTemplateEditor)
                   Dim type = Sub(box As RichTextBox, text As String)
                                  editor.CurrentRichTextBox = box
                                  box.SelectedText = text
                              End Sub
                   ' The number button opens WordProblemsNumberEditor; this first answer gives the
                   ' first number the range 2 to 9.
                   Answer("WordProblemsNumberEditor", Sub(n)
                                                          Dim numberEditor = DirectCast(n, CustomWordProblems.WordProblemsNumberEditor)
                                                          numberEditor.TextBoxLowRange.Text = "2"
                                                          numberEditor.TextBoxHighRange.Text = "9"
                                                          numberEditor.DialogResult = DialogResult.OK
                                                      End Sub)
                   ' The question template is built in order: a male name, " has ", a number, an
                   ' object, " and ", a second number and the question.
                   editor.CurrentRichTextBox = editor.TextBoxTemplate
                   Click(editor.ButtonNameMale)
                   type(editor.TextBoxTemplate, " has ")
                   Click(editor.ButtonNumber)
                   type(editor.TextBoxTemplate, " ")
                   Click(editor.ButtonObject1)
                   type(editor.TextBoxTemplate, " and ")
                   ' A second answer for the second press of the number button: this number ranges
                   ' from 10 to 20.
                   Answer("WordProblemsNumberEditor", Sub(n)
                                                          Dim numberEditor = DirectCast(n, CustomWordProblems.WordProblemsNumberEditor)
                                                          numberEditor.TextBoxLowRange.Text = "10"
                                                          numberEditor.TextBoxHighRange.Text = "20"
                                                          numberEditor.DialogResult = DialogResult.OK
                                                      End Sub)
                   Click(editor.ButtonNumber)
                   type(editor.TextBoxTemplate, " more. How many?")
                   ' (num1 + num2) * pi ^ 0
                   editor.TextBoxFormula.Text = String.Empty
                   editor.CurrentRichTextBox = editor.TextBoxFormula
                   For Each button In {editor.ButtonParenthesisLeft, editor.ButtonFormulaNum, editor.ButtonAddition, editor.ButtonFormulaNum,
                                       editor.ButtonParenthesisRight, editor.ButtonMultiplication, editor.ButtonPi, editor.ButtonExponent, editor.ButtonFixedValue}
                       Click(button)
                   Next
                   ' The answer template: its answer tag is pasted with Ctrl+V.
                   editor.TextBoxAnswer.Text = String.Empty
                   editor.CurrentRichTextBox = editor.TextBoxAnswer
                   Click(editor.ButtonAnswerNameMale)
                   type(editor.TextBoxAnswer, " has ")
                   Clipboard.SetText("<ans(0:0)>")
                   ' OnKeyDown is protected, so it is called through reflection; Ctrl+V then goes
                   ' through the box's own key handling to paste the answer tag from the
                   ' clipboard.
                   GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(editor.TextBoxAnswer, {New KeyEventArgs(Keys.Control Or Keys.V)})
                   ' ButtonAdd stores the template written above; OK then closes the editor, and
                   ' the question whether to save to a file is answered No.
                   Click(editor.ButtonAdd)
                   Answer("MessageBoxForm", DialogResult.No) ' not saved to a file
                   Click(editor.RadButtonOK)
               End Sub)

        ' EditElement1 opens the template editor, whose answer writes the template and presses OK,
        ' so EditElement1 returns True.
        Assert.True(custom.EditElement1())

        Assert.Equal(1, custom.ProblemTemplates.Count)
        Assert.Equal("(<num1>+<num2>)*p^<0>", custom.ProblemTemplates(0).Formula)
        For Each valueSet As CustomWordProblems.WordProblemsValueSet In custom.ValueSets
            ' The question's digit runs are its two numbers: their sum must be the solution, and
            ' the answer text must be a single word, " has " and that solution.
            Dim numbers = Regex.Matches(valueSet.QuestionText, "\d+").Cast(Of Match).Select(Function(m) CInt(m.Value)).ToList()
            Assert.Equal(2, numbers.Count)
            Assert.Equal(CStr(numbers(0) + numbers(1)), valueSet.SolutionValue)
            Assert.Matches("^\w+ has " & valueSet.SolutionValue & "$", valueSet.AnswerText)
        Next
    End Sub

    <Fact>
    Public Sub AWrongFormulaIsReportedAsTheAnswer_NotLeftBlank()
        Dim custom = DirectCast(AddToNewDocument("Custom Word Problems", True), CustomWordProblems.MyWordProblems)
        ' The formula "<num1>*+" cannot be worked out; the set must still generate with every tag
        ' filled in the question, an answer text that is not empty and an empty solution.
        custom.ProblemTemplates = New MyCollections.TCollection(Of CustomWordProblems.WordProblemTemplate) From {
            New CustomWordProblems.WordProblemTemplate With {.Active = True, .QuestionTemplate = "<num1(2:9)> and <num2(2:9)>?", .Formula = "<num1>*+", .AnswerTemplate = "<ans(0:0)>"}}
        ' ExerciseSetGenerate is called directly, without the editor.
        custom.ExerciseSetGenerate()
        For Each valueSet As CustomWordProblems.WordProblemsValueSet In custom.ValueSets
            Assert.DoesNotContain("<", valueSet.QuestionText)
            Assert.NotEmpty(valueSet.QuestionText)
            Assert.NotEmpty(valueSet.AnswerText)
            ' The solution stays empty while the answer text carries the report of the wrong
            ' formula.
            Assert.Empty(valueSet.SolutionValue)
        Next
    End Sub

    <Fact>
    Public Sub CustomQuestionsAdd_AndTheirEditorOpensFromADoubleClick()
        Dim questions = DirectCast(AddToNewDocument("Custom Questions", True), CustomQuestions.Custom1)
        ' The set is filled with NumberOfExercises items as soon as it is added.
        Assert.Equal(questions.NumberOfExercises, questions.Items.Count)
        ' EditItem opens the question editor as a double-click does; its OK answer makes EditItem
        ' return True.
        Answer("Custom1QuestionEditor", DialogResult.OK)
        Assert.True(questions.EditItem(questions.Items(0)))
    End Sub

    Private Shared Function GridRow(ByVal rows As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal label As String) As VisualHint.SmartPropertyGrid.Property
        ' Depth-first search by display name: a sibling, then its children, then the next sibling;
        ' the first match wins and Nothing comes back when none matches.
        Dim row = rows.GetSiblingEnumerator()
        While row.Property IsNot Nothing
            If row.Property.DisplayName = label Then Return row.Property
            Dim found = GridRow(row.Children, label)
            If found IsNot Nothing Then Return found
            row.MoveNext()
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the activity, presses its grid row's "..." button, leaves only the first row of the
    ''' editor that opens active and presses OK ("save the changes to a file?" is answered No).
    ''' </summary>
    Private Function KeepOnlyTheFirstRowActive(ByVal listName As String, ByVal gridLabel As String, ByVal editorName As String) As Element
        Dim activity = AddToNewDocument(listName, True)
        Answer("MessageBoxForm", DialogResult.No, True)
        Answer(editorName, Sub(f)
                               ' The editor's grid is found by name anywhere in the form; rows
                               ' from index 1 on have their Active cell cleared, so only row 0
                               ' stays active, and a grid of one row is left as it is.
                               Dim grid = DirectCast(f.Controls.Find("SuperGridControl1", True)(0), DevComponents.DotNetBar.SuperGrid.SuperGridControl)
                               For i As Integer = 1 To grid.PrimaryGrid.Rows.Count - 1
                                   DirectCast(grid.PrimaryGrid.Rows(i), DevComponents.DotNetBar.SuperGrid.GridRow).Cells("GridColumnActive").Value = False
                               Next
                               f.DialogResult = DialogResult.OK
                           End Sub)
        Dim optionsGrid = Workspace.ActiveDocument.MyPropertyGrid1
        ' RaiseButtonClicked is a non-public grid method; invoking it with the row found by its
        ' label acts as a press of that row's "..." button, which opens the editor answered above.
        GetType(VisualHint.SmartPropertyGrid.PropertyGrid).GetMethod("RaiseButtonClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(optionsGrid, {GridRow(optionsGrid.FirstProperty, gridLabel)})
        Return activity
    End Function

    <Fact>
    Public Sub ThePatternAndTemplateEditorsApplyTheirEditsOnOK()
        Dim equations = DirectCast(KeepOnlyTheFirstRowActive("Equations: Single Variable (One Side)", "Edit Patterns", "EquationsIPatternsEditor"), Algebra.EquationsI)
        ' Exactly one active pattern shows that the rows unticked in the editor reached the
        ' activity when OK was pressed.
        Assert.Equal(1, equations.Patterns.Cast(Of Algebra.PatternItem).Count(Function(p) p.Active))

        Dim defined = DirectCast(KeepOnlyTheFirstRowActive("Equations: Defined Variable", "Edit Patterns", "PatternsEditor"), Algebra.EquationsDefinedVariable)
        Assert.Equal(1, defined.Patterns.Cast(Of Algebra.PatternItem).Count(Function(p) p.Active))

        ' The same helper drives the template editor; here the active problem templates are
        ' counted.
        Dim interest = DirectCast(KeepOnlyTheFirstRowActive("Compound Interest", "Edit Problem Templates", "CompoundInterestTemplateEditor"), ConsumerMath.CompoundInterest)
        Assert.Equal(1, interest.ProblemTemplates.Cast(Of WordProblems.WordProblemTemplate).Count(Function(t) t.Active))
    End Sub

    <Fact>
    Public Sub TheEpigraphEditorOpensWhenItsDefaultsAreDeclined_AndAnEpigraphTypedIntoItsGridIsTheElementsText()
        Dim epigraph = DirectCast(AddToNewDocument("Epigraph", False), EpigraphElement)
        Dim thrown As Exception = Nothing
        ' Exceptions raised on the UI thread while the editor runs are captured here, so the test
        ' can check that none occurred.
        Dim onThrow As Threading.ThreadExceptionEventHandler = Sub(o, e) thrown = e.Exception
        AddHandler Application.ThreadException, onThrow
        ' An unreadable file: its warning, "load the defaults?" and later "save the changes?" are answered No.
        Dim unreadable = IO.Path.GetTempFileName()
        ' The file exists but holds text the epigraph loader cannot read, so the editor warns and
        ' offers its defaults.
        IO.File.WriteAllText(unreadable, "not an epigraphs file")
        Workspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = unreadable
        Answer("MessageBoxForm", DialogResult.No, True)
        Answer("FormEpigraphs", DialogResult.Cancel)
        ' With the defaults declined and the editor cancelled, EditElement1 returns False.
        Assert.False(epigraph.EditElement1())
        Assert.Null(thrown)

        ' The default epigraphs: a new one is typed into the last row, then picked.
        Workspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = String.Empty
        Answer("FormEpigraphs",
               Sub(f)
                   Dim grid = DirectCast(f.Controls.Find("DataGridView1", True)(0), DataGridView)
                   ' NewRowIndex is the grid's blank last row for a new entry.
                   Dim typed = grid.NewRowIndex
                   ' Column 1 is the column whose text becomes the epigraph; BeginEdit(True)
                   ' selects the cell's content, so setting SelectedText replaces it.
                   grid.CurrentCell = grid.Rows(typed).Cells(1)
                   grid.BeginEdit(True)
                   DirectCast(grid.EditingControl, TextBoxBase).SelectedText = "Well begun is half done."
                   ' NotifyCurrentCellDirty marks the cell as changed and EndEdit commits the
                   ' typed text; DoEvents lets the messages queued by the edit run before the
                   ' current cell moves.
                   grid.NotifyCurrentCellDirty(True)
                   grid.EndEdit()
                   Application.DoEvents()
                   ' The current cell moves away and back within the typed row, so that row is the
                   ' current one when OK closes the editor.
                   grid.CurrentCell = grid.Rows(typed).Cells(0)
                   grid.CurrentCell = grid.Rows(typed).Cells(1)
                   f.DialogResult = DialogResult.OK
               End Sub)
        Assert.True(epigraph.EditElement1())
        ' The handler is removed before the asserts so it does not outlive the test.
        RemoveHandler Application.ThreadException, onThrow
        Assert.Null(thrown)
        ' The element's text is the epigraph typed into the new row.
        Assert.Equal("Well begun is half done.", epigraph.Text)
    End Sub

    <Fact>
    Public Sub APictureEditorClipartPictureIsTheEditorsResult_WhenTheClipboardIsEmpty()
        ' The folder the program ships (the tests run from another program's folder).
        Workspace.AppSettings.MyDefaultFolders.ClipartFolder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Clipart")
        ' With the clipboard empty, the editor has no pasted picture to start from; its message
        ' box is answered OK.
        Clipboard.Clear()
        Answer("MessageBoxForm", DialogResult.OK)
        Answer("FormPictureEditor",
               Sub(f)
                   ' Refresh fills the clipart list from the folder set above, and the first
                   ' picture is selected when the list has any.
                   DirectCast(f, DesignElements.FormPictureEditor).RadButtonElementRefresh.PerformClick()
                   Dim clipart = DirectCast(f.Controls.Find("ListViewClipart", True)(0), ListView)
                   If clipart.Items.Count > 0 Then clipart.Items(0).Selected = True
                   f.DialogResult = DialogResult.OK
               End Sub)
        ' As the picture element's edit button opens it.
        Using editor As New DesignElements.FormPictureEditor
            Assert.Equal(DialogResult.OK, editor.ShowDialog())
            ' The editor's resulting image is the chosen clipart, 120 by 120 pixels.
            Assert.Equal(New Size(120, 120), editor.ModifiedOriginalImage.Size)
        End Using
    End Sub

    <Fact>
    Public Sub TheSpellingPreCheckFlagsAMisspeltWordOnceTheProgramHasStarted()
        ' Setting a My.Forms default instance to Nothing disposes any existing one, so the next
        ' access creates a new workspace, which Show then starts.
        Dim forms = ZallaLor.MathResourceStudio7.My.MyProject.Forms
        forms.FormWorkspace = Nothing
        forms.FormWorkspace.Show()
        ' DoEvents lets the workspace's startup work run before the spelling check.
        Application.DoEvents()
        ' PreSpellCheck returns True when the text holds a misspelt word and False when every word
        ' is known.
        Assert.True(SpellingUtilities.PreSpellCheck("A jurney of a thousand miles"))
        Assert.False(SpellingUtilities.PreSpellCheck("A journey of a thousand miles"))
        forms.FormWorkspace.Close()
        ' The workspace is reset to Nothing again, which disposes it, so a later access builds a
        ' new one.
        forms.FormWorkspace = Nothing
    End Sub

    ''' <summary>Defined Variable's patterns editor: a row unticked, then Save pressed while a pattern is still being typed into the grid.</summary>
    <Fact>
    Public Sub APatternStillBeingTypedIntoThePatternsGridIsSaved()
        ' The editor works on the activity's patterns and saves to a unique XML file in the temp
        ' folder, which the Finally block deletes.
        Dim activity = DirectCast(AddToNewDocument("Equations: Defined Variable", True), Algebra.EquationsDefinedVariable)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Try
            Using editor As New Algebra.PatternsEditor(activity.Patterns, String.Empty) With {.PatternsFilePath = path}
                editor.Show()
                ' Row 1 is unticked in the editor's SuperGrid before the pattern edit starts.
                CType(editor.SuperGridControl1.PrimaryGrid.Rows(1), DevComponents.DotNetBar.SuperGrid.GridRow).Cells("GridColumnActive").Value = False
                ' The first child control of the SuperGrid is taken as a DataGridView; its
                ' template cell in row 0 goes into edit mode and gets new text.
                Dim view = DirectCast(editor.SuperGridControl1.Controls(0), DataGridView)
                view.CurrentCell = view.Rows(0).Cells("GridColumnTemplate")
                view.BeginEdit(True)
                view.EditingControl.Text = "v + 3 = 8"
                ' The cell is only marked dirty and the edit is never ended, so Save must commit
                ' the text still being typed.
                view.NotifyCurrentCellDirty(True)
                editor.RadButtonElementSave.PerformClick()
                editor.Close()
            End Using
            ' The saved XML must hold the typed pattern as a value attribute.
            Assert.Contains("value=""v + 3 = 8""", IO.File.ReadAllText(path))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

End Class
