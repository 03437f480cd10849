Imports System.IO
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items

Partial Public Class UDocumentView
    Inherits UserControl

#Region " Document Data Exchange"

#Region " Public Properties "

#End Region


#Region " Save Document "

    Friend Function Save() As Boolean

        ' Save Document data to a file. Saving will happen without prompting if 
        '   the document already exists. 

        Dim result As Boolean

        ' An empty path or the literal "My File Path" means the document has never been saved,
        ' so the user is asked for a location.
        If FilePath = String.Empty OrElse FilePath = "My File Path" Then

            result = TrySaveAs()

        Else

            Try
                ' SaveDocument writes to a temporary file, which then replaces the file at
                ' FilePath, so the old contents stay until the new data is fully written.
                Dim tempPath As String = FilePath & ".tmp"
                Dim fs As FileStream = File.Create(tempPath)
                If SaveDocument(fs) Then
                    fs.Close()
                    If File.Exists(FilePath) Then File.Replace(tempPath, FilePath, Nothing) Else File.Move(tempPath, FilePath)
                    result = True
                    UpdateAfterSave()
                End If
                fs.Close()
                If File.Exists(tempPath) Then File.Delete(tempPath)


            Catch ex1 As System.ArgumentNullException
                ' Any failure to open or write the existing path falls back to the Save As
                ' dialog rather than reporting an error. IOException is caught last because
                ' the three IO exceptions above derive from it and would otherwise never be
                ' reached.
                result = TrySaveAs()

            Catch ex2 As System.ArgumentException
                result = TrySaveAs()

            Catch ex3 As System.UnauthorizedAccessException
                result = TrySaveAs()

            Catch ex4 As System.NotSupportedException
                result = TrySaveAs()

            Catch ex5 As System.IO.DirectoryNotFoundException
                result = TrySaveAs()

            Catch ex6 As System.IO.PathTooLongException
                result = TrySaveAs()

            Catch ex7 As System.IO.FileNotFoundException
                result = TrySaveAs()

            Catch ex8 As System.IO.IOException
                result = TrySaveAs()

            End Try


        End If

        If result = True Then UpdateAfterSave()

        Return result

    End Function

    Private Function TrySaveAs() As Boolean

        ' If the document does not have a path yet, or something goes 
        '   wrong, invoke SaveAs instead. 

        Dim result As Boolean

        ' The result is False when the user cancels the dialog or the save fails; FilePath is
        ' then left unchanged.
        If SaveAs() Then
            result = True
        Else
            result = False
        End If

        Return result

    End Function

    Private Sub UpdateAfterSave()

        ' Update the tab tooltip and text of the current document. 

        FormWorkspace.TabControlDocuments.SelectedTab.Tooltip = FilePath
        ' This writes to whichever tab is selected, so this document must be the selected tab
        ' when a save completes.
        FormWorkspace.TabControlDocuments.SelectedTab.Text = FileName

        ' Refresh the active element and rebuild the document. 
        RefreshActiveElementAndBuild()

        ' The flag is cleared only after the rebuild, so the document is marked unchanged once
        ' the rebuild has finished.
        DocumentIsChanged = False

        ' This runs after DocumentIsChanged is cleared, so the save buttons show the saved
        ' state.
        FormWorkspace.UpdateQatSaveButtons()

    End Sub


#End Region


