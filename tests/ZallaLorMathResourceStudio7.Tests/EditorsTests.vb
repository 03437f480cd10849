Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' The editors as the worksheet opens them: custom word problem templates written with the
''' editor's buttons, custom questions, the pattern and template editors' OK, the epigraph and
''' picture editors, and the spelling pre-check.
''' </summary>
Public Class EditorsTests
    Implements IDisposable

    Private ReadOnly m_timers As New List(Of Timer)

    Private Shared ReadOnly Property Workspace As FormWorkspace
        Get
            Return ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        End Get
    End Property

    ''' <summary>When a form of that type shows (a message box is "MessageBoxForm"), acts on it once.</summary>
    Private Sub Answer(ByVal typeName As String, ByVal action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 150}
        m_timers.Add(timer)
        AddHandler timer.Tick, Sub()
                                   Dim shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                                   If shown Is Nothing Then Return
                                   timer.Stop()
                                   action(shown)
                               End Sub
        timer.Start()
    End Sub

    Private Sub Answer(ByVal typeName As String, ByVal result As DialogResult)
        Answer(typeName, Sub(f) f.DialogResult = result)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each timer In m_timers
            timer.Dispose()
        Next
    End Sub

    ''' <summary>Adds the activity or design element to a new document, as the Insert menu does.</summary>
    Private Shared Function AddToNewDocument(ByVal listName As String, ByVal isActivity As Boolean) As Element
        Workspace.NewDocument()
        Dim document As UDocumentView = Workspace.ActiveDocument
        If isActivity Then document.AddExerciseSetElement(listName, True, True) Else document.AddDesignElement(listName)
        Return document.AcquireActiveDataSection().AcquireActiveDataElement()
    End Function

    Private Shared Sub Click(ByVal button As Button)
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub AWrongFormulaIsReportedAsTheAnswer_NotLeftBlank()
        Dim custom = DirectCast(AddToNewDocument("Custom Word Problems", True), CustomWordProblems.MyWordProblems)
        custom.ProblemTemplates = New MyCollections.TCollection(Of CustomWordProblems.WordProblemTemplate) From {
            New CustomWordProblems.WordProblemTemplate With {.Active = True, .QuestionTemplate = "<num1(2:9)> and <num2(2:9)>?", .Formula = "<num1>*+", .AnswerTemplate = "<ans(0:0)>"}}
        custom.ExerciseSetGenerate()
        For Each valueSet As CustomWordProblems.WordProblemsValueSet In custom.ValueSets
            Assert.DoesNotContain("<", valueSet.QuestionText)
            Assert.NotEmpty(valueSet.QuestionText)
            Assert.NotEmpty(valueSet.AnswerText)
            Assert.Empty(valueSet.SolutionValue)
        Next
    End Sub

    <Fact>
    Public Sub CustomQuestionsAdd_AndTheirEditorOpensFromADoubleClick()
        Dim questions = DirectCast(AddToNewDocument("Custom Questions", True), CustomQuestions.Custom1)
        Assert.Equal(questions.NumberOfExercises, questions.Items.Count)
        Answer("Custom1QuestionEditor", DialogResult.OK)
        Assert.True(questions.EditItem(questions.Items(0)))
    End Sub

    <Fact>
    Public Sub APictureEditorClipartPictureIsTheEditorsResult_WhenTheClipboardIsEmpty()
        ' The folder the program ships (the tests run from another program's folder).
        Workspace.AppSettings.MyDefaultFolders.ClipartFolder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Clipart")
        Clipboard.Clear()
        Answer("MessageBoxForm", DialogResult.OK)
        Answer("FormPictureEditor",
               Sub(f)
                   Dim clipart = DirectCast(f.Controls.Find("ListViewClipart", True)(0), ListView)
                   Dim waited = Stopwatch.StartNew()
                   While clipart.Items.Count = 0 AndAlso waited.ElapsedMilliseconds < 10000
                       Application.DoEvents()
                   End While
                   If clipart.Items.Count > 0 Then clipart.Items(0).Selected = True
                   f.DialogResult = DialogResult.OK
               End Sub)
        ' As the picture element's edit button opens it.
        Using editor As New DesignElements.FormPictureEditor
            Assert.Equal(DialogResult.OK, editor.ShowDialog())
            Assert.Equal(New Size(120, 120), editor.ModifiedOriginalImage.Size)
        End Using
    End Sub

    <Fact>
    Public Sub TheSpellingPreCheckFlagsAMisspeltWordOnceTheProgramHasStarted()
        Dim forms = ZallaLor.MathResourceStudio7.My.MyProject.Forms
        forms.FormWorkspace = Nothing
        forms.FormWorkspace.Show()
        Application.DoEvents()
        Assert.True(SpellingUtilities.PreSpellCheck("A jurney of a thousand miles"))
        Assert.False(SpellingUtilities.PreSpellCheck("A journey of a thousand miles"))
        forms.FormWorkspace.Close()
        forms.FormWorkspace = Nothing
    End Sub

End Class
