Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' The main window the tests drive: the program's default instance, as the start makes it.
''' </summary>
Friend Module TestWorkspace

    Friend ReadOnly Property Workspace As FormWorkspace
        Get
            Return ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        End Get
    End Property

    Friend Function NewDocumentWithBasicAddition() As UDocumentView
        Workspace.NewDocument()
        Dim document As UDocumentView = Workspace.ActiveDocument
        document.AddExerciseSetElement("Basic Addition", True, True)
        Return document
    End Function

    Friend Function NewSet(Of T As ExerciseSet)(listName As String) As T
        Workspace.NewDocument()
        Workspace.ActiveDocument.AddExerciseSetElement(listName, True, True)
        Return DirectCast(Workspace.ActiveDocument.AcquireActiveDataSection().AcquireActiveDataElement(), T)
    End Function

    ''' <summary>File > Save As, Close and Open; returns the reopened set.</summary>
    Friend Function Reopen(Of T As ExerciseSet)() As T
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        Workspace.ActiveDocument.FilePath = path
        Try
            Assert.True(Workspace.ActiveDocument.Save())
            Workspace.CloseActiveDocument()
            Workspace.OpenDocument(path, False)
            Return DirectCast(Workspace.ActiveDocument.AcquireActiveDataSection().AcquireActiveDataElement(), T)
        Finally
            IO.File.Delete(path)
        End Try
    End Function

End Module
