Imports ZallaLor.MathResourceStudio7

''' <summary>
''' The start as the program makes it: the default-instance main window reads the settings, loads
''' the activity list and opens a new worksheet; closing it writes the settings the next start reads.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowStartsWithSettingsActivitiesAndANewDocument_AndItsCloseWritesTheSettings()
        Dim forms = ZallaLor.MathResourceStudio7.My.MyProject.Forms
        ' A fresh start: the window other tests worked in is let go first.
        forms.FormWorkspace = Nothing
        Dim workspace As FormWorkspace = forms.FormWorkspace
        workspace.Show()
        Application.DoEvents()

        Assert.True(workspace.Visible)
        Assert.True(workspace.SetReferences.Items.Count >= 138)
        Assert.NotNull(workspace.ActiveDocument)
        Assert.Equal(String.Empty, workspace.ActiveDocument.FilePath)
        ' With no edition set, only the smallest edition's activities are active.
        Assert.True(workspace.GetSetReferenceIsActive("BasicAddition"))
        Assert.False(workspace.GetSetReferenceIsActive("AdvancedAddition"))

        Dim zoom = If(workspace.AppSettings.DocumentZoom = 73, 74, 73)
        workspace.AppSettings.DocumentZoom = zoom
        workspace.Close()
        forms.FormWorkspace = Nothing

        Dim nextStart As New FormWorkspace
        Assert.Equal(zoom, nextStart.AppSettings.DocumentZoom)
        nextStart.Dispose()
    End Sub

End Class