#Region " Save As "

    Friend Function SaveAs() As Boolean

        ' Save document to an assigned path. Used if saving for the first 
        '   time or if user wants to store the file in a different location. 

        Dim result As Boolean
        Dim newFilePath As String = Nothing

        ' Configure the SaveFileDialog
        Dim dialog As New SaveFileDialog
        ' Set FilePath to a suggested default
        dialog.InitialDirectory = FileUtilities.AcquireDocumentsDirectory()
        ' With AddExtension and DefaultExt set, the dialog appends ".mrd" when the user types
        ' a name without an extension.
        dialog.AddExtension = True
        dialog.Filter = "Math Resource Document (*.mrd)|*.mrd"
        dialog.CheckPathExists = True
        dialog.ValidateNames = True
        dialog.OverwritePrompt = True
        dialog.DefaultExt = ".mrd"
        ' The current file name is offered as the suggested name.
        dialog.FileName = Me.FileName

        ' Prompt user for new file path - SaveAs
        Dim dr As DialogResult = dialog.ShowDialog()
        ' Cancel, or a dialog with no file name, returns False before FilePath or FileName are
        ' changed.
        If dr = Windows.Forms.DialogResult.OK Then
            If dialog.FileName IsNot Nothing Then
                newFilePath = dialog.FileName
            Else
                dialog.Dispose()
                Return False
            End If
        Else
            dialog.Dispose()
            Return False
        End If

        ' Make sure that new file path is set as the default directory path
        If Path.GetDirectoryName(newFilePath) <> FormWorkspace.AppSettings.MyDefaultFolders.Documents Then FormWorkspace.AppSettings.MyDefaultFolders.Documents = Path.GetDirectoryName(newFilePath)
        ' Release SaveFileDialog resource
        dialog.Dispose()

        ' Make sure the file is not already open.
        ' Don't start the save process if the file is open.
        If newFilePath <> Me.FilePath Then
            ' Saving over the document's own path is always allowed. Any other path that is
            ' open in the workspace is refused, so one file is not written from two places.
            If FormWorkspace.IsOpen(newFilePath) Then Return False
        End If

        ' Attempt save. Release resources. 
        Dim fs As FileStream = Nothing
        Try
            ' A path that cannot be created returns False, leaving FilePath and FileName as
            ' they were.
            fs = File.Create(newFilePath)
        Catch ex1 As System.ArgumentNullException
            Return False
        Catch ex2 As System.ArgumentException
            Return False
        Catch ex3 As System.UnauthorizedAccessException
            Return False
        Catch ex4 As System.NotSupportedException
            Return False
        Catch ex5 As System.IO.DirectoryNotFoundException
            Return False
        Catch ex6 As System.IO.PathTooLongException
            Return False
        Catch ex7 As System.IO.FileNotFoundException
            Return False
        Catch ex8 As System.IO.IOException
            Return False
        End Try

        Try
            If Not SaveDocument(fs) Then Return False
            ' If saved, add new filePath and fileName to FileData object
            Me.FilePath = newFilePath
            Me.FileName = FileUtilities.GetFileNameFromPath(newFilePath)

            ' Title groups show the file's new path and name, also after the file was renamed outside
            ' the program.
            UpdateFileInfoForTitleGroups()

            ' Add new file to the Recent Documents list. 
            RecentDocumentUtilities.AddToRecentDocuments(Me.FilePath)

            ' perform any needed post-save updates. 
            UpdateAfterSave()

            result = True

        Finally
            ' The stream is disposed even when one of the post-save steps throws.
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
        End Try

        Return result

    End Function

#End Region


