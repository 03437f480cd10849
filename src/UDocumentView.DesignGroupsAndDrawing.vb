' Saves the active section as a design group file and loads such a file back as a new section
' placed after the active one. It also redraws the current page into the document picture box and
' applies the document's print settings to the print document. Saving checks the folder, makes a
' preview thumbnail and asks for a name; WriteDesignGroup then writes XML holding the application
' info, the active section and a smaller thumbnail. Loading parses that XML, builds the section in
' ReadDesignGroupSection, prepares its elements, inserts it and calls DrawPage. Zoom is a
' percentage turned into a scale ratio throughout, and m_myGraphics draws onto
' PictureBoxDocument.Image, which DrawPage creates once and DrawPageWithResize replaces.
Option Strict Off

Imports System.Xml
Imports System.Xml.XPath
Imports System.IO.Path
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.ImageUtilities
Imports ZallaLor.MathResourceStudio7.Utilities
Imports ZallaLor.MathResourceStudio7.XmlUtilities
Imports ZallaLor.MathResourceStudio7.XmlReaderWriter
Imports ZallaLor.MathResourceStudio7.FileUtilities
Imports ZallaLor.MathResourceStudio7.PrintUtilities
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Returns True only when the dialog is accepted and the whole XML is written; folder,
    ''' selection, cancel and file-creation failures return False, and only the folder and
    ''' empty-page cases show a warning.
    ''' </summary>
    Public Function SaveDesignGroup() As Boolean
        ' The folder path is built by plain concatenation, and DeleteDesignGroup builds the same
        ' path as its guard, so the two must stay in step.
        Dim designGroupsDirectoryPath As String = AcquireZallaLornologiesDocumentsFolder() & "\Design Objects"

        If Not Directory.Exists(designGroupsDirectoryPath) Then
            ' Each listed creation failure gets the same warning and a False return; other
            ' exception types reach the caller.
            Try
                Directory.CreateDirectory(designGroupsDirectoryPath)
            Catch ex As UnauthorizedAccessException
                ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As NotSupportedException
                ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As ArgumentException
                ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As PathTooLongException
                ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As DirectoryNotFoundException
                ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            Catch ex As IOException
                ShowWarningMessage("Failed to create the design groups folder in personal documents folder. Reason: " & ex.Message)
                Return False
            End Try
        End If

        Dim thumbnail As Image = Nothing

        ' Zoom is a percentage, so a Zoom of 150 gives a ratio of 1.5 for scaling the thumbnail
        ' source.
        Dim thumbnailRatio As Decimal = Zoom * 0.01

        ' A page with no section segments has nothing to preview, so the design gallery button is
        ' collapsed before the warning.
        If DocumentPages.Pages(CurrentPageIndex).SectionSegments.Count = 0 Then
            FormWorkspace.ButtonItemDesignGallery.Expanded = False
            ShowWarningMessage("No section selected.")
            Return False
        End If

        ' Only the active section's segment on the current page is used; if that section has no
        ' segment here, thumbnail stays Nothing and the dialog shows no image.
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(CurrentPageIndex).SectionSegments
            If sectionSegment.SectionIndex = AcquireActiveDataSection().Index Then
                ' The 200 by 200 image is only a preview for the dialog; the file gets its own 120
                ' by 120 thumbnail from WriteDesignGroupThumbnail.
                thumbnail = ImageUtilities.GetDesignGroupThumbnail(sectionSegment, thumbnailRatio, 200, 200)
                Exit For
            End If
        Next

        Using addDesignObjectForm = New FormAddDesignObject()
            addDesignObjectForm.PictureBoxThumbnail.Image = thumbnail

            Dim result = addDesignObjectForm.ShowDialog()
            If result = DialogResult.OK Then
                Dim fs As FileStream = Nothing
                Try
                    ' The typed name becomes the file name as entered, plus .dsg; File.Create
                    ' overwrites a file of the same name, and a name with invalid path characters
                    ' fails inside File.Create and returns False without a message.
                    Dim filePath = designGroupsDirectoryPath & "\" & addDesignObjectForm.TextBoxName.Text & ".dsg"
                    Try
                        fs = File.Create(filePath)
                    Catch ex As ArgumentNullException
                        Return False
                    Catch ex As ArgumentException
                        Return False
                    Catch ex As UnauthorizedAccessException
                        Return False
                    Catch ex As NotSupportedException
                        Return False
                    Catch ex As DirectoryNotFoundException
                        Return False
                    Catch ex As PathTooLongException
                        Return False
                    Catch ex As FileNotFoundException
                        Return False
                    Catch ex As IOException
                        Return False
                    End Try
                    ' The Finally block closes the stream on every return path; after a failed
                    ' create fs is still Nothing, so nothing is closed there.
                    If Not WriteDesignGroup(fs) Then Return False

                    Return True
                Finally
                    If fs IsNot Nothing Then
                        fs.Close()
                        fs.Dispose()
                    End If
                End Try
            Else
                Return False
            End If
        End Using

    End Function

    ''' <summary>
    ''' Deletes only an existing file whose path begins with the design groups folder; any other
    ''' path is ignored without a message. The prefix test is case-sensitive.
    ''' </summary>
    Friend Sub DeleteDesignGroup(path As String)
        Dim designGroupsDirectoryPath As String = AcquireZallaLornologiesDocumentsFolder() & "\Design Objects"
        If path.StartsWith(designGroupsDirectoryPath) AndAlso File.Exists(path) Then File.Delete(path)
    End Sub

    'XML output
    Private Function WriteDesignGroup(fs As FileStream) As Boolean

        Dim settings As New XmlWriterSettings()

        ' NewLineOnAttributes takes effect only with Indent on, so both are set and each attribute
        ' goes on its own line.
        settings.NewLineOnAttributes = True
        settings.Indent = True

        Try
            ' CloseOutput keeps its default, so disposing the writer leaves fs open for
            ' SaveDesignGroup's Finally block to close.
            Using writer As XmlWriter = XmlWriter.Create(fs, settings)
                writer.WriteStartDocument()
                WriteComments(writer)

                ' The root holds the application info, then a Sections wrapper with just the
                ' active section, then an optional Thumbnail. LoadDesignGroup finds Info and
                ' Sections by descendant search in this namespace.
                writer.WriteStartElement("DesignGroup", "http://www.zallalor.com")
                WriteApplicationInfo(writer, String.Empty)

                writer.WriteStartElement("Sections", "http://www.zallalor.com")
                AcquireActiveDataSection().WriteElement(writer)
                writer.WriteEndElement()

                WriteDesignGroupThumbnail(writer)

                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()

                Return True
            End Using

        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        Finally
        End Try
        ' A failed write reaches here and returns the default, False.
    End Function

    ''' <summary>
    ''' Returns the writer it was given, so WriteDesignGroup can ignore the result.
    ''' </summary>
    Private Function WriteDesignGroupThumbnail(writer As XmlWriter) As XmlWriter
        Dim thumbnail As Image = Nothing

        Dim thumbnailRatio As Decimal = Zoom * 0.01

        ' The first segment matching the active section ends the search whether or not a thumbnail
        ' is made; with no match no Thumbnail element is written.
        For Each sectionSegment As PageSectionSegment In DocumentPages.Pages(CurrentPageIndex).SectionSegments
            If sectionSegment.SectionIndex = AcquireActiveDataSection().Index Then
                thumbnail = ImageUtilities.GetDesignGroupThumbnail(sectionSegment, thumbnailRatio, 120, 120)
                If thumbnail IsNot Nothing Then
                    writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
                    ' The image is stored as Base64 text from ImageToBase64String inside an image
                    ' child element.
                    writer.WriteElementString("image", ImageToBase64String(thumbnail))
                    writer.WriteEndElement()
                End If
                Return writer
            End If
        Next

        Return writer
    End Function

    Public Function LoadDesignGroup(filePath As String) As Boolean
        Dim fs As FileStream = Nothing
        ' The template flag is set before anything can fail, so it stays set even when the load
        ' returns False.
        m_isTemplate = True

        ' The open helpers return an empty string on success and error text otherwise; a read-only
        ' open is tried when the read-write open fails.
        Dim errorReadWrite = OpenFileStreamReadWrite(fs, filePath)
        If errorReadWrite <> String.Empty Then
            errorReadWrite = OpenFileStreamReadOnly(fs, filePath)
            If errorReadWrite <> String.Empty Then
                ' The warning appears when both opens report an error, but the load stops only if
                ' no stream was produced.
                ShowWarningMessage(My.Resources.MessageDesignGroupCannotBeOpened & " " & errorReadWrite)
                If fs Is Nothing Then
                    Return False
                End If
            End If
        End If

        Dim doc As XmlDocument = New XmlDocument()
        Try
            ' Malformed XML gives a warning with the message and stack trace, and the stream is
            ' closed before returning False.
            doc.Load(fs)
        Catch ex As XmlException
            ShowWarningMessage(My.Resources.MessageDocumentFileCannotBeOpened & " " & ex.Message & " " & ex.StackTrace)
            fs.Close()
            Return False
        End Try

        Dim navigator = doc.CreateNavigator()
        'reading the application info, but not processing it (except for display)
        Dim iterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
        ' Only the first Info element is read; its child elements go to ReadApplicationInfo, and a
        ' False from it ends the load.
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        If iterator.Count > 0 Then
            If Not ReadApplicationInfo(iterator) Then
                fs.Close()
                Return False
            End If
        End If

        ' The children of the first Sections element are the saved sections; if there are none,
        ' nothing is inserted and the load still returns True.
        iterator = navigator.SelectDescendants("Sections", "http://www.zallalor.com", True)
        iterator.MoveNext()

        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        If iterator.Count > 0 Then
            ReadDesignGroupSection(iterator)
        End If

        fs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Two names map to each section type, e.g. "SectionTwoColumn" and "TwoColumn" both give a
    ''' TwoColumnSection. An unrecognised name returns at once, and nothing from this call is
    ''' inserted.
    ''' </summary>
    Friend Sub ReadDesignGroupSection(iterator As XPathNodeIterator)
        Dim subIterator As XPathNodeIterator
        Dim name As String = String.Empty
        Dim newSection As Section = Nothing
        ' Each pass builds a section and reads its elements into it, but only the last section
        ' built is passed to SetupAfterDesignGroupOpen and LoadDesignGroupSection after the loop.
        While iterator.MoveNext()
            subIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            name = subIterator.Current.Name
            Select Case name
                Case "OneColumn", "SectionOneColumn"
                    newSection = New OneColumnSection()
                Case "TwoColumn", "SectionTwoColumn"
                    newSection = New TwoColumnSection()
                Case "AutoColumn", "SectionAutoFlow"
                    newSection = New AutoColumnSection()
                Case "AnswerBlock", "SectionAnswerBlock"
                    newSection = New AnswerBlockSection()
                Case Else
                    Return
            End Select
            newSection.ReadElement(subIterator)

            ' Element data is found by a descendant search for Elements under the section node and
            ' read into newSection.
            Dim elementIterator As XPathNodeIterator = subIterator.Current.SelectDescendants("Elements", "http://www.zallalor.com", True)
            elementIterator.MoveNext()
            elementIterator = elementIterator.Current.SelectChildren(XPathNodeType.Element)
            If elementIterator.Count > 0 Then
                ReadElements(elementIterator, newSection, True, False)
            End If
        End While

        SetupAfterDesignGroupOpen(newSection)
        LoadDesignGroupSection(newSection)


    End Sub

    ''' <summary>
    ''' Inserts right after the active section and raises the active index by one so it points at
    ''' the new section: with the active section at index 2, the new one goes to 3 and
    ''' ActiveDataSectionIndex becomes 3. With no active section it is appended and the index is set
    ''' to 0.
    ''' </summary>
    Private Sub LoadDesignGroupSection(newSection As Section)
        Dim activeSection = AcquireActiveDataSection()

        If activeSection IsNot Nothing Then
            DocumentData.Sections.InsertAfter(activeSection.Index, newSection)
            DocumentData.ActiveDataSectionIndex += 1
        Else
            DocumentData.Sections.Add(newSection)
            DocumentData.ActiveDataSectionIndex = 0
        End If

        DocumentData.SelectedObject = newSection

        ' activeSection is fetched again so it refers to the inserted section; its key uses the
        ' one-based position, so index 3 gives "Section 4 " followed by the column type.
        activeSection = AcquireActiveDataSection()

        activeSection.Key = "Section " & (activeSection.Index + 1) & " " & activeSection.ColumnType
        LoadElementPropertyGrid(activeSection)
        RefreshActiveElementAndBuild()
        ' The page is looked up only after RefreshActiveElementAndBuild has run, and then that
        ' page is drawn.
        CurrentPageIndex = GetCurrentPageForSection()
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Each element gets the section's Index, a new key from GetElementKey based on its name, and
    ''' the page inside width for SetupAfterOpen.
    ''' </summary>
    Friend Sub SetupAfterDesignGroupOpen(newSection As Section)
        For Each dataElement As Element In newSection.DataElements
            dataElement.SectionIndex = newSection.Index
            dataElement.Key = GetElementKey(dataElement.Name)
            dataElement.SetupAfterOpen(DocumentPages.PageInsideWidth)
        Next

    End Sub

    ''' <summary>
    ''' Returns without drawing when there are no pages or pageIndex is past the end; with 3 pages,
    ''' a pageIndex of 3 draws nothing.
    ''' </summary>
    Private Sub DrawPage(pageIndex As Integer)
        If DocumentPages.Pages Is Nothing Then
            Return
        End If

        If DocumentPages.Pages.Count < 1 Then
            Return
        End If

        If Not DocumentPages.Pages.Count > pageIndex Then
            Return
        End If

        Dim theRatio As Single = Zoom * 0.01

        Dim sizeToUse As Size

        ' The bitmap and m_myGraphics are created only on the first draw; later calls reuse them
        ' at their old size, and DrawPageWithResize rebuilds both at the current zoom.
        If PictureBoxDocument.Image Is Nothing Then 'set it up

            ' A PageWidth of 850 at Zoom 150 gives 1275; Option Strict Off lets the Single product
            ' convert to the Integer size with rounding.
            sizeToUse.Width = DocumentPages.PageWidth * theRatio
            sizeToUse.Height = DocumentPages.PageHeight * theRatio

            Try
                ' Bitmap throws ArgumentException for a zero, negative or too-large size, and the
                ' fixed 425 by 550 bitmap is used instead.
                PictureBoxDocument.Image = New Bitmap(sizeToUse.Width, sizeToUse.Height)
            Catch ex As ArgumentException
                sizeToUse.Width = 425
                sizeToUse.Height = 550
                PictureBoxDocument.Image = New Bitmap(sizeToUse.Width, sizeToUse.Height)
            End Try
            PictureBoxDocument.Size = sizeToUse
            m_myGraphics = Graphics.FromImage(PictureBoxDocument.Image)
        End If

        m_myGraphics.Clear(Color.White)

        ' An ArgumentOutOfRangeException while drawing is swallowed, so the surround, refresh and
        ' navigation update still run on what was drawn.
        Try
            DocumentPages.Pages(pageIndex).Draw(m_myGraphics, 0, 0, theRatio, m_answerKey, False, DocumentPages.Pages.Count)
        Catch ex As ArgumentOutOfRangeException
        End Try

        ' OpeningSavedDocument chooses the initial form of the active-element surround over the
        ' normal one.
        If OpeningSavedDocument Then
            DrawInitialActiveElementSurround(m_myGraphics, theRatio, pageIndex)
        Else
            DrawActiveElementSurround(m_myGraphics, theRatio, pageIndex)
        End If

        PictureBoxDocument.Show()

        PictureBoxDocument.Refresh()
        ' Navigation state is updated here but not in DrawPageWithResize.
        UpdateNavigationState()
    End Sub


    ''' <summary>
    ''' Always rebuilds the bitmap and graphics at the current zoom, and does no page-index check or
    ''' exception handling around Draw.
    ''' </summary>
    Private Sub DrawPageWithResize(pageNumber As Integer)
        Dim theRatio As Single = Zoom * 0.01

        'now correct size
        Dim correctedWidth As Integer = DocumentPages.PageWidth * theRatio
        Dim correctedHeight As Integer = DocumentPages.PageHeight * theRatio
        Dim sizeToUse As Size
        sizeToUse.Width = correctedWidth
        sizeToUse.Height = correctedHeight
        Try
            PictureBoxDocument.Image = New Bitmap(sizeToUse.Width, sizeToUse.Height)
        Catch ex As ArgumentException
            sizeToUse.Width = 425
            sizeToUse.Height = 550
            PictureBoxDocument.Image = New Bitmap(sizeToUse.Width, sizeToUse.Height)
        End Try
        PictureBoxDocument.Size = sizeToUse
        m_myGraphics = Graphics.FromImage(PictureBoxDocument.Image)
        m_myGraphics.Clear(Color.White)
        DocumentPages.Pages(pageNumber).Draw(m_myGraphics, 0, 0, theRatio, m_answerKey, False, DocumentPages.Pages.Count)

        If OpeningSavedDocument Then
            DrawInitialActiveElementSurround(m_myGraphics, theRatio, pageNumber)
        Else
            DrawActiveElementSurround(m_myGraphics, theRatio, pageNumber)
        End If
        PictureBoxDocument.Show()
        PictureBoxDocument.Refresh()
    End Sub

    Public Sub SetPrinterAndPageSettings()
        'sets the printer's settings to the document's specified settings
        PrintDocument1.PrinterSettings = DeepClone(FormWorkspace.CurrentPrinterSettings)
        Dim paperSizeFound As Boolean = False
        Dim paperSizeAltered As Boolean = False
        Dim paperWidth As Integer
        Dim paperHeight As Integer

        ' With a printer, the stored paper kind, orientation, margins and printable area are
        ' applied to PrintDocument1; with no printer or a blank kind, only a paper size named
        ' "Letter" with the stored dimensions is set.
        If PrinterInstalled() Then
            If DocumentPages.PrintSettings.PaperSizeKind.Trim <> String.Empty Then
                Try
                    For Each printerPaperSize As PaperSize In PrintDocument1.PrinterSettings.PaperSizes
                        ' Matches by the PaperKind enum name, so a stored "A4" matches a printer
                        ' size whose Kind is A4.
                        If printerPaperSize.Kind.ToString = DocumentPages.PrintSettings.PaperSizeKind.Trim Then
                            PrintDocument1.DefaultPageSettings.PaperSize = printerPaperSize
                            paperSizeFound = True
                            ' If the matched printer size differs from the stored width or height,
                            ' it is replaced below by a size built from the stored kind and
                            ' dimensions.
                            If printerPaperSize.Width <> DocumentPages.PrintSettings.PaperWidth Or printerPaperSize.Height <> DocumentPages.PrintSettings.PaperHeight Then
                                paperSizeAltered = True
                            End If
                            Exit For
                        End If
                    Next
                Catch ex As Drawing.Printing.InvalidPrinterException
                Catch ex As AccessViolationException
                End Try

                ' With no match, a new size named after the stored kind is built from the stored
                ' dimensions.
                If Not paperSizeFound Then
                    Dim newPaperSize As New PaperSize(DocumentPages.PrintSettings.PaperSizeKind, DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
                    PrintDocument1.DefaultPageSettings.PaperSize = newPaperSize
                End If
                If paperSizeAltered Then
                    Dim newPaperSize As New PaperSize(DocumentPages.PrintSettings.PaperSizeKind, DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
                    PrintDocument1.DefaultPageSettings.PaperSize = newPaperSize
                End If

                ' Each setting has its own Try, so an OverflowException on one does not skip the
                ' ones after it.
                Try
                    PrintDocument1.DefaultPageSettings.Landscape = DocumentPages.PrintSettings.Landscape
                Catch ex As OverflowException

                End Try
                Try
                    PrintDocument1.DefaultPageSettings.Margins.Left = DocumentPages.PrintSettings.MarginsLeft
                Catch ex As OverflowException

                End Try
                Try
                    PrintDocument1.DefaultPageSettings.Margins.Top = DocumentPages.PrintSettings.MarginsTop
                Catch ex As OverflowException

                End Try
                Try
                    PrintDocument1.DefaultPageSettings.Margins.Right = DocumentPages.PrintSettings.MarginsRight
                Catch ex As OverflowException
                End Try
                Try
                    PrintDocument1.DefaultPageSettings.Margins.Bottom = DocumentPages.PrintSettings.MarginsBottom
                Catch ex As OverflowException

                End Try
                Try
                    ' The printer's printable area is copied into the document settings; if
                    ' reading it fails, the earlier stored values remain.
                    Dim area As RectangleF = PrinterPrintableArea()
                    DocumentPages.PrintSettings.PrintableAreaLeft = area.Left
                    DocumentPages.PrintSettings.PrintableAreaTop = area.Top
                    DocumentPages.PrintSettings.PrintableAreaWidth = area.Width
                    DocumentPages.PrintSettings.PrintableAreaHeight = area.Height
                Catch ex As OverflowException
                Catch ex As Drawing.Printing.InvalidPrinterException
                Catch ex As NullReferenceException

                End Try
            Else
                'papersizekind was blank
                Dim newPaperSize As New PaperSize("Letter", DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
                PrintDocument1.DefaultPageSettings.PaperSize = newPaperSize
            End If
        Else
            'no printer installed
            Dim newPaperSize As New PaperSize("Letter", DocumentPages.PrintSettings.PaperWidth, DocumentPages.PrintSettings.PaperHeight)
            PrintDocument1.DefaultPageSettings.PaperSize = newPaperSize
        End If

        Try
            ' If reading the applied paper size throws, the stored width and height are used
            ' instead.
            paperWidth = PrintDocument1.DefaultPageSettings.PaperSize.Width
        Catch ex As AccessViolationException
            paperWidth = DocumentPages.PrintSettings.PaperWidth
        Catch ex As Drawing.Printing.InvalidPrinterException
            paperWidth = DocumentPages.PrintSettings.PaperWidth
        End Try
        Try
            paperHeight = PrintDocument1.DefaultPageSettings.PaperSize.Height
        Catch ex As AccessViolationException
            paperHeight = DocumentPages.PrintSettings.PaperHeight
        Catch ex As Drawing.Printing.InvalidPrinterException
            paperHeight = DocumentPages.PrintSettings.PaperHeight
        End Try
        'Detect bad settings
        If DocumentPages.PrintSettings.PrintableAreaWidth = 0 Then
            ' A zero printable width counts as unset and is rebuilt from paper size and margins:
            ' width 850 with left and right margins of 100 gives left 100 and width 650.
            DocumentPages.PrintSettings.PrintableAreaLeft = DocumentPages.PrintSettings.MarginsLeft
            DocumentPages.PrintSettings.PrintableAreaTop = DocumentPages.PrintSettings.MarginsTop
            DocumentPages.PrintSettings.PrintableAreaWidth = DocumentPages.PrintSettings.PaperWidth - DocumentPages.PrintSettings.MarginsLeft - DocumentPages.PrintSettings.MarginsRight
            DocumentPages.PrintSettings.PrintableAreaHeight = DocumentPages.PrintSettings.PaperHeight - DocumentPages.PrintSettings.MarginsTop - DocumentPages.PrintSettings.MarginsBottom
        End If
        ' Uses the landscape flag and paper size as applied above; with no printer nothing was
        ' applied, so the stored flag stands.
        DocumentPages.SetPageDimensions(If(PrinterInstalled(), PrintDocument1.DefaultPageSettings.Landscape, DocumentPages.PrintSettings.Landscape), paperWidth, paperHeight)

    End Sub


End Class
