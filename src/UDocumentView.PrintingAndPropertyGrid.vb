' Handles page setup, printer changes and printing for the document view, and also loads the
' property grid and records undo snapshots. A page setup or a printer change ends in
' UpdateAfterPagePrinterChange, which copies PrintDocument1's page settings into
' DocumentPages.PrintSettings, mirrors them into FormWorkspace.AppSettings, and then rebuilds and
' redraws the pages. Printing runs from Print or QuickPrint through ProcessPrintJob or
' ProcessRegeneratePrintJob to PrintDocument and PrintKey. Those two set the shared fields
' m_printKey, m_printPageCount and m_evenOrOddPages before calling PrintDocument1.Print.
' PrintDocument1_PrintPage then reads the same fields to draw each page and to decide whether more
' pages follow, so they must be set before every Print call.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.EventArgs

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region "INSTANCE VARIABLES"

#End Region

#Region "PRINT AND PAGE SETTINGS"

    ''' <summary>
    ''' Sets up the Page Setup dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Function PageSetup() As DialogResult

        ' Using disposes the dialog on every exit path, including both early Returns inside the
        ' With block.
        Using dlg As New PageSetupDialog

            With dlg

                ' Binding the dialog to PrintDocument1 means that pressing OK writes the chosen
                ' paper, orientation and margins straight into PrintDocument1.DefaultPageSettings,
                ' which UpdatePageSettings then reads.
                .Document = PrintDocument1

                ' EnableMetric converts margins between the millimetres shown to the user and the
                ' hundredths of an inch stored in the page settings; in other regions the dialog
                ' keeps its default.
                If RegionInfo.CurrentRegion.IsMetric = True Then
                    .EnableMetric = True
                End If

                Try

                    ' Showing the dialog can raise InvalidPrinterException when the selected
                    ' printer does not exist; the Catch below turns that into a warning.
                    If .ShowDialog(FormWorkspace) = DialogResult.OK Then

                        'update everything but the page settings
                        UpdateAfterPagePrinterChange()

                        Return DialogResult.OK

                    End If

                Catch ex As InvalidPrinterException

                    Utilities.ShowWarningMessage("Printer is invalid or not installed. At least one valid printer must be installed to access the page setup. Check your printer collection in the system control panel and ensure that at least one printer is installed, is enabled, and is set as the default printer.")

                    ' Cancel signals a printer failure, which lets callers tell it apart from
                    ' None, returned when the user simply closes the dialog.
                    Return DialogResult.Cancel

                End Try

            End With

        End Using

        ' Reached only when the dialog closes without OK, so nothing is rebuilt and the page
        ' settings stay as they were.
        Return DialogResult.None

    End Function

    ''' <summary>
    ''' Updates the workspace after a page printer change
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateAfterPagePrinterChange()

        ' Must run first, because BuildDocument and the drawing calls use the page dimensions and
        ' print settings that UpdatePageSettings stores.
        UpdatePageSettings()

        BuildDocument(True)

        DrawPagePostBuild()

        ' A new paper size can reduce the page count. For example, with index 4 shown and the
        ' document shrinking to 3 pages, 4 > 2, so the view returns to the first page instead of
        ' pointing past the end.
        If CurrentPageIndex > DocumentPages.Pages.Count - 1 Then
            CurrentPageIndex = 0
        End If

        DrawPageWithResize(CurrentPageIndex)

    End Sub

    ''' <summary>
    ''' Sets PrintDocument paper settings
    ''' </summary>
    Private Sub UpdatePageSettings()

        ' System.Drawing.Printing reports these values in hundredths of an inch. PaperSize.Kind is
        ' stored by its enum name as a string.
        DocumentPages.PrintSettings.Landscape = PrintDocument1.DefaultPageSettings().Landscape
        DocumentPages.PrintSettings.MarginsLeft = PrintDocument1.DefaultPageSettings.Margins.Left
        DocumentPages.PrintSettings.MarginsTop = PrintDocument1.DefaultPageSettings.Margins.Top
        DocumentPages.PrintSettings.MarginsRight = PrintDocument1.DefaultPageSettings.Margins.Right
        DocumentPages.PrintSettings.MarginsBottom = PrintDocument1.DefaultPageSettings.Margins.Bottom
        DocumentPages.PrintSettings.PaperHeight = PrintDocument1.DefaultPageSettings.PaperSize.Height
        DocumentPages.PrintSettings.PaperWidth = PrintDocument1.DefaultPageSettings.PaperSize.Width
        DocumentPages.PrintSettings.PaperSizeKind = PrintDocument1.DefaultPageSettings.PaperSize.Kind.ToString

        DocumentPages.PrintSettings.PrinterName = PrintDocument1.DefaultPageSettings.PrinterSettings.PrinterName

        'PrintableArea
        Try
            ' Each printable-area value has its own Try, so a failure on one value still lets the
            ' others come from the printer. The printable area falls back to the margins.
            ' OverflowException comes from Convert.ToInt32 when the single-precision value does
            ' not fit in an Integer.
            DocumentPages.PrintSettings.PrintableAreaLeft = Convert.ToInt32(PrinterPrintableArea().Left)
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
        Catch ex As System.OverflowException
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
        Catch ex As System.ComponentModel.Win32Exception
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
        End Try

        Try
            DocumentPages.PrintSettings.PrintableAreaTop = Convert.ToInt32(PrinterPrintableArea().Top)
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
        Catch ex As System.OverflowException
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
        Catch ex As System.ComponentModel.Win32Exception
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
        End Try

        Try
            ' The width fallback is the paper less both side margins; for example, a sheet 850
            ' wide with 100 left and 100 right gives 850 - 100 - 100 = 650.
            DocumentPages.PrintSettings.PrintableAreaWidth = Convert.ToInt32(PrinterPrintableArea().Width)
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaWidth = DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft - DocumentPages.PrintSettings.MarginsRight
        Catch ex As System.OverflowException
            DocumentPages.PrintSettings.PrintableAreaWidth = DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft - DocumentPages.PrintSettings.MarginsRight
        Catch ex As System.ComponentModel.Win32Exception
            DocumentPages.PrintSettings.PrintableAreaWidth = DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft - DocumentPages.PrintSettings.MarginsRight
        End Try

        Try
            ' The height fallback works the same way; for example, 1100 - 100 - 100 = 900 for a
            ' 1100-high sheet with 100 margins.
            DocumentPages.PrintSettings.PrintableAreaHeight = Convert.ToInt32(PrinterPrintableArea().Height)
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            DocumentPages.PrintSettings.PrintableAreaHeight = DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop - DocumentPages.PrintSettings.MarginsBottom
        Catch ex As System.OverflowException
            DocumentPages.PrintSettings.PrintableAreaHeight = DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop - DocumentPages.PrintSettings.MarginsBottom
        Catch ex As System.ComponentModel.Win32Exception
            DocumentPages.PrintSettings.PrintableAreaHeight = DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop - DocumentPages.PrintSettings.MarginsBottom
        End Try

        'Bounds
        Try
            ' Bounds follows the orientation. If it cannot be read, both values fall back to the
            ' raw paper size.
            DocumentPages.PrintSettings.BoundsHeight = PrintDocument1.DefaultPageSettings.Bounds.Height
            DocumentPages.PrintSettings.BoundsWidth = PrintDocument1.DefaultPageSettings.Bounds.Width
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        Catch ex As System.OverflowException
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        Catch ex As System.ComponentModel.Win32Exception
            DocumentPages.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.PaperWidth
        End Try

        ' SetPageDimensions receives the orientation flag together with the paper width and height
        ' as PaperSize reports them, without any swap for landscape.
        DocumentPages.SetPageDimensions(PrintDocument1.DefaultPageSettings.Landscape, PrintDocument1.DefaultPageSettings().PaperSize.Width, PrintDocument1.DefaultPageSettings().PaperSize.Height)

        ' Called last, so the global settings copy the values that were just filled in above.
        SetGlobalPrintProperties()

    End Sub

    ''' <summary>
    ''' The printer's printable area. Mono reports it as 0 x 0 (and the hard margins as 0), so there
    ''' it is the whole sheet, turned with the page.
    ''' </summary>
    Private Function PrinterPrintableArea() As RectangleF
        With PrintDocument1.DefaultPageSettings
            ' RectangleF.IsEmpty is true when the width or the height is zero or less; only then
            ' is the sheet used instead.
            Dim area As RectangleF = .PrintableArea
            If Not area.IsEmpty Then Return area
            ' For example, a sheet reporting 850 by 1100 becomes a 1100 by 850 area at the origin
            ' in landscape, and stays 850 by 1100 in portrait.
            Return If(.Landscape, New RectangleF(0, 0, .PaperSize.Height, .PaperSize.Width), New RectangleF(0, 0, .PaperSize.Width, .PaperSize.Height))
        End With
    End Function

    ''' <summary>
    ''' Sets Global Print Properties
    ''' </summary>
    Private Sub SetGlobalPrintProperties()

        'set the current printer properties
        FormWorkspace.CurrentPrinterSettings = Utilities.DeepClone(PrintDocument1.PrinterSettings)

        ' Only the page fields are mirrored into AppSettings; the printable-area values are not,
        ' and they are worked out again from the printer in UpdatePageSettings.
        FormWorkspace.AppSettings.PrintSettings.Landscape = DocumentPages.PrintSettings.Landscape
        FormWorkspace.AppSettings.PrintSettings.MarginsLeft = DocumentPages.PrintSettings.MarginsLeft
        FormWorkspace.AppSettings.PrintSettings.MarginsTop = DocumentPages.PrintSettings.MarginsTop
        FormWorkspace.AppSettings.PrintSettings.MarginsRight = DocumentPages.PrintSettings.MarginsRight
        FormWorkspace.AppSettings.PrintSettings.MarginsBottom = DocumentPages.PrintSettings.MarginsBottom
        FormWorkspace.AppSettings.PrintSettings.PaperHeight = DocumentPages.PrintSettings.PaperHeight
        FormWorkspace.AppSettings.PrintSettings.PaperWidth = DocumentPages.PrintSettings.PaperWidth
        FormWorkspace.AppSettings.PrintSettings.PaperSizeKind = DocumentPages.PrintSettings.PaperSizeKind
        FormWorkspace.AppSettings.PrintSettings.PrinterName = DocumentPages.PrintSettings.PrinterName
        FormWorkspace.AppSettings.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.BoundsHeight
        FormWorkspace.AppSettings.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.BoundsWidth

    End Sub

    ''' <summary>
    ''' Gets the Global print settings and applies it
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadGlobalPrintProperties()

        ' When global settings are active, the shared values overwrite this document's values.
        ' Otherwise this document's values seed the shared set and the flag is turned on, so any
        ' later call takes the first branch.
        If FormWorkspace.AppSettings.GlobalPrintSettingsActive Then

            'apply global settings to print settings
            DocumentPages.PrintSettings.PrinterName = FormWorkspace.AppSettings.PrintSettings.PrinterName
            DocumentPages.PrintSettings.PaperSizeKind = FormWorkspace.AppSettings.PrintSettings.PaperSizeKind
            DocumentPages.PrintSettings.PaperWidth = FormWorkspace.AppSettings.PrintSettings.PaperWidth
            DocumentPages.PrintSettings.PaperHeight = FormWorkspace.AppSettings.PrintSettings.PaperHeight
            DocumentPages.PrintSettings.BoundsWidth = FormWorkspace.AppSettings.PrintSettings.BoundsWidth
            DocumentPages.PrintSettings.BoundsHeight = FormWorkspace.AppSettings.PrintSettings.BoundsHeight
            DocumentPages.PrintSettings.Landscape = FormWorkspace.AppSettings.PrintSettings.Landscape
            DocumentPages.PrintSettings.MarginsLeft = FormWorkspace.AppSettings.PrintSettings.MarginsLeft
            DocumentPages.PrintSettings.MarginsTop = FormWorkspace.AppSettings.PrintSettings.MarginsTop
            DocumentPages.PrintSettings.MarginsRight = FormWorkspace.AppSettings.PrintSettings.MarginsRight
            DocumentPages.PrintSettings.MarginsBottom = FormWorkspace.AppSettings.PrintSettings.MarginsBottom

        Else

            FormWorkspace.AppSettings.PrintSettings.PrinterName = DocumentPages.PrintSettings.PrinterName
            FormWorkspace.AppSettings.PrintSettings.PaperSizeKind = DocumentPages.PrintSettings.PaperSizeKind
            FormWorkspace.AppSettings.PrintSettings.PaperWidth = DocumentPages.PrintSettings.PaperWidth
            FormWorkspace.AppSettings.PrintSettings.PaperHeight = DocumentPages.PrintSettings.PaperHeight
            FormWorkspace.AppSettings.PrintSettings.BoundsWidth = DocumentPages.PrintSettings.BoundsWidth
            FormWorkspace.AppSettings.PrintSettings.BoundsHeight = DocumentPages.PrintSettings.BoundsHeight
            FormWorkspace.AppSettings.PrintSettings.Landscape = DocumentPages.PrintSettings.Landscape
            FormWorkspace.AppSettings.PrintSettings.MarginsLeft = DocumentPages.PrintSettings.MarginsLeft
            FormWorkspace.AppSettings.PrintSettings.MarginsTop = DocumentPages.PrintSettings.MarginsTop
            FormWorkspace.AppSettings.PrintSettings.MarginsRight = DocumentPages.PrintSettings.MarginsRight
            FormWorkspace.AppSettings.PrintSettings.MarginsBottom = DocumentPages.PrintSettings.MarginsBottom

            ' The flag is set only after every field is copied, so the shared set is complete
            ' before it is marked active.
            FormWorkspace.AppSettings.GlobalPrintSettingsActive = True

        End If

    End Sub

    ''' <summary>
    ''' Changes the Page Printer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnPrinterChanged(sender As Object, e As PrinterChangeEventArgs)

        ' The wait cursor covers the rebuild. The Finally below restores the default cursor even
        ' if the rebuild throws.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try

            ' The margins are then written back from the document's stored values, so the page
            ' keeps the margins it was laid out with under the new printer.
            PrintDocument1.PrinterSettings = e.PrinterSettings

            'note: not changing page orientation or size
            PrintDocument1.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
            PrintDocument1.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
            PrintDocument1.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
            PrintDocument1.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom

            'update everything but the page settings
            UpdateAfterPagePrinterChange()

        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

