Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' The main window the tests drive: the program's default instance, as the start makes it.
''' </summary>
Friend Module TestWorkspace

    Friend ReadOnly Property Workspace As FormWorkspace
        Get
            Return ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        End Get
    End Property

    ''' <summary>A new document with the activity added, as Insert > Activity adds it.</summary>
    Friend Function NewDocumentWith(listName As String) As UDocumentView
        Workspace.NewDocument()
        Dim document As UDocumentView = Workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        Return document
    End Function

    Friend Function NewDocumentWithBasicAddition() As UDocumentView
        Return NewDocumentWith("Basic Addition")
    End Function

    Friend Function ActiveElement(document As UDocumentView) As Element
        Return document.AcquireActiveDataSection().AcquireActiveDataElement()
    End Function

    Friend Function NewSet(Of T As ExerciseSet)(listName As String) As T
        Return DirectCast(ActiveElement(NewDocumentWith(listName)), T)
    End Function

    ''' <summary>File > Save As, Close and Open of the active document; returns the opened one.</summary>
    Friend Function ReopenDocument() As UDocumentView
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        Workspace.ActiveDocument.FilePath = path
        Try
            Assert.True(Workspace.ActiveDocument.Save())
            Workspace.CloseActiveDocument()
            Workspace.OpenDocument(path, False)
            Return Workspace.ActiveDocument
        Finally
            IO.File.Delete(path)
        End Try
    End Function

    ''' <summary>File > Save As, Close and Open; returns the reopened set.</summary>
    Friend Function Reopen(Of T As ExerciseSet)() As T
        Return DirectCast(ActiveElement(ReopenDocument()), T)
    End Function

    ''' <summary>The enumerator of the first grid row with this label, searched depth first.</summary>
    Friend Function FindRow(rows As PropertyEnumerator, label As String) As PropertyEnumerator
        Dim current = rows.GetSiblingEnumerator()
        While current.Property IsNot Nothing
            If current.Property.DisplayName = label Then Return current
            Dim found = FindRow(current.Children, label)
            If found IsNot Nothing Then Return found
            current.MoveNext()
        End While
        Return Nothing
    End Function

    ''' <summary>The answer block and answer bank items the document's pages show, page by page.</summary>
    Friend Function ShownAnswers(document As UDocumentView) As List(Of Items.CumulativeAnswerBlockItem)
        Dim answers As New List(Of Items.CumulativeAnswerBlockItem)
        For Each page As Page In document.DocumentPages.Pages
            For Each segment As PageSectionSegment In page.SectionSegments
                For Each column As PageSectionColumn In segment.Columns
                    For Each elementSegment As PageElementSegment In column.ElementSegments
                        answers.AddRange(elementSegment.Items.OfType(Of Items.CumulativeAnswerBlockItem)())
                    Next
                Next
            Next
        Next
        Return answers
    End Function

    ''' <summary>The control and all the controls it holds, at any depth.</summary>
    Friend Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

End Module

''' <summary>
''' Tests that answer the dialogs a command shows: when a form of that type shows (a message box is
''' "MessageBoxForm"), acts on it once, or on each one that shows.
''' </summary>
Public MustInherit Class DialogAnsweringTests
    Implements IDisposable

    Private ReadOnly m_timers As New List(Of Timer)

    Protected Sub Answer(ByVal typeName As String, ByVal action As Action(Of Form), Optional ByVal everyOne As Boolean = False)
        Dim timer As New Timer With {.Interval = 150}
        m_timers.Add(timer)
        AddHandler timer.Tick, Sub()
                                   Dim shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                                   If shown Is Nothing OrElse shown.Tag Is timer Then Return
                                   shown.Tag = timer
                                   If Not everyOne Then timer.Stop()
                                   action(shown)
                               End Sub
        timer.Start()
    End Sub

    Protected Sub Answer(ByVal typeName As String, ByVal result As DialogResult, Optional ByVal everyOne As Boolean = False)
        Answer(typeName, Sub(f) f.DialogResult = result, everyOne)
    End Sub

    ''' <summary>The epigraph editor as a new epigraph's grid row opens it, with the default set; Cancel closes it.</summary>
    Protected Sub EditNewEpigraph(ByVal inEditor As Action(Of DesignElements.FormEpigraphs))
        Workspace.NewDocument()
        Workspace.ActiveDocument.AddDesignElement("Epigraph")
        Workspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = String.Empty
        Answer("FormEpigraphs", Sub(f)
                                    inEditor(DirectCast(f, DesignElements.FormEpigraphs))
                                    f.DialogResult = DialogResult.Cancel
                                End Sub)
        ActiveElement(Workspace.ActiveDocument).EditElement1()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each timer In m_timers
            timer.Dispose()
        Next
    End Sub

End Class
