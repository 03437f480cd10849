' Implements the document view's edit commands: adding, cutting, copying, pasting, deleting and
' moving sections and elements; generating, shuffling and updating exercise sets; and editing the
' background, numbering and answer key display. The structural commands change DocumentData
' through ActiveDataSectionIndex, each section's ActiveDataElementIndex and SelectedObject, and
' these must be kept in step. After each change the code resets them, loads the property grid for
' the selected object, calls a refresh-and-build method, and then looks up the page to show in
' DocumentPages. Those page lookups come after the refresh, so they read the layout as it stands
' after that call. New and pasted elements get their key from GetElementKey.
Imports bcParser
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Count of names recorded in m_setNumbering by GetElementKey. It only grows, so each call adds
    ''' one slot to that array.
    ''' </summary>
    Private n As Integer

#Region "Section/Element Methods"

    ''' <summary>
    ''' Loads the default element options before the image is assigned and sizes the frame from the
    ''' image's display height. The element then takes the same placement path as every other new
    ''' element.
    ''' </summary>
    Friend Sub AddPictureDesignElement(selectedImage As Image)
        Dim newElement As New DocData.ImageElement
        LoadElementOptions(newElement, True)
        newElement.CurrentImage = selectedImage
        newElement.FrameHeight = ImageUtilities.GetImageDisplayHeight(selectedImage)
        ProcessNewElement(newElement)
    End Sub

    ''' <summary>
    ''' On an empty document a one-column section is created first, whatever the element is.
    ''' AddSection leaves the new section active, and AcquireActiveDataSection picks it up below.
    ''' </summary>
    Friend Sub ProcessNewElement(newElement As DocData.Element)
        If DocumentData.Sections.Count < 1 Then
            AddSection(SectionTypeEnumeration.OneColumn)
        Else
            ' Ordinary elements are not added to an answer block section. If one is active, a new
            ' one-column section is inserted after it and made active before the element is added.
            ' An answer block goes only into an answer block section, where the answers reach it.
            If newElement.Name <> "Answer Block" Then
                If DocumentData.Sections(DocumentData.ActiveDataSectionIndex).SectionType = SectionTypeEnumeration.AnswerBlock Then
                    AddSection(SectionTypeEnumeration.OneColumn)
                End If
            ElseIf DocumentData.Sections(DocumentData.ActiveDataSectionIndex).SectionType <> SectionTypeEnumeration.AnswerBlock Then
                AddSection(SectionTypeEnumeration.AnswerBlock)
            End If
        End If
        ' The key is assigned here, before the section receives the element. Each insertion
        ' therefore consumes one number from GetElementKey's count for that name.
        Dim currentDataSection = AcquireActiveDataSection()
        newElement.Key = GetElementKey(newElement.Name)
        currentDataSection.ProcessNewElement(newElement)
        DocumentData.SelectedObject = newElement
        LoadElementPropertyGrid(newElement)
        ' BlockUndoAdd is True only for the duration of this single refresh and is cleared
        ' straight after it.
        BlockUndoAdd = True
        RefreshActiveElementAndBuild()
        BlockUndoAdd = False
        If newElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
            ' The page is looked up after the refresh, because the lookup searches DocumentPages
            ' for the active section and element index.
            CurrentPageIndex = GetCurrentPageForDesignElement()
        Else
            CurrentPageIndex = GetCurrentPageForDesignElement()
        End If
        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' The new section is always placed right after the active one and becomes active. On an empty
    ''' document it is added at index 0. It is then selected, keyed, and the view jumps to its page.
    ''' </summary>
    Friend Sub AddSection(sectionType As SectionTypeEnumeration)
        Dim newSection As DocData.Section = Nothing
        Select Case sectionType
            Case SectionTypeEnumeration.OneColumn
                newSection = New OneColumnSection
            Case SectionTypeEnumeration.TwoColumn
                newSection = New TwoColumnSection
            Case SectionTypeEnumeration.AutoColumn
                newSection = New AutoColumnSection
            Case SectionTypeEnumeration.AnswerBlock
                newSection = New AnswerBlockSection
            Case Else
        End Select
        LoadSectionOptions(newSection, True)

        If DocumentData.Sections.Count < 1 Then
            DocumentData.Sections.Add(newSection)
            DocumentData.ActiveDataSectionIndex = 0
        Else
            ' InsertAfter puts the section one position past the active index, so incrementing the
            ' index makes the new section the active one.
            DocumentData.Sections.InsertAfter(DocumentData.ActiveDataSectionIndex, newSection)
            DocumentData.ActiveDataSectionIndex += 1
        End If

        Dim newDataSection = newSection

        DocumentData.SelectedObject = newDataSection
        ' Index + 1 gives a one-based position in the key. A section at index 2 is named "Section
        ' 3 " followed by its ColumnType.
        newDataSection.Key = "Section " & CStr(newDataSection.Index + 1) & " " & newDataSection.ColumnType
        LoadElementPropertyGrid(newDataSection)
        RefreshNoElementsAndBuild()
        CurrentPageIndex = GetCurrentPageForSection()
        DrawPage(CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Returns the page number of the active element's first item, because the loop returns on its
    ''' first pass. An element with no items gives page 0.
    ''' </summary>
    Private Function GetCurrentPageForExerciseSet() As Integer
        Dim dataSection = AcquireActiveDataSection()
        Dim element = dataSection.AcquireActiveDataElement()
        For Each item As Item In element.Items
            Return item.PageNumber
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Searches the pages in order for the first element segment of the active section whose
    ''' DataElementIndex matches the active element. An element that spans pages therefore maps to
    ''' the earliest page. Page 0 is returned if no segment matches.
    ''' </summary>
    Private Function GetCurrentPageForDesignElement() As Integer
        For Each page As Page In DocumentPages.Pages
            For Each sectionSegment As PageSectionSegment In page.SectionSegments
                If sectionSegment.SectionIndex = DocumentData.ActiveDataSectionIndex Then
                    For Each columnClass As PageSectionColumn In sectionSegment.Columns
                        For Each elementSegment As PageElementSegment In columnClass.ElementSegments
                            If elementSegment.DataElementIndex = AcquireActiveDataSection().ActiveDataElementIndex Then
                                Return elementSegment.PageNumber
                            End If
                        Next
                    Next
                End If
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the page of the first segment that belongs to the active section, or 0 if no such
    ''' segment exists in DocumentPages.
    ''' </summary>
    Private Function GetCurrentPageForSection() As Integer
        For Each page As Page In DocumentPages.Pages
            For Each sectionSegment As PageSectionSegment In page.SectionSegments
                If sectionSegment.SectionIndex = DocumentData.ActiveDataSectionIndex Then
                    Return sectionSegment.PageNumber
                End If
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Records the name and numbers it by how many times that name has been recorded so far.
    ''' Nothing here removes entries, so deleting an element does not free its number.
    ''' </summary>
    Friend Function GetElementKey(elementListName As String) As String
        Dim elementKey As String
        Dim count As Integer
        Dim number As Integer
        Dim index As Integer
        ' Add an extra item to the setNumbering array
        n += 1
        ' ReDim Preserve to upper bound n gives n+1 slots, and the name goes into slot n-1. For
        ' example, the first call for "Text" fills slot 0 and the count is 1, giving "Text 1". A
        ' second call fills slot 1 and gives "Text 2".
        ReDim Preserve m_setNumbering(n)
        m_setNumbering(n - 1) = elementListName
        For index = 0 To m_setNumbering.Length - 1
            If m_setNumbering(index) = elementListName Then
                count += 1
                number = count
            End If
        Next
        elementKey = elementListName & " " & CStr(number)
        Return elementKey
    End Function

    ''' <summary>
    ''' The clone is taken before DeleteObject runs. DeleteSelectedElement disposes the removed
    ''' element, so only the clone remains usable as clipboard content.
    ''' </summary>
    Friend Function CutSelectedObject() As DocData.DocObject
        Dim currentDataSection = AcquireActiveDataSection()
        ' When a section is selected, the active section is the one cloned and removed.
        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            Dim newSection = CType(currentDataSection.Clone(), DocData.Section)
            DeleteObject()
            Return newSection
        Else
            Dim newElement As DocData.Element
            Dim currentElement = currentDataSection.AcquireActiveDataElement
            newElement = CType(currentElement.Clone(), DocData.Element)
            DeleteObject()
            Return newElement
        End If
    End Function

    ''' <summary>
    ''' Returns a clone of the active section or element rather than the live object. Returns
    ''' Nothing only when there is no active section.
    ''' </summary>
    Friend Function CopyActiveObject() As DocData.DocObject
        Dim currentDataSection = AcquireActiveDataSection()
        If currentDataSection Is Nothing Then
            Return Nothing
        Else
            If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
                Return CType(currentDataSection.Clone(), DocData.Section)
            Else
                Dim newElement As DocData.Element
                Dim currentElement = currentDataSection.AcquireActiveDataElement
                newElement = CType(currentElement.Clone(), DocData.Element)
                Return newElement
            End If
        End If
    End Function

    ''' <summary>
    ''' Each paste clones the clipboard object again, so the same clipboard content can be pasted
    ''' repeatedly and each paste inserts its own object.
    ''' </summary>
    Friend Sub PasteObject(clipboardObject As DocData.DocObject, position As PastePositionEnumeration)
        If clipboardObject Is Nothing Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        If clipboardObject.ObjectType = ObjectTypeEnumeration.Section Then
            Dim dataSection As DocData.Section = CType(clipboardObject, DocData.Section)
            Dim newSection As DocData.Section
            newSection = CType(dataSection.Clone(), DocData.Section)
            If position = PastePositionEnumeration.PasteAfter Then
                If DocumentData.Sections.Count < 1 Then
                    DocumentData.Sections.Add(newSection)
                    DocumentData.ActiveDataSectionIndex = 0
                Else
                    DocumentData.Sections.InsertAfter(DocumentData.ActiveDataSectionIndex, newSection)
                    DocumentData.ActiveDataSectionIndex += 1
                End If
            Else
                ' Pasting before leaves ActiveDataSectionIndex unchanged, so the section now at
                ' that index is the one made active below.
                DocumentData.Sections.InsertBefore(DocumentData.ActiveDataSectionIndex, newSection)
            End If
            Dim activeSection = AcquireActiveDataSection()
            DocumentData.SelectedObject = activeSection
            ' The pasted section's first element becomes active when the section has any elements.
            If activeSection.DataElements.Count > 0 Then
                activeSection.ActiveDataElementIndex = 0
            End If
            ' The key is rebuilt because the pasted section now sits at a new index.
            activeSection.Key = "Section " & CStr(activeSection.Index + 1) & " " & activeSection.ColumnType
            LoadElementPropertyGrid(activeSection)
            RefreshAllElementsAndBuild()
            CurrentPageIndex = GetCurrentPageForSection()
            DrawPage(CurrentPageIndex)
        Else
            ' Element clipboard type
            If DocumentData.Sections.Count < 1 Then
                AddSection(SectionTypeEnumeration.OneColumn)
            End If
            Dim currentSection = AcquireActiveDataSection()
            Dim dataElement As DocData.Element = CType(clipboardObject, DocData.Element)
            Dim newElement As DocData.Element
            newElement = CType(dataElement.Clone(), DocData.Element)
            ' The pasted element gets a fresh key instead of the copied one. Pasting a "Text"
            ' element after "Text 1" and "Text 2" were issued yields "Text 3".
            newElement.Key = GetElementKey(newElement.Name)
            ' Where the element lands relative to the active element is left to the section's
            ' PasteNewElement, based on the position argument.
            currentSection.PasteNewElement(newElement, position)
            DocumentData.SelectedObject = newElement
            LoadElementPropertyGrid(newElement)
            RefreshAllElementsAndBuild()
            If newElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                CurrentPageIndex = GetCurrentPageForExerciseSet()
            Else
                CurrentPageIndex = GetCurrentPageForDesignElement()
            End If
            DrawPage(CurrentPageIndex)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Deleting an answer block element removes its whole section, in line with answer blocks being
    ''' placed in their own answer block section.
    ''' </summary>
    Friend Sub DeleteObject()
        If DocumentData.SelectedObject Is Nothing Then Exit Sub
        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then
            DeleteSelectedSection()
        Else
            Dim dataSection = AcquireActiveDataSection()
            Dim currentElement = dataSection.AcquireActiveDataElement
            If currentElement.Name = "Answer Block" Then
                DeleteSelectedSection()
            Else
                DeleteSelectedElement()
            End If
        End If
        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' After removal the active index is clamped to the last remaining section. Deleting index 2 of
    ''' three sections leaves index 1 active, and deleting the only section gives -1 and clears the
    ''' selection.
    ''' </summary>
    Private Sub DeleteSelectedSection()
        Dim index = DocumentData.ActiveDataSectionIndex
        DocumentData.Sections.RemoveItemAt(index)
        If DocumentData.Sections.Count - 1 < index Then
            index = DocumentData.Sections.Count - 1
        End If

        If index > -1 Then
            DocumentData.ActiveDataSectionIndex = index
            Dim activeSection = AcquireActiveDataSection()
            ' Selection moves to the new active section's active element if the section has
            ' elements. Otherwise the section itself is selected, with its key rebuilt for its
            ' current position.
            If activeSection.DataElements.Count > 0 Then
                Dim activeElement = activeSection.AcquireActiveDataElement()
                DocumentData.SelectedObject = activeElement
                LoadElementPropertyGrid(activeElement)
            Else
                DocumentData.SelectedObject = activeSection
                activeSection.Key = "Section " & CStr(activeSection.Index + 1) & " " & activeSection.ColumnType
                LoadElementPropertyGrid(activeSection)
            End If
        Else
            DocumentData.SelectedObject = Nothing
            LoadElementPropertyGrid(Nothing)
        End If
    End Sub

    Private Sub DeleteSelectedElement()
        Dim dataSection = AcquireActiveDataSection()
        Dim index = dataSection.ActiveDataElementIndex
        ' The element reference is taken before removal so that it can be disposed once it is out
        ' of the list.
        Dim activeElement = dataSection.AcquireActiveDataElement()
        dataSection.DataElements.RemoveItemAt(index)
        activeElement.Dispose()
        ' The same clamping as for sections applies. Removing the last element of a section gives
        ' -1, and the section itself becomes the selection.
        If dataSection.DataElements.Count - 1 < index Then
            index = dataSection.DataElements.Count - 1
        End If

        If index > -1 Then
            dataSection.ActiveDataElementIndex = index
            activeElement = dataSection.AcquireActiveDataElement()
            DocumentData.SelectedObject = activeElement
            LoadElementPropertyGrid(activeElement)
        Else
            DocumentData.SelectedObject = dataSection
            LoadElementPropertyGrid(dataSection)
        End If
    End Sub

    ''' <summary>
    ''' Moves the active element in front of the previous element.
    ''' </summary>
    Public Sub MoveItemUp()
        Dim dataSection = AcquireActiveDataSection()
        If dataSection Is Nothing Then Exit Sub
        ' The refresh and page change run only when MoveElementUp returns True. A
        ' NullReferenceException raised in those steps is caught and ignored, and the move stays
        ' in place.
        If dataSection.MoveElementUp() Then
            Try
                DocumentData.SelectedObject = dataSection.AcquireActiveDataElement()
                LoadElementPropertyGrid(DocumentData.SelectedObject)
                RefreshAllElementsAndBuild()
                ' Determine the active page: This makes sure that, if the selected exerciseSet is repositioned from one page to another, go to the new page.
                If DocumentData.SelectedObject.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    CurrentPageIndex = GetCurrentPageForExerciseSet()
                Else
                    CurrentPageIndex = GetCurrentPageForDesignElement()
                End If
                DrawPage(CurrentPageIndex)
                FormWorkspace.UpdateMoveButtons()
            Catch ex As NullReferenceException
                ' Do nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moves the active element after the next element.
    ''' </summary>
    Public Sub MoveItemDown()
        Dim dataSection = AcquireActiveDataSection()
        If dataSection Is Nothing Then Exit Sub
        ' The same flow as MoveItemUp, for moves toward the end of the section, including the
        ' choice of page by element type.
        If dataSection.MoveElementDown() Then
            Try
                DocumentData.SelectedObject = dataSection.AcquireActiveDataElement()
                LoadElementPropertyGrid(DocumentData.SelectedObject)
                RefreshAllElementsAndBuild()
                If DocumentData.SelectedObject.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    CurrentPageIndex = GetCurrentPageForExerciseSet()
                Else
                    CurrentPageIndex = GetCurrentPageForDesignElement()
                End If
                DrawPage(CurrentPageIndex)
                FormWorkspace.UpdateMoveButtons()
            Catch ex As NullReferenceException
                ' Do nothing
            End Try
        End If
    End Sub

#End Region

#Region "Set Methods"

    ''' <summary>
    ''' Acts only when the active element is an exercise set. Any other element, or no active
    ''' section or element, leaves the document unchanged apart from the cursor.
    ''' </summary>
    Friend Sub GenerateSet()
        Cursor.Current = Cursors.WaitCursor
        Dim currentDataSection = AcquireActiveDataSection()
        If currentDataSection IsNot Nothing Then
            Dim currentDataElement = currentDataSection.AcquireActiveDataElement()
            If currentDataElement IsNot Nothing Then
                If currentDataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim currentExerciseSet = CType(currentDataElement, ExerciseSet)
                    currentExerciseSet.ExerciseSetGenerate()
                    RefreshActiveElementAndBuild()
                End If
            End If
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Regenerates every exercise set in every section, then does one full refresh at the end
    ''' instead of one per set.
    ''' </summary>
    Friend Sub GenerateSets()
        Cursor.Current = Cursors.WaitCursor
        For Each dataSection In DocumentData.Sections
            For Each dataElement In dataSection.DataElements
                If dataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As ExerciseSet = CType(dataElement, ExerciseSet)
                    exerciseSet.ExerciseSetGenerate()
                End If
            Next
        Next
        RefreshAllElementsAndBuild()
        Cursor.Current = Cursors.Default
    End Sub

    Friend Sub ShuffleSet()
        Dim currentDataSection = AcquireActiveDataSection()
        If currentDataSection Is Nothing Then Exit Sub
        Dim currentDataElement = currentDataSection.AcquireActiveDataElement()
        If currentDataElement Is Nothing Then Exit Sub
        If currentDataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
            Dim currentExerciseSet = CType(currentDataElement, ExerciseSet)
            currentExerciseSet.Shuffle()
            ' UpdateAnswerBank runs after Shuffle, so the answer bank is rebuilt from the shuffled
            ' order.
            currentExerciseSet.UpdateAnswerBank()
            RefreshActiveElementAndBuild()
        End If
    End Sub

    ''' <summary>
    ''' Like ShuffleSet, but for every exercise set in the document, with a single full refresh once
    ''' all of them are shuffled.
    ''' </summary>
    Friend Sub ShuffleSets()
        For Each dataSection In DocumentData.Sections
            For Each dataElement In dataSection.DataElements
                If dataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As ExerciseSet = CType(dataElement, ExerciseSet)
                    exerciseSet.Shuffle()
                    exerciseSet.UpdateAnswerBank()
                End If
            Next
        Next
        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Sets the same answer bank visibility on every exercise set. Other element types are left
    ''' alone.
    ''' </summary>
    Friend Sub ShowAnswerBanks(visible As Boolean)
        For Each dataSection In DocumentData.Sections
            For Each dataElement In dataSection.DataElements
                If dataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    Dim exerciseSet As ExerciseSet = CType(dataElement, ExerciseSet)
                    exerciseSet.AnswerBank.Visible = visible
                End If
            Next
        Next
        RefreshAllElementsAndBuild()
    End Sub

    ''' <summary>
    ''' Like UpdateSetSecondary, but calls ExerciseSetUpdate on the active exercise set, and does
    ''' nothing for other element types.
    ''' </summary>
    Friend Sub UpdateSet()
        Dim currentDataSection = AcquireActiveDataSection()
        If currentDataSection Is Nothing Then Exit Sub
        Dim currentDataElement = currentDataSection.AcquireActiveDataElement()
        If currentDataElement Is Nothing Then Exit Sub
        If currentDataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
            Dim currentExerciseSet = CType(currentDataElement, ExerciseSet)
            currentExerciseSet.ExerciseSetUpdate()
            RefreshActiveElementAndBuild()
        End If
    End Sub

    Friend Sub UpdateSetSecondary()
        Dim currentDataSection = AcquireActiveDataSection()
        If currentDataSection Is Nothing Then Exit Sub
        Dim currentDataElement = currentDataSection.AcquireActiveDataElement()
        If currentDataElement Is Nothing Then Exit Sub
        If currentDataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
            Dim currentExerciseSet = CType(currentDataElement, ExerciseSet)
            currentExerciseSet.ExerciseSetUpdateSecondary()
            RefreshActiveElementAndBuild()
        End If
    End Sub

#End Region

#Region "Background Methods"

    ''' <summary>
    ''' Toggles the answer key flag and redraws only the current page, without a rebuild.
    ''' </summary>
    Friend Sub ShowKey()
        If m_answerKey = False Then
            m_answerKey = True
        Else
            m_answerKey = False
        End If
        DrawPage(CurrentPageIndex)
    End Sub

    Public Sub EditBackground()
        Using myFormBackground As New FormBackground
            Cursor.Current = Cursors.WaitCursor
            ' The dialog edits a clone, so cancelling leaves the document's background properties
            ' untouched.
            myFormBackground.MyBackgroundProperties = CType(DocumentData.Properties.MyBackgroundProperties.Clone, BackgroundProperties)
            Cursor.Current = Cursors.Default
            Dim result As DialogResult = myFormBackground.ShowDialog(Me)
            If result = DialogResult.OK Then
                DocumentData.Properties.MyBackgroundProperties = CType(myFormBackground.MyBackgroundProperties.Clone, BackgroundProperties)
                ' When the dialog's properties have no background image, both the image and the
                ' original image are cleared on the document's copy.
                If myFormBackground.MyBackgroundProperties.MyBackgroundImage Is Nothing Then
                    DocumentData.Properties.MyBackgroundProperties.MyBackgroundImage = Nothing
                    DocumentData.Properties.MyBackgroundProperties.OriginalImage = Nothing
                End If
                RefreshNoElementsAndBuild()
            End If
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' result is declared outside the Using block so it can still be tested after the dialog has
    ''' been disposed.
    ''' </summary>
    Public Sub EditNumbering()
        Dim result As System.Windows.Forms.DialogResult
        Using myFormNumbering As New FormNumbering
            myFormNumbering.Numbering = DocumentData.Properties.Numbering
            myFormNumbering.FontNumbering = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
            myFormNumbering.ColorNumbering = FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering
            result = myFormNumbering.ShowDialog(Me)
            If result = System.Windows.Forms.DialogResult.OK Then
                ' The document and the application settings each get their own clone of the
                ' numbering, so they do not share one instance.
                DocumentData.Properties.Numbering = CType(myFormNumbering.Numbering.Clone(), NumberingProperties)
                FormWorkspace.AppSettings.Numbering = CType(myFormNumbering.Numbering.Clone(), NumberingProperties)
                FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering = FontUtilities.GetFontClone(myFormNumbering.FontNumbering)
                FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering = myFormNumbering.ColorNumbering
            End If
        End Using
        If result = System.Windows.Forms.DialogResult.OK Then
            Dim currentSet As ExerciseSet = Nothing
            For Each dataSection In DocumentData.Sections
                For Each dataElement In dataSection.DataElements
                    ' The numbering font and color are applied to every element, not only exercise
                    ' sets. Only exercise sets also receive the document's numbering direction.
                    dataElement.ApplyFontChange(FontChangeEnumeration.ExerciseSets_Numbering, FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
                    dataElement.ApplyColorChange(ColorChangeEnumeration.ExerciseSets_Numbering, FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering)
                    If dataElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                        currentSet = CType(dataElement, ExerciseSet)
                        currentSet.Numbering.Direction = DocumentData.Properties.Numbering.Direction
                    End If
                Next
            Next
            RefreshAllElementsAndBuild()
            MyPropertyGrid1.Refresh()
        End If
    End Sub

    Private Sub PictureBoxDocument_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxDocument.MouseClick
        If DocumentPages.Pages.Count = 0 Then Exit Sub
        ' An out-of-range page index is moved to the last page before the click coordinates are
        ' hit-tested on that page.
        If IsValidPageIndex(CurrentPageIndex) = False Then
            CurrentPageIndex = DocumentPages.Pages.Count - 1
        End If
        SetActiveItem(CurrentPageIndex, e.X, e.Y)
        PanelDocumentViewDocumentBase.Focus()
    End Sub

    Private Sub PictureBoxDocument_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxDocument.MouseDoubleClick
        ' The Shift state is read when the double click arrives and is passed on to EditExercise
        ' along with the click position.
        Dim isShiftPressed = My.Computer.Keyboard.ShiftKeyDown
        EditExercise(CurrentPageIndex, e.X, e.Y, isShiftPressed)
    End Sub

End Class
