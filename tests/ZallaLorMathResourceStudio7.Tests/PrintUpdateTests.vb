Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio7

''' <summary>
''' The print dialog's OK, the Whole Page zoom and Check for Updates, as the main window reaches them.
''' </summary>
Public Class PrintUpdateTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub PrintDialogOkPrintsTheCopiesAndKeysOfTheDocumentsPagesOnItsPaper()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        document.AddExerciseSetElement("Basic Addition", True, True)
        Dim pages = document.DocumentPages.Pages.Count
        Dim toPageMaximum As Decimal
        ' OK on the program's print dialog with 2 document copies and 1 answer key.
        Answer("FormPrintDialog", Sub(dialog)
                                    Dim boxes = dialog.Controls.OfType(Of NumericUpDown)().ToList()
                                    toPageMaximum = boxes(1).Maximum
                                    boxes(2).Value = 2
                                    dialog.AcceptButton.PerformClick()
                                End Sub)
        ' Each print job is recorded and cancelled before it reaches a printer.
        Dim jobs As New List(Of String)
        Dim copies As Integer
        Dim record As PrintEventHandler = Sub(sender, e)
                                              Dim printer = document.PrintDocument1.PrinterSettings
                                              copies += printer.Copies
                                              jobs.Add(printer.FromPage & "-" & printer.ToPage & " " & document.PrintDocument1.DefaultPageSettings.PaperSize.Height)
                                              e.Cancel = True
                                          End Sub
        AddHandler document.PrintDocument1.BeginPrint, record
        document.Print()
        RemoveHandler document.PrintDocument1.BeginPrint, record

        Assert.Equal(pages, toPageMaximum)
        Assert.Equal(3, copies)
        Assert.All(jobs, Sub(job) Assert.Equal("1-" & pages & " 1100", job))
    End Sub

    <Fact>
    Public Sub WholePageZoomFitsThePageTheDocumentIsLaidOutOn()
        Workspace.NewDocument()
        Dim document = Workspace.ActiveDocument
        ' US Letter by default; a Legal sheet is as wide and longer.
        Assert.Equal({850, 1100}, {document.DocumentPages.PageWidth, document.DocumentPages.PageHeight})
        document.DocumentPages.PrintSettings.PaperSizeKind = "Legal"
        document.DocumentPages.PrintSettings.PaperHeight = 1400
        document.SetPrinterAndPageSettings()

        Dim zoom = document.CalculateDocumentZoom("page")
        Dim panel = document.PanelDocumentViewDocumentBase
        Assert.True(zoom > 0)
        Assert.True(document.DocumentPages.PageHeight * zoom / 100 <= panel.Height, "page height " & document.DocumentPages.PageHeight & " at " & zoom & "% in " & panel.Height)
        Assert.True(document.DocumentPages.PageWidth * zoom / 100 <= panel.Width)
    End Sub

    ''' <summary>
    ''' Opens Check for Updates with the version file at the given text (none: missing) and returns
    ''' what its labels say.
    ''' </summary>
    Private Shared Function CheckForUpdates(versionText As String) As String
        Dim settings = ZallaLor.MathResourceStudio7.My.MySettings.Default
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        If versionText IsNot Nothing Then IO.File.WriteAllText(file, versionText)
        settings("UpdateAddress") = New Uri(file).AbsoluteUri
        Try
            Using dialog As New FormUpdate
                dialog.Show()
                Return dialog.LabelUpdateAvailable.Text & "|" & dialog.LabelLatestVersion.Text & "|" & dialog.LabelReleaseDate.Text
            End Using
        Finally
            settings.Reload()
            IO.File.Delete(file)
        End Try
    End Function

    <Fact>
    Public Sub CheckForUpdatesComparesTheVersionFileTheSettingNames()
        ' The version the program's build gives it, as Check for Updates reads it.
        Dim installed = GetType(FormUpdate).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyInformationalVersionAttribute), False).Cast(Of Reflection.AssemblyInformationalVersionAttribute)().Single().InformationalVersion.Split("."c)
        Assert.StartsWith("An updated version is available.|", CheckForUpdates(installed(0) & "." & (CInt(installed(1)) + 1) & ".0.0.2027-01-01"))
        Assert.Equal("You have the latest version.|Latest version available:   " & String.Join(".", installed.Take(3)) & ".0|Release date:   2026-08-01",
                     CheckForUpdates(String.Join(".", installed.Take(3)) & ".0.2026-08-01"))
        Assert.Equal("|Unable to retrieve version information.|", CheckForUpdates(Nothing))
    End Sub

End Class