#Region "SaveAsTemplate"

    Friend Function SaveAsTemplate() As Boolean


        ' Save Document as a template to the shared Templates folder.
        ' The goal here is to preview the first page of the
        '   template in the FormAddTemplate form

        Dim templatesFolder As String = FileUtilities.AcquireTemplatesFolder()

        ' acquire the existing Page 1 for preview
        Dim page1 As Page = GetDocumentPage()

        ' create a thumbnail of the existing page
        Dim pageImage As Image = Nothing
        ' An empty document has no page 1, so the form opens without a preview image.
        If page1 IsNot Nothing Then
            ' The 155 x 200 size matches the thumbnail stored inside saved documents.
            pageImage = ImageUtilities.GetDocumentThumbnail(page1,
                                                    155, 200,
                                                    DocumentPages.Pages.Count)
        End If


        ' open the Add Template form to collect a template name and place in Templates.
        Using f As New FormAddTemplate

            If pageImage IsNot Nothing Then f.PictureBox.Image = pageImage

            Dim dr As DialogResult = f.ShowDialog()

            If dr = DialogResult.OK Then

                Dim templateFilePath As String = String.Empty
                Dim fs As FileStream = Nothing

                Try
                    templateFilePath = templatesFolder & "\" & f.TextBoxName.Text & ".mrd"
                    ' A Nothing stream means the file could not be opened; the template is not
                    ' written in that case.
                    fs = FileUtilities.OpenFileStreamWrite(templateFilePath, True, "Template could not be saved.")
                    If fs Is Nothing Then Return False

                    ' Save AS is not applicable here. Document is an exact duplicate of this one.
                    If SaveDocument(fs) Then
                        fs.Flush()
                        ' Only the tab tooltip shows the template path. FilePath is not
                        ' changed, so a later Save still writes to the document's own file.
                        FormWorkspace.TabControlDocuments.SelectedTab.Tooltip = templateFilePath
                        FormWorkspace.TabControlDocuments.SelectedTab.Text = FileName
                        Return True
                    End If

                    Return False

                Catch ex1 As IOException
                    Return False

                Finally
                    ' An IOException while closing is ignored, because the method has already
                    ' decided what it returns.
                    Try
                        If fs IsNot Nothing Then
                            fs.Dispose()
                        End If
                    Catch ex As IOException

                    End Try

                End Try

            End If
        End Using

        Return False

    End Function

    Private Function GetDocumentPage() As Page

        ' Acquire the data page representing page 1 of this document

        Dim firstPage As Page = Nothing

        ' Returns Nothing when the document has no pages; callers then skip the thumbnail.
        If DocumentPages.Pages.Count > 0 Then
            firstPage = DocumentPages.Pages(0)
        End If

        Return firstPage

    End Function

#End Region


#Region " Write Document Data from Properties "

    Private Function SaveDocument(ByVal fs As FileStream) As Boolean


        Dim settings As New XmlWriterSettings
        ' Together with Indent, this puts each attribute on its own line.
        settings.NewLineOnAttributes = True
        settings.Indent = True
        ' Encoding.Unicode writes UTF-16 with a byte order mark.
        settings.Encoding = System.Text.Encoding.Unicode

        Try
            Using New Hourglass

                FormWorkspace.ProgressStart("Please wait while your document is saved.")

                ' Pause to give progress bar time to paint
                Utilities.PauseForEvents(200)

                ' The application stays locked while the XML is written. The Finally block
                ' always unlocks it, including after a Return or an exception.
                FormWorkspace.LockApplication(True)

                ' Pause to allow events to get caught up. 
                Utilities.PauseForEvents(500)

                ' XmlWriter.Create over a stream leaves the stream open when the writer is
                ' disposed, so the caller still owns and closes fs.
                Using writer As XmlWriter = XmlWriter.Create(fs, settings)

                    writer.WriteStartDocument()

                    XmlUtilities.WriteComments(writer)

                    ' Document, Properties, Sections and Thumbnail all use this one namespace
                    ' URI.
                    writer.WriteStartElement("Document", "http://www.zallalor.com")

                    XmlUtilities.WriteApplicationInfo(writer, "Template")

                    writer.WriteStartElement("Properties", "http://www.zallalor.com")
                    ' Document properties and print settings are written into the same
                    ' Properties element, in this order.
                    DocumentData.Properties.WriteProperties(writer)

                    DocumentPages.PrintSettings.WriteProperties(writer)

                    writer.WriteEndElement() ' End Properties

                    writer.WriteStartElement("Sections", "http://www.zallalor.com")
                    ' Sections are written in list order. The answer block code reads section
                    ' positions in that same order.
                    For Each s In DocumentData.Sections
                        s.WriteElement(writer)
                    Next
                    writer.WriteEndElement() ' End Sections

                    ' Thumbnail is the last child of Document and is left out entirely when
                    ' there is no page to draw.
                    WriteDocumentThumbnail(writer)

                    writer.WriteEndElement()
                    writer.WriteEndDocument()

                    writer.Flush()

                    ' Returning from inside the Using blocks still disposes the writer and
                    ' runs the Finally block below.
                    Return True

                End Using

            End Using

        Catch ex1 As IOException

            ' Only IO and XML exceptions are shown to the user here; any other exception
            ' passes to the caller after Finally runs.
            FormWorkspace.ProgressClose()

            FormWorkspace.LockApplication(False)

            ' Pause to allow events to get caught up. 
            Utilities.PauseForEvents(1000)

            Utilities.ShowErrorMessage("Document could not be saved. Reason: " & ex1.Message)

        Catch ex2 As XmlException

            FormWorkspace.ProgressClose()

            FormWorkspace.LockApplication(False)

            ' Pause to allow events to get caught up. 
            Utilities.PauseForEvents(1000)

            Utilities.ShowErrorMessage("Document could not be saved. Reason: " & ex2.Message)

        Finally

            ' Pause to allow events to get caught up. 
            Utilities.PauseForEvents(1000)

            FormWorkspace.ProgressClose()

            ' Pause to allow events to get caught up. 
            Utilities.PauseForEvents(500)

            FormWorkspace.LockApplication(False)

        End Try

        ' This line is reached only after one of the handled exceptions.
        Return False

    End Function

    Private Function WriteDocumentThumbnail(writer As XmlWriter) As XmlWriter

        Dim documentPage As Page = GetDocumentPage()
        ' With no pages the writer is returned untouched and no Thumbnail element is written.
        If documentPage Is Nothing Then Return writer

        Dim thumbnail As Image = ImageUtilities.GetDocumentThumbnail(documentPage,
                                                                     155, 200,
                                                                     DocumentPages.Pages.Count)
        If thumbnail Is Nothing Then Return writer

        writer.WriteStartElement("Thumbnail", "http://www.zallalor.com")
            ' Write thumbnail image in tag name 'image'
            writer.WriteElementString("image", ImageUtilities.ImageToBase64String(thumbnail))
        writer.WriteEndElement() ' end Thumbnail
        thumbnail.Dispose()

        ' The same writer is returned so the caller can keep writing.
        Return writer

    End Function