#End Region

#Region "PRINT"

    ''' <summary>
    '''  This routine allows for page setup and printing.
    '''  PrintButton calls this routine...not ReviewButton.
    ''' </summary>
    Public Sub Print()

        Try

            ' An inactive activity only triggers a notice; printing continues either way.
            Dim bInactive As Boolean = HasInactiveActivities()

            If bInactive Then
                ' The result of ShowInfoPop becomes the new HidePrintWarning value, so once it
                ' returns True the notice is skipped on later prints.
                If FormWorkspace.AppSettings.MyInfoPops.HidePrintWarning = False Then
                    FormWorkspace.AppSettings.MyInfoPops.HidePrintWarning = FormWorkspace.ShowInfoPop("At least one activity in your document is not active in your current edition of Math Resource Studio and will print obscured.", "", True)
                End If
            End If

            Using dlg As New FormPrintDialog

                With dlg

                    'set the dialog title
                    .Text = "Print Document"

                    'reset the printer - in case changed on the printdialog
                    If PrintDocument1.PrinterSettings.PrinterName <> FormWorkspace.CurrentPrinterSettings.PrinterName Then
                        ' Brings PrintDocument1 back to the workspace printer, because an earlier
                        ' dialog may have switched it to another printer.
                        PrintDocument1.PrinterSettings.PrinterName = FormWorkspace.CurrentPrinterSettings.PrinterName
                    End If

                    'restrict to Doc pages only
                    PrintDocument1.PrinterSettings.MinimumPage = 1
                    ' The range runs from page 1 to the document's page count, so nothing beyond
                    ' the document can be selected. For example, a 4-page document gives
                    ' MinimumPage 1 and MaximumPage 4.
                    PrintDocument1.PrinterSettings.MaximumPage = Me.DocumentPages.Pages.Count 'set the pages and selected print range
                    PrintDocument1.PrinterSettings.FromPage = 1
                    PrintDocument1.PrinterSettings.ToPage = Me.DocumentPages.Pages.Count

                    'set the printer controller
                    PrintDocument1.PrintController = New System.Drawing.Printing.StandardPrintController

                    'print from the margins - be sure to remove border
                    PrintDocument1.OriginAtMargins = True

                    'identify which pages can be printed
                    .PrepareDialog(PrintDocument1, CurrentPageIndex + 1)
                    'add event handler
                    AddHandler .OnPrinterChanged, AddressOf OnPrinterChanged

                    ' The OnPrinterChanged handler is attached before the dialog is shown, so a
                    ' printer change inside the dialog rebuilds the document while the dialog is
                    ' still open.
                    If .ShowDialog() = DialogResult.OK Then

                        .Refresh()

                        'set the printerSettings
                        PrintDocument1.PrinterSettings = .MyPrinterSettings

                        'set the document defaultSettings
                        PrintDocument1.DefaultPageSettings = CType(.MyPrinterSettings.DefaultPageSettings.Clone(), PageSettings)

                        'determine whether or not to collate pages
                        If .RadDropDownListCollating.SelectedIndex = 0 Then
                            ' Index 0 of the collating list means collated; any other index turns
                            ' collation off.
                            PrintDocument1.PrinterSettings.Collate = True
                        Else
                            PrintDocument1.PrinterSettings.Collate = False
                        End If

                        'set to get all pages
                        m_evenOrOddPages = False 'all
                        ' A one-page document always prints all pages. With more pages, indexes 3
                        ' and 4 make PrintPage step by 2 from FromPage - 1, so FromPage decides
                        ' whether the odd or the even pages are printed.
                        If Me.DocumentPages.Pages.Count > 1 Then
                            If .RadDropDownListPages.SelectedIndex() = 3 OrElse _
                               .RadDropDownListPages.SelectedIndex() = 4 Then 'even or odd pages
                                m_evenOrOddPages = True
                            End If
                        End If

                        'regular print job
                        If Not .RadCheckBoxRegenerate.Checked Then

                            ' The regenerate check box chooses between printing identical copies
                            ' and producing a new version between copies.
                            ProcessPrintJob(.DocumentCopies, .AnswerKeyCopies)

                            'print is regenerated
                        Else

                            ProcessRegeneratePrintJob(.DocumentCopies, .AnswerKeyCopies)

                        End If

                    End If

                End With

            End Using

        Catch ex As InvalidProgramException
        End Try

    End Sub

    ''' <summary>
    ''' Prints 1 document, 1 answer key, and collates
    ''' </summary>
    Public Sub QuickPrint()

        ' This check comes first, so no print state is changed when no printer is installed.
        If PrintUtilities.PrinterInstalled() = False Then
            Utilities.ShowWarningMessage("No printers could be found. Check your printer collection in the system control panel and ensure that at least one printer is installed, is enabled, and is set as the default printer.")
            Exit Sub
        End If

        'set the current printer properties
        If PrintDocument1.PrinterSettings.PrinterName <> FormWorkspace.CurrentPrinterSettings.PrinterName Then
            PrintDocument1.PrinterSettings.PrinterName = FormWorkspace.CurrentPrinterSettings.PrinterName
        End If

        ' After syncing with the workspace printer name, the code checks that this printer can
        ' actually be reached before any settings are touched.
        If Not PrintUtilities.IsValidPrinter(PrintDocument1.PrinterSettings.PrinterName) Then
            Utilities.ShowWarningMessage("The default printer for this document cannot be accessed. Open the Print dialog and select a different printer.")
            Exit Sub
        End If

        'restrict to Doc pages only
        PrintDocument1.PrinterSettings.MinimumPage = 1
        PrintDocument1.PrinterSettings.MaximumPage = Me.DocumentPages.Pages.Count 'set the pages and selected print range
        PrintDocument1.PrinterSettings.FromPage = 1
        PrintDocument1.PrinterSettings.ToPage = Me.DocumentPages.Pages.Count
        ' Reset here because an earlier dialog print may have left odd/even stepping switched on.
        m_evenOrOddPages = False 'all

        'set the printer controller
        PrintDocument1.PrintController = New System.Drawing.Printing.StandardPrintController

        'print from the margins - be sure to remove border
        PrintDocument1.OriginAtMargins = True

        'force to collate pages
        PrintDocument1.PrinterSettings.Collate = True

        ' Prints exactly one document and one answer key, collated, with no dialog shown.
        ProcessPrintJob(1, 1)

    End Sub

    ''' <summary>
    ''' Processes the normal print job (no regeneration)
    ''' </summary>
    ''' <param name="documents">The number of document copies to print</param>
    ''' <param name="answerKeys">The number of answer key copies to print</param>
    Public Sub ProcessPrintJob(ByVal documents As Integer, ByVal answerKeys As Integer)

        'avoids printing multiple times when Copies are > 1
        If PrintDocument1.PrinterSettings.MaximumCopies > 1 Then

            ' When the printer reports that it can make more than one copy, the whole count goes
            ' into Copies and each part is spooled once. For example, 3 documents and 2 keys give
            ' two Print calls.
            Try

                PrintDocument(documents)

                PrintKey(answerKeys)

            Catch ex As InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is not available.")
            End Try

        Else

            Try

                ' Otherwise every copy is its own one-copy job, with all documents before any
                ' keys. For example, 3 documents and 2 keys give five jobs.
                For iii As Integer = 0 To documents - 1
                    PrintDocument(1)
                Next

                For iii As Integer = 0 To answerKeys - 1
                    PrintKey(1)
                Next

            Catch ex As InvalidPrinterException
                Utilities.ShowWarningMessage("Printer is not available.")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Processes the regenerate print job (regenerates between copies)
    ''' </summary>
    ''' <param name="documents">The number of document copies to print</param>
    ''' <param name="answerKeys">The number of answer key copies to print</param>
    Public Sub ProcessRegeneratePrintJob(ByVal documents As Integer, ByVal answerKeys As Integer)

        Try

            ' Copies is fixed at 1 because every printed copy comes from a different generated
            ' version.
            PrintDocument1.PrinterSettings.Copies = 1
            PrintDocument1.PrinterSettings.Collate = True

            ' Each pass prints one document, then one key if any keys were asked for, so the key
            ' count beyond 1 has no effect. For example, documents = 3 and answerKeys = 5 gives
            ' three documents, each followed by its own key.
            For iii As Integer = 0 To documents - 1

                'document
                PrintDocument(1)

                'keys
                If answerKeys > 0 Then
                    PrintKey(1)
                End If

                'increment version each documentPrint
                'this is to avoid the last page to increment
                If iii <> documents - 1 Then

                    ' With documents = 3, new versions are made only after passes 0 and 1, so two
                    ' regenerations happen in total.
                    IncrementVersioning(1)

                    'generate the pages and the print pages - re-draw screen pages
                    GenerateSets()

                End If

            Next iii

        Catch ex As InvalidPrinterException
            Utilities.ShowWarningMessage("Printer is not available.")
        End Try

    End Sub

    ''' <summary>
    ''' Prints copies of the document
    ''' </summary>
    ''' <param name="documents">Number of copies of the document to print</param>
    ''' <remarks></remarks>
    Private Sub PrintDocument(ByVal documents As Integer)

        ' A count of zero or less prints nothing and leaves every field unchanged.
        If documents > 0 Then

            ' m_printKey = False tells PrintPage to draw the document rather than the key.
            ' m_printPageCount starts at FromPage - 1 because Pages is zero-based; for example,
            ' FromPage 2 starts at index 1.
            m_printKey = False
            PrintDocument1.PrinterSettings.Copies = CType(documents, Short)
            m_printPageCount = PrintDocument1.PrinterSettings.FromPage() - 1

            Try
                PrintDocument1.Print()
            Catch ex2 As Win32Exception
                ' A spooler error shows a message and returns normally, so the caller still goes
                ' on to the next part, such as the answer key.
                Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
                Return
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Prints copies of the key
    ''' </summary>
    ''' <param name="answerKeys">Number of copies of the answer key to print</param>
    Private Sub PrintKey(ByVal answerKeys As Integer)

        If answerKeys > 0 Then

            ' Same setup as PrintDocument, except that m_printKey = True makes each page draw in
            ' its answer-key form.
            m_printKey = True
            PrintDocument1.PrinterSettings.Copies = CType(answerKeys, Short)
            m_printPageCount = PrintDocument1.PrinterSettings.FromPage() - 1

            Try
                PrintDocument1.Print()
            Catch ex2 As Win32Exception
                Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
                Return
            Catch ex3 As ArgumentNullException
                Utilities.ShowErrorMessage(My.Resources.MessagePrintError)
                Return
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Runs once per sheet. It draws the page at m_printPageCount, moves the index forward, and
    ''' sets HasMorePages until the index reaches ToPage.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Where the graphics origin lies on the paper: at the margins where OriginAtMargins moves it
        ' (Windows), at the paper's corner where it does not (Mono).
        Dim iPageLeft As Integer = e.PageSettings.HardMarginX + e.Graphics.Transform.OffsetX
        Dim iPageTop As Integer = e.PageSettings.HardMarginY + e.Graphics.Transform.OffsetY

        Try
            ' Mono's printer graphics places DrawString's text in points while lines are in hundredths
            ' of an inch, so the page is drawn as the page view draws it, at 300 dpi, then printed.
            Using pageImage As New Bitmap(DocumentPages.PageWidth * 3, DocumentPages.PageHeight * 3), pageGraphics As Graphics = Graphics.FromImage(pageImage)
                pageGraphics.Clear(Color.White)
                Me.DocumentPages.Pages(m_printPageCount).Draw(pageGraphics, 0, 0, 3.0F, m_printKey, True, Me.DocumentPages.Pages.Count)
                ' Drawing at minus the origin offset puts the bitmap's corner on the paper's
                ' corner, and the destination size scales it back to the page size. For example, a
                ' hard margin of 25 plus an offset of 75 draws at -100.
                e.Graphics.DrawImage(pageImage, -iPageLeft, -iPageTop, DocumentPages.PageWidth, DocumentPages.PageHeight)
            End Using
        Catch ex As ArgumentOutOfRangeException
            ' An index past the end of Pages, such as a FromPage beyond the page count, ends the
            ' job and resets the counter for the next print.
            e.HasMorePages = False
            m_printPageCount = 0
            Exit Sub
        End Try

        If m_evenOrOddPages Then
            m_printPageCount += 2
        Else
            m_printPageCount += 1
        End If

        ' ToPage is one-based and the index is zero-based. For example, with FromPage 1 and ToPage
        ' 5, all pages print indexes 0 to 4, and stepping by two prints 0, 2 and 4; both then
        ' reach 5 or 6 and stop.
        If m_printPageCount < PrintDocument1.PrinterSettings.ToPage Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' The counter is reset so that a later print does not start from a stale index.
            m_printPageCount = 0
        End If

    End Sub

#End Region

#Region "PROPERTY GRID"

    ''' <summary>
    ''' Nothing clears the grid and disables the option controls. An object loads its properties and
    ''' titles the options bar with its Key.
    ''' </summary>
    Public Sub LoadElementPropertyGrid(ByVal docObject As DocObject)

        If docObject Is Nothing Then

            MyPropertyGrid1.LoadProperties(Nothing)

            'options
            BarOptions.Text = "Options"
            CheckBoxItemSaveOptions.Enabled = False
            ButtonItemExpandAll.Enabled = False
            ButtonItemCollapseAll.Enabled = False

        Else

            MyPropertyGrid1.LoadProperties(docObject)

            'options
            BarOptions.Text = docObject.Key
            CheckBoxItemSaveOptions.Enabled = True
            ButtonItemExpandAll.Enabled = True
            ButtonItemCollapseAll.Enabled = True

        End If

    End Sub

    Public Sub RefreshPropertyGrid()

        MyPropertyGrid1.Refresh()

    End Sub

#End Region

#Region "UNDO AND REDO"

    ''' <summary>
    ''' Adds the current documentdata to the UndoRedo stack
    ''' </summary>
    Public Sub AddUndo()

        'don't add undo for
        '1) certain exceptions (see BlockUndoAdd)
        '2) at start-up

        'addition causes all undos to highlight on menu

        If Me.BlockUndoAdd = False Then

            ' The first call, with no current snapshot, only records a baseline and leaves the
            ' undo buttons alone. Later calls push the current DocumentData onto the stack and
            ' refresh the quick-access undo buttons.
            If Me.UndoRedo.CurrentDocData IsNot Nothing Then

                Me.UndoRedo.AddToStack(Me.DocumentData)

                'turn undo button on
                FormWorkspace.UpdateQatUndoButtons()

            Else

                'initial settings
                Me.UndoRedo.SetCurrent(Me.DocumentData)

            End If

        End If

    End Sub

#End Region

End Class
