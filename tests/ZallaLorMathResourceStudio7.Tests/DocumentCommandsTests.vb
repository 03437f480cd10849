Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Enumerations

''' <summary>
''' The main window's document commands: an opened worksheet's state and name, the edit, move,
''' undo and redo buttons, the name dialogs, the page box and the error report.
''' </summary>
Public Class DocumentCommandsTests

    ''' <summary>
    ''' Closes the next modal form that the program shows (a message box or a report), as its OK
    ''' button would, after handing it to seen.
    ''' </summary>
    Private Shared Sub AnswerNextModalForm(isIt As Func(Of Form, Boolean), seen As Action(Of Form))
        ' A Windows Forms timer ticks on the message loop, which keeps running while a modal form
        ' is shown, so it can find and close the form that the caller's code is blocked on; it
        ' must be started before that code shows the form.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' Until a modal, visible form that isIt accepts appears, each
                                   ' tick returns and the timer keeps polling every 100 ms.
                                   Dim shown = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso isIt(f))
                                   If shown Is Nothing Then Return
                                   ' Disposing first stops later ticks from acting on the same
                                   ' form while seen runs or Close takes effect.
                                   timer.Dispose()
                                   seen(shown)
                                   shown.Close()
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub AnOpenedWorksheetStartsUnchanged_AndItsTabIsNamedAsSaveAsNamesIt()
        Dim document = NewDocumentWithBasicAddition()
        ' A fresh file name in the temp folder keeps runs apart, and Finally deletes the file even
        ' when an assertion fails.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            Workspace.CloseActiveDocument()

            Workspace.OpenDocument(path, False)
            Assert.False(Workspace.ActiveDocument.DocumentIsChanged)
            Assert.False(Workspace.ButtonSave.Enabled)
            Assert.Equal(IO.Path.GetFileName(path), Workspace.TabControlDocuments.SelectedTab.Text)
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub EditAndMoveButtonsFollowEachInsertAndDelete_DownToTheLastSection()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        ' A new section is selected on its own: it can be cut, but there is nothing above it to
        ' move past.
        document.AddSection(SectionTypeEnumeration.OneColumn)
        Assert.True(Workspace.ButtonCut.Enabled)
        Assert.False(Workspace.ButtonMoveUp.Enabled)

        document.AddExerciseSetElement("Basic Addition", True, True)
        document.AddDesignElement("Title")
        ' The title goes in after the activity, last in the section, so it can move up but not
        ' down.
        Assert.True(Workspace.ButtonMoveUp.Enabled)
        Assert.False(Workspace.ButtonMoveDown.Enabled)

        ' The title, the activity, then the section they leave selected.
        document.DeleteObject()
        document.DeleteObject()
        Assert.False(Workspace.ButtonMoveUp.Enabled)
        document.DeleteObject()
        Assert.Empty(document.DocumentData.Sections)
        Assert.False(Workspace.ButtonCut.Enabled)
        ' With no sections left, Cut and Delete have nothing to act on.
        Assert.False(Workspace.ButtonDelete.Enabled)
    End Sub

    <Fact>
    Public Sub UndoAndRedoButtonsStepThroughTheHistory_AndAreEnabledOnlyWhenTheyCanAct()
        Dim document = NewDocumentWithBasicAddition()
        Workspace.ButtonUndo.PerformClick()
        ' The first undo removes the activity but leaves its section.
        Assert.Empty(document.AcquireActiveDataSection().DataElements)
        Assert.True(Workspace.ButtonRedo.Enabled)

        Workspace.ButtonRedo.PerformClick()
        Assert.Single(document.AcquireActiveDataSection().DataElements)
        Assert.False(Workspace.ButtonRedo.Enabled)

        ' The activity, then the section made for it.
        Workspace.ButtonUndo.PerformClick()
        Workspace.ButtonUndo.PerformClick()
        Assert.Empty(document.DocumentData.Sections)
        Assert.False(Workspace.ButtonUndo.Enabled)
    End Sub

    <Fact>
    Public Sub AnEmptyTemplateNameKeepsTheDialogOpenWithItsMessage()
        Using dialog As New FormAddTemplate
            Dim message As Form = Nothing
            Dim openAfterMessage As Boolean
            AddHandler dialog.Shown, Sub()
                                         ' The answer is armed before the click, since the message
                                         ' box that the empty name brings up blocks until the
                                         ' timer closes it.
                                         AnswerNextModalForm(Function(f) f IsNot dialog, Sub(f) message = f)
                                         dialog.AcceptButton.PerformClick()
                                         Application.DoEvents()
                                         openAfterMessage = dialog.Visible AndAlso dialog.DialogResult = DialogResult.None
                                         ' A name is then given, so the second click accepts and
                                         ' ShowDialog ends with OK.
                                         dialog.TextBoxName.Text = "Fractions week 1"
                                         dialog.AcceptButton.PerformClick()
                                     End Sub

            Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            Assert.NotNull(message)
            Assert.True(openAfterMessage)
        End Using
    End Sub

    <Fact>
    Public Sub EnterInThePageBoxGoesToThatPage()
        Dim document = NewDocumentWithBasicAddition()
        Dim additionSet = DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), BasicAddition)
        additionSet.NumberOfExercises = 200
        additionSet.ExercisesPerRow = 1
        document.GenerateSet()
        Assert.True(document.DocumentPages.Pages.Count >= 3)
        document.NavigateFirst()

        ' The key as the page box receives it.
        document.TextBoxItemGoTo.Text = "3"
        ' The page box is a DotNetBar item, and the Windows Forms text box it hosts is reached
        ' through the item's private ToolItem field.
        Dim host = GetType(DevComponents.DotNetBar.BaseItem).GetField("ToolItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(document.TextBoxItemGoTo)
        Dim box = DirectCast(host, ToolStripControlHost).Control
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
        ' Page indexes start at 0, so page 3 is index 2.
        Assert.Equal(2, document.CurrentPageIndex)
    End Sub

    <Fact>
    Public Sub AnExceptionNoHandlerCaughtShowsTheProgramsErrorReportWithItsStackTrace()
        ' The program's start joins its unhandled exceptions to the error report.
        Assert.NotNull(ZallaLor.MathResourceStudio7.My.MyProject.Application)
        Dim report As String = Nothing
        ' Any modal form is taken; if it is not a FormExceptions, TryCast gives Nothing and report
        ' stays Nothing, which fails the checks below.
        AnswerNextModalForm(Function(f) True, Sub(f) report = TryCast(f, FormExceptions)?.ErrorReport)
        Try
            ' Throwing gives the exception a stack trace that names this test method, and the
            ' report must contain that name.
            Throw New InvalidOperationException("A fault in a handler.")
        Catch ex As InvalidOperationException
            ' As the message loop hands on an exception that a handler let through.
            Application.OnThreadException(ex)
        End Try
        Assert.Contains("A fault in a handler.", report)
        Assert.Contains(NameOf(AnExceptionNoHandlerCaughtShowsTheProgramsErrorReportWithItsStackTrace), report)
    End Sub

End Class