#End Region


#Region "AnswerBlocks"

    Friend Sub AddAnswerBlock()

        ' Add an Answer Block to the current workspace from the ribbon button or menu.

        Dim answerBlock As New CumulativeAnswerBlockElement
        LoadElementOptions(answerBlock, True)

        ProcessNewElement(answerBlock)

    End Sub


    Private Function HasAnswerBlock() As Boolean

        ' Determine if there is an Answer Block Section with an Answer Block
        '   on the page that holds the active data section.

        Dim activeSection As Section = AcquireActiveDataSection()

        If activeSection IsNot Nothing Then

            ' Acquire the section index of the active data section
            Dim startIndex As Integer = activeSection.Index

            ' The search starts at the active section and moves forward, so it finds the first
            ' answer block at or after that section.
            Dim element As CumulativeAnswerBlockElement = GetAnswerBlock(startIndex)

            If element IsNot Nothing Then Return True

        End If

        Return False


    End Function

    Private Sub UpdateAnswerBlock()

        ' Update the Answer Block nearest the current Data Section Index. 

        Dim activeSection As Section = AcquireActiveDataSection()

        If activeSection IsNot Nothing Then

            ' Acquire the section index of the active data section
            Dim startIndex As Integer = activeSection.Index

            ' get the Answer Block on this page
            Dim element As CumulativeAnswerBlockElement = GetAnswerBlock(startIndex)

            If element IsNot Nothing Then

                ' A block covers the sections after the previous answer block up to the one
                ' just before itself. For example, with answer blocks at sections 2 and 6 and
                ' the active section at 4, the block at 6 gets endIndex 5 and start 2, and
                ' collects sections 2 to 5.
                Dim endIndex As Integer = element.SectionIndex - 1
                Dim answerBlockStartIndex As Integer = GetStartIndex(endIndex)
                Dim answerBlockItems As List(Of ItemCollection) = GetAnswerBlockItems(answerBlockStartIndex, endIndex)

                element.UpdateAnswerBlockSegments(answerBlockItems)

                element.Refresh()

            End If

        End If

    End Sub

    Private Function HasAnswerBlocks() As Boolean

        ' This routine is used to see if a document has an Answer 
        '   Block anywhere. It could be located on a completely 
        '   different page from the page containing the active 
        '   data section. 

        For Each s As Section In DocumentData.Sections
            ' Answer block sections are identified only by this exact name. All routines in
            ' this region use the same literal.
            If s.Name = "Answer Block Section" Then
                Return True
            End If
        Next

        ' No Answer Block Section in document. 
        Return False

    End Function

    Private Sub UpdateAnswerBlocks()

        ' This routine is used to update every Answer 
        '   Block anywhere in the document. It could be located on a 
        '   completely different page from the page containing the 
        '   active data section. 

        ' This is expensive to run. Use it only when this is required, 
        '   such as after an Edit Paste operation. 

        Dim answerBlockSectionIndex As Integer
        Dim answerBlockElement As CumulativeAnswerBlockElement
        Dim startIndex As Integer
        Dim answerBlockItems As List(Of ItemCollection)

        For Each ds As Section In DocumentData.Sections
            If ds.Name = "Answer Block Section" Then
                answerBlockSectionIndex = ds.Index
                ' A section with this name but no CumulativeAnswerBlockElement as its active
                ' element is skipped.
                answerBlockElement = TryCast(ds.AcquireActiveDataElement, CumulativeAnswerBlockElement)

                If answerBlockElement IsNot Nothing Then
                    Dim endIndex As Integer = answerBlockSectionIndex - 1
                    ' If no answer block lies at or before endIndex, the start is 0. A block
                    ' at section 0 gives endIndex -1 and an empty item list.
                    startIndex = GetStartIndex(endIndex)  ' 99% of the time this will be zero
                    answerBlockItems = GetAnswerBlockItems(startIndex, endIndex)
                    answerBlockElement.UpdateAnswerBlockSegments(answerBlockItems)
                    answerBlockElement.Refresh()
                End If
            End If
        Next

    End Sub

    Private Function GetAnswerBlock(ByVal startIndex As Integer) As CumulativeAnswerBlockElement

        ' Acquire any Answer Block that exists on this page. There can only
        '   be one Answer Block Section per page, so if it exists, use it to 
        '   update the cumulative Answer Block on the current page. 

        Dim answerBlock As CumulativeAnswerBlockElement = Nothing

        For index As Integer = startIndex To DocumentData.Sections.Count - 1
            Dim candidateSection As Section = DocumentData.Sections(index)
            If candidateSection.Name = "Answer Block Section" Then
                Dim elmt As Element = candidateSection.AcquireActiveDataElement()
                answerBlock = TryCast(elmt, CumulativeAnswerBlockElement)
                If answerBlock IsNot Nothing Then
                    ' Index is used both as a list position and as the stored SectionIndex, so
                    ' the two must agree for the range lookups to work.
                    answerBlock.SectionIndex = candidateSection.Index
                    Exit For
                End If
            End If
        Next

        Return answerBlock

    End Function

    Private Function GetAnswerBlockItems(ByVal startIndex As Integer, ByVal endIndex As Integer) As List(Of ItemCollection)


        Dim items As ItemCollection
        Dim listOfItems As List(Of ItemCollection) = New List(Of ItemCollection)

        Dim esmt As ExerciseSet
        Dim no As Integer

        ' Both ends are inclusive. When startIndex is greater than endIndex the loop does not
        ' run and the list comes back empty.
        For index As Integer = startIndex To endIndex
            Dim ds As Section = DocumentData.Sections(index)
            For Each elmt As Element In ds.DataElements
                If elmt.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    ' cast the element as an ExerciseSet
                    esmt = TryCast(elmt, ExerciseSet)
                    If esmt IsNot Nothing Then
                        ' retrieve the Answer Block items
                        If esmt.IsActiveActivity Then
                            items = esmt.GetAnswerBlockItems(DocumentData.Properties.Numbering.NumberingSystem, no)
                            items.SetName = esmt.Name
                            items.SetTitle = esmt.Title.Text
                            items.SetLetter = esmt.Title.NumberingLetter
                            items.HasNoAnswers = esmt.HasNoAnswers
                            ' Items are added in document order: section by section, then
                            ' element by element.
                            listOfItems.Add(items)
                        End If
                    End If
                End If
            Next

        Next

        Return listOfItems

    End Function

    Private Function GetStartIndex(ByVal endIndex As Integer) As Integer

        ' from zero to the Answer Block index

        Dim startIndex As Integer

        For index As Integer = 0 To endIndex
            Dim candidateSection As Section = DocumentData.Sections(index)
            If candidateSection.Name = "Answer Block Section" Then
                ' The last match wins, so this is the nearest answer block at or before
                ' endIndex; it is 0 when there is none.
                startIndex = candidateSection.Index
            End If
        Next

        Return startIndex

    End Function

    Private Function GetEndIndex(ByVal startIndex As Integer) As Integer

        ' from data element index to the Answer Block index

        Dim endIndex As Integer

        For index As Integer = 0 To startIndex - 1
            Dim candidateSection As Section = DocumentData.Sections(index)
            If candidateSection.Name = "Answer Block Section" Then
                ' The last match before startIndex wins; the result is 0 when no answer block
                ' comes earlier.
                endIndex = candidateSection.Index
            End If
        Next

        Return endIndex

    End Function


