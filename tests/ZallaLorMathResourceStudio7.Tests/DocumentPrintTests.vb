Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Load Design Group's options grid, Quick Print after an even-pages print, the epigraph editor's
''' grid on the printer and the print dialog's labels.
''' </summary>
Public Class DocumentPrintTests
    Inherits DialogAnsweringTests

    <Fact>
    Public Sub LoadDesignGroupShowsTheLoadedSectionInTheGrid()
        Dim document = NewDocumentWithBasicAddition()
        ' A GUID in "N" format is 32 hex digits with no dashes, so the design group file name
        ' cannot match a file left by an earlier run.
        Dim name = Guid.NewGuid().ToString("N")
        ' SaveDesignGroup asks for a name through FormAddDesignObject; this answer types the
        ' unique name and closes the dialog with OK, so the save goes ahead without a user.
        Answer("FormAddDesignObject", Sub(f)
                                          DirectCast(f, FormAddDesignObject).TextBoxName.Text = name
                                          f.DialogResult = DialogResult.OK
                                      End Sub)
        Assert.True(document.SaveDesignGroup())
        ' A second set is added after the save, so the document has changed by the time the group
        ' is loaded back.
        document.AddExerciseSetElement("Basic Subtraction", True, True)

        Assert.True(document.LoadDesignGroup(FileUtilities.AcquireZallaLornologiesDocumentsFolder() & "\Design Objects\" & name & ".dsg"))
        Dim loaded = document.AcquireActiveDataSection()
        ' Assert.Same compares references: the grid must show the very section object that is now
        ' active, not an equal copy.
        Assert.Same(loaded, document.MyPropertyGrid1.CurrentObject)
        ' The document already has its first section, so the loaded group comes in as the second
        ' one.
        Assert.Equal("Section 2 (One Column)", loaded.Key)
    End Sub

    <Fact>
    Public Sub QuickPrintAfterAnEvenPagesPrintPrintsEveryPageOfTheDocumentAndKey()
        Dim document = NewDocumentWithBasicAddition()
        Dim additionSet = DirectCast(ActiveElement(document), BasicAddition)
        ' Two hundred exercises at one per row are more than one page holds, so the print has
        ' several pages to count.
        additionSet.NumberOfExercises = 200
        additionSet.ExercisesPerRow = 1
        document.GenerateSet()
        ' Each job is drawn into a preview, not sent to the printer, and its pages are counted.
        Dim pagesPerJob As New List(Of Integer)
        ' BeginPrint fires once per job; swapping in a PreviewPrintController there keeps every
        ' job off the printer, and appending a zero opens that job's page tally.
        AddHandler document.PrintDocument1.BeginPrint, Sub(s, e)
                                                           document.PrintDocument1.PrintController = New PreviewPrintController
                                                           pagesPerJob.Add(0)
                                                       End Sub
        ' PrintPage fires once per page, so the newest job's entry grows by one for each page
        ' drawn.
        AddHandler document.PrintDocument1.PrintPage, Sub(s, e) pagesPerJob(pagesPerJob.Count - 1) += 1
        Answer("FormPrintDialog", Sub(f)
                                      ' Index 3 of the pages list is the setting the first print
                                      ' uses; pressing the accept button prints with it, and Quick
                                      ' Print afterwards must not carry it over.
                                      DirectCast(f, FormPrintDialog).RadDropDownListPages.SelectedIndex = 3
                                      f.AcceptButton.PerformClick()
                                  End Sub)
        document.Print()
        ' The first print's tallies are dropped, so only the jobs Quick Print starts are compared
        ' below.
        pagesPerJob.Clear()

        document.QuickPrint()
        Dim pages = document.DocumentPages.Pages.Count
        ' With three or more pages, a print limited to some pages draws fewer pages than the full
        ' document, so a leftover pages setting would change the counts.
        Assert.True(pages >= 3)
        ' Exactly two jobs, the document and then its key, each drawing as many pages as the
        ' document has.
        Assert.Equal({pages, pages}, pagesPerJob)
    End Sub

    <Fact>
    Public Sub TheEpigraphEditorsGridPrintsItsRowsOnThePrinter()
        Workspace.NewDocument()
        Workspace.ActiveDocument.AddDesignElement("Epigraph")
        Dim epigraph = ActiveElement(Workspace.ActiveDocument)
        ' An empty epigraphs path makes the editor start from its default epigraphs, so the grid
        ' has rows to print.
        Workspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = String.Empty
        ' GetTempFileName creates an empty file with a unique name; the print output is written
        ' into it.
        Dim printed = IO.Path.GetTempFileName()
        ' The editor's grid printed as its Print button prints it, into a file (Mono queues the file on
        ' the printer as well).
        Answer("FormEpigraphs", Sub(f)
                                    ' Find with True searches the whole control tree of the form
                                    ' and returns an array, of which the first match is taken as
                                    ' the editor's grid.
                                    Using grid As New MyControls.PrintGrid(DirectCast(f.Controls.Find("DataGridView1", True)(0), DataGridView), String.Empty)
                                        ' With PrintToFile set, the output goes to PrintFileName;
                                        ' StandardPrintController replaces the default controller,
                                        ' which shows a status dialog while printing.
                                        grid.PrintDocument1.PrinterSettings.PrintToFile = True
                                        grid.PrintDocument1.PrinterSettings.PrintFileName = printed
                                        grid.PrintDocument1.PrintController = New StandardPrintController
                                        grid.PrintDocument1.Print()
                                    End Using
                                    ' Cancel closes the editor without changing the element; only
                                    ' the printed file matters here.
                                    f.DialogResult = DialogResult.Cancel
                                End Sub)
        epigraph.EditElement1()

        Dim picture = printed & ".png"
        ' Ghostscript turns the printed file into a grayscale PNG at 20 dpi; the low resolution
        ' keeps the per-pixel scan below small. UseShellExecute False starts gs directly so
        ' WaitForExit can wait for it.
        Using gs = Process.Start(New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -sDEVICE=pnggray -r20 -sOutputFile=" & picture & " " & printed) With {.UseShellExecute = False})
            gs.WaitForExit()
        End Using
        Using page As New Bitmap(picture)
            ' A row of pixels counts as inked when any pixel in it has a brightness under 0.8; the
            ' result is the number of such rows.
            Dim inked = Enumerable.Range(0, page.Height).Count(Function(y) Enumerable.Range(0, page.Width).Any(Function(x) page.GetPixel(x, y).GetBrightness() < 0.8))
            ' More than six inked rows means the grid's text reached the page; the count goes into
            ' the failure message.
            Assert.True(inked > 6, inked & " inked lines")
        End Using
        IO.File.Delete(printed)
        IO.File.Delete(picture)
    End Sub

    <Fact>
    Public Sub ThePrintDialogsLabelsStandClearOfTheirBoxes()
        Workspace.NewDocument()
        Dim overlapped As New List(Of String)
        Answer("FormPrintDialog", Sub(f)
                                      For Each label In f.Controls.OfType(Of Label)()
                                          ' For each label, the box is the first control that is
                                          ' not a label and whose vertical span holds the label's
                                          ' top edge, in the order of the form's Controls; First
                                          ' throws if no control is level with the label.
                                          Dim box = f.Controls.Cast(Of Control)().First(Function(c) Not TypeOf c Is Label AndAlso c.Top <= label.Top AndAlso label.Top < c.Bottom)
                                          ' A label whose right edge passes the box's left edge
                                          ' runs into it; its text is collected so a failure names
                                          ' every such label at once.
                                          If label.Right > box.Left Then overlapped.Add(label.Text)
                                      Next
                                      f.DialogResult = DialogResult.Cancel
                                  End Sub)
        ' Print opens FormPrintDialog, whose answer measures the labels and cancels, so nothing is
        ' printed.
        Workspace.ActiveDocument.Print()
        Assert.Empty(overlapped)
    End Sub

End Class
