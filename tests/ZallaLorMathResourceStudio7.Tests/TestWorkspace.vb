Imports ZallaLor.MathResourceStudio7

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

End Module