#End Region


#Region "Exercise Sets"

    Private Function HasInactiveActivities() As Boolean

        ' Check the document for any inactive ExerciseSet elements. 
        '   If an inactive element is found, this search can terminate. 

        Dim hasHiddenElements As Boolean
        Dim esmt As ExerciseSet = Nothing

        For Each docSection As Section In DocumentData.Sections
            For Each elmt As Element In docSection.DataElements
                If elmt.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    ' DirectCast relies on ElementType matching the object's real type and
                    ' throws if the two disagree.
                    esmt = DirectCast(elmt, ExerciseSet)
                    If esmt.IsActiveActivity = False Then
                        hasHiddenElements = True
                        ' This leaves only the inner loop. The check after the inner loop ends
                        ' the outer one.
                        Exit For
                    End If
                End If
            Next
            If hasHiddenElements Then Exit For
        Next

        Return hasHiddenElements

    End Function


    Public Function AcquireActiveDataSection() As Section

        ' Acquire the section in the document that is currently set as active. 
        ' There is always a data section, and there may be a template section. 

        If DocumentData.Sections.Count < 1 Then Return Nothing

        Dim activeSection As Section

        Try
            ' An index that is negative or past the end gives Nothing instead of an exception.
            activeSection = DocumentData.Sections(DocumentData.ActiveDataSectionIndex)
        Catch ex As ArgumentOutOfRangeException
            activeSection = Nothing
        End Try

        Return activeSection

    End Function

    ' Generate new element options screen for Exercise Sets
    Public Sub AddExerciseSetElement(listName As String, blockMessages As Boolean, isActive As Boolean)

        ' Add a number of predefined Exercise Set elements to the workspace. 

        For Each s As SetReference In FormWorkspace.SetReferences.Items
            If s.ListName = listName Then

                ' The class is created by name, so s.ClassName must name a type in this
                ' namespace that derives from Element.
                Dim className As String = "ZallaLor.MathResourceStudio7." & s.ClassName
                Dim newElement As Element = CType(Utilities.CreateInstance(className), Element)
                newElement.IsActiveActivity = FormWorkspace.GetElementIsActive(s)

                If newElement IsNot Nothing Then
                    LoadElementOptions(newElement, True)
                    ' Options and message blocking are set before Load and
                    ' ExerciseSetGenerate, so those calls already see them.
                    If blockMessages Then newElement.BlockMessages = True
                    newElement.Load()
                    newElement.ExerciseSetGenerate()
                    ProcessNewElement(newElement)
                    ' isActive only controls this notice. The element's own IsActiveActivity
                    ' comes from GetElementIsActive.
                    If isActive = False Then ShowToastNotification(listName & " activity will print obscured.", 2000)
                    ' Only the first reference with a matching list name is added.
                    Exit For
                End If
            End If
        Next

    End Sub

    ' Generate new element options screen for Exercise Sets
    Public Sub AddExerciseSetElementForTesting(listName As String, blockMessages As Boolean, onlyNoAnswerBank As Boolean, showAnswerBank As Boolean)

        ' Add a number of predefined Exercise Set elements to the workspace. 

        Dim className As String
        Dim newElement As Element

        ' When set, only set references with no answer bank are considered.
        If onlyNoAnswerBank Then

            For Each s As SetReference In FormWorkspace.SetReferences.Items
                If s.HasAnswerBank = False Then
                    If s.ListName = listName Then
                        className = "ZallaLor.MathResourceStudio7." & s.ClassName
                        newElement = CType(Utilities.CreateInstance(className), Element)
                        newElement.IsActiveActivity = FormWorkspace.GetElementIsActive(s)

                        If newElement IsNot Nothing Then
                            LoadElementOptions(newElement, True)
                            If blockMessages Then newElement.BlockMessages = True
                            ' The answer bank is shown before Load and generation, as with the
                            ' other options.
                            If showAnswerBank Then newElement.ShowAnswerBank()
                            newElement.Load()
                            newElement.ExerciseSetGenerate()
                            ProcessNewElement(newElement)
                            Exit For
                        End If
                    End If
                End If
            Next

        Else

            For Each s As SetReference In FormWorkspace.SetReferences.Items
                If s.ListName = listName Then
                    className = "ZallaLor.MathResourceStudio7." & s.ClassName
                    newElement = CType(Utilities.CreateInstance(className), Element)
                    newElement.IsActiveActivity = FormWorkspace.GetElementIsActive(s)

                    If newElement IsNot Nothing Then
                        LoadElementOptions(newElement, True)
                        If blockMessages Then newElement.BlockMessages = True
                        If showAnswerBank Then newElement.ShowAnswerBank()
                        newElement.Load()
                        newElement.ExerciseSetGenerate()
                        ProcessNewElement(newElement)
                        Exit For
                    End If
                End If
            Next

        End If

    End Sub

#End Region

#Region "Design Columns"

    Friend Sub AddDesignElement(ByVal listName As String)

        Dim newElement As Element = Nothing
        Select Case listName
            Case "Horizontal Line"
                newElement = New LineElement
            Case "Text Block"
                newElement = New TextElement
            Case "Title"
                newElement = New TitleElement
            Case "Vertical Space"
                newElement = New LineSpaceElement
            Case "Epigraph"
                newElement = New EpigraphElement
            Case "Picture"
                newElement = New ImageElement
            Case "Title Group"
                ' A title group takes the current file path and name when it is created.
                ' SaveAs calls UpdateFileInfoForTitleGroups so the group follows a later
                ' rename.
                newElement = New TitleGroupElement(DocumentData.Properties.SerialNumber, CStr(DocumentData.Properties.VersionNumber), FilePath, FileName)
            Case "Number Line"
                newElement = New NumberLineElement
            Case "Fraction Line"
                newElement = New FractionLineElement
            Case "Answer Bank"
                ' "Answer Bank" creates the same cumulative answer block element that
                ' AddAnswerBlock adds.
                newElement = New CumulativeAnswerBlockElement()
        End Select

        LoadElementOptions(newElement, True)

        ProcessNewElement(newElement)

    End Sub


#End Region

#End Region

End Class
