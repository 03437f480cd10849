' Assigns exercise-set letters and exercise numbers across a document's sections, builds the paged
' display from the document data, and reports duplicate-exercise warnings after a build. The
' numbering style chooses a suffix (period, parenthesis or none) or circle drawing. The numbering
' system chooses how counters run: through the whole document, per exercise set, or not at all.
' SetDocumentNumbering hands each set to NumberByRow or NumberByColumn, which take and return a
' running counter so numbering can continue from one set to the next. BuildDocument rebuilds
' display sections from data, numbers exercises when asked, and only then paginates, while
' DrawPagePostBuild shows the result and the warning.
Imports DevComponents.DotNetBar
Imports BugzScoutDotNet

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region "Numbering Exercises"

    ''' <summary>
    ''' Sets the letter shown on each exercise set's title and instructions and tells each set which
    ''' numbering scheme to size its numbers for, walking sections and elements in stored order. It
    ''' only changes DocumentData and draws nothing.
    ''' </summary>
    Private Sub SetDocumentNumberingWidth()

        Dim dataSection As DocData.Section
        Dim dataElement As DocData.Element
        Dim exerciseSet As DocData.ExerciseSet
        Dim delimiter As String = String.Empty
        Dim letter As String = String.Empty
        Dim counter As Int32
        Dim exerciseSetCounter As Int32 = 1
        Dim decoration As String = String.Empty

        ' Circle style adds no suffix here, the same as None. The circle itself is requested only
        ' in SetDocumentNumbering through drawInCircle.
        Select Case Me.DocumentData.Properties.Numbering.NumberingStyle
            Case Enumerations.NumberingStyle.None
                decoration = String.Empty
            Case Enumerations.NumberingStyle.Period
                decoration = "."
            Case Enumerations.NumberingStyle.Parenthesis
                decoration = ")"
            Case Enumerations.NumberingStyle.Circle
                decoration = String.Empty
        End Select

        Select Case Me.DocumentData.Properties.Numbering.NumberingSystem
            Case Enumerations.NumberingSystemEnumeration.None
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            exerciseSet.Title.NumberingLetter = String.Empty
                            exerciseSet.Instructions.NumberingLetter = String.Empty
                            exerciseSet.SetNumberingWidthNone(decoration)
                        End If
                    Next
                Next

            ' The counter carries over from section to section and goes back to 1 only where a
            ' section has RestartNumbering. Each SetNumberingWidthDocument call receives the
            ' running value, and its result becomes the start for the next set.
            Case Enumerations.NumberingSystemEnumeration.Document
                For Each dataSection In Me.DocumentData.Sections
                    If dataSection.RestartNumbering Then
                        exerciseSetCounter = 1
                        For columnIndex As Int32 = 0 To 1
                        For Each dataElement In dataSection.DataElements
                            If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet AndAlso dataElement.AssignedColumnIndex = columnIndex Then
                                exerciseSet = CType(dataElement, DocData.ExerciseSet)
                                exerciseSet.Title.NumberingLetter = String.Empty
                                exerciseSet.Instructions.NumberingLetter = String.Empty
                                ' In this pass the sets in column 0 are visited first, then those
                                ' in column 1, as in SetDocumentNumbering.
                                exerciseSetCounter = exerciseSet.SetNumberingWidthDocument(decoration, exerciseSetCounter)
                            End If
                        Next
                        Next
                    Else
                        ' Same column-ordered pass without the reset, so the width counter
                        ' continues from the previous section's last set.
                        For columnIndex As Int32 = 0 To 1
                        For Each dataElement In dataSection.DataElements
                            If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet AndAlso dataElement.AssignedColumnIndex = columnIndex Then
                                exerciseSet = CType(dataElement, DocData.ExerciseSet)
                                exerciseSet.Title.NumberingLetter = String.Empty
                                exerciseSet.Instructions.NumberingLetter = String.Empty
                                exerciseSetCounter = exerciseSet.SetNumberingWidthDocument(decoration, exerciseSetCounter)
                            End If
                        Next
                        Next
                    End If
                Next

            ' Every set gets a letter from one counter that runs across all sections in element
            ' order, ignoring columns. For example, with Period style the third set found gets the
            ' letter for 3 followed by ".".
            Case Enumerations.NumberingSystemEnumeration.ExerciseSet
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            counter += 1
                            letter = MyMath.Utilities.GetLetterForNumber(counter) & decoration
                            exerciseSet.Title.NumberingLetter = letter
                            exerciseSet.Instructions.NumberingLetter = letter
                            exerciseSet.SetNumberingWidthExerciseSet(decoration)
                        End If
                    Next
                Next

            ' Letters continue across sections without a reset, but within a section all column 0
            ' sets take letters before any column 1 set. For example, elements stored as A (column
            ' 1), B (column 0), C (column 0) get the letters for 1, 2 and 3 on B, C and A.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly

                'Two Column Sets
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        'column 1
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            If dataElement.AssignedColumnIndex = 0 Then
                                exerciseSet = CType(dataElement, DocData.ExerciseSet)
                                counter += 1
                                letter = MyMath.Utilities.GetLetterForNumber(counter) & decoration
                                exerciseSet.Title.NumberingLetter = letter
                                exerciseSet.Instructions.NumberingLetter = letter
                                exerciseSet.SetNumberingWidthLetterOnly(decoration)
                            End If
                        End If
                    Next
                    For Each dataElement In dataSection.DataElements
                        'column 2
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            If dataElement.AssignedColumnIndex = 1 Then
                                exerciseSet = CType(dataElement, DocData.ExerciseSet)
                                counter += 1
                                letter = MyMath.Utilities.GetLetterForNumber(counter) & decoration
                                exerciseSet.Title.NumberingLetter = letter
                                exerciseSet.Instructions.NumberingLetter = letter
                                exerciseSet.SetNumberingWidthLetterOnly(decoration)
                            End If
                        End If
                    Next

                Next

            ' Sets show no letter but are sized as in the per-set scheme, which matches
            ' SetDocumentNumbering numbering each set from 1 in this system.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetNoLetter
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            exerciseSet.Title.NumberingLetter = String.Empty
                            exerciseSet.Instructions.NumberingLetter = String.Empty
                            exerciseSet.SetNumberingWidthExerciseSet(decoration)
                        End If
                    Next
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Writes the actual number and label onto every exercise. An ExerciseNumberValue of -1 with an
    ''' empty label marks an exercise that carries no number.
    ''' </summary>
    Private Sub SetDocumentNumbering()

        Dim dataSection As DocData.Section
        Dim dataElement As DocData.Element
        ' Starts at 0 by Int32 default, so the first Document-mode exercise is numbered 1 even
        ' when the first section does not have RestartNumbering.
        Dim exerciseSetCounter As Int32
        Dim exerciseSet As DocData.ExerciseSet
        Dim exercise As Items.Exercise
        Dim delimiter As String = String.Empty
        Dim drawInCircle As Boolean

        ' Only Circle style sets drawInCircle, which is passed to SetExerciseNumberLabel along
        ' with a number that has no suffix.
        Select Case Me.DocumentData.Properties.Numbering.NumberingStyle
            Case Enumerations.NumberingStyle.None
                delimiter = ""
            Case Enumerations.NumberingStyle.Period
                delimiter = "."
            Case Enumerations.NumberingStyle.Parenthesis
                delimiter = ")"
            Case Enumerations.NumberingStyle.Circle
                delimiter = String.Empty
                drawInCircle = True
        End Select

        Select Case Me.DocumentData.Properties.Numbering.NumberingSystem
            Case Enumerations.NumberingSystemEnumeration.None
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            For Each exercise In exerciseSet.Items
                                ' Cleared in None mode, so no earlier number survives a switch of
                                ' system.
                                exercise.ExerciseNumberValue = -1
                                exercise.SetExerciseNumberLabel(String.Empty, False)
                            Next
                        End If
                    Next
                Next

            ' Numbers continue across sets and sections. Each set's own Direction decides the
            ' order inside that set, and the returned counter becomes the start for the next set.
            Case Enumerations.NumberingSystemEnumeration.Document
                For Each dataSection In Me.DocumentData.Sections
                    If dataSection.RestartNumbering Then
                        exerciseSetCounter = 0
                    End If

                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            ' Only column 0 sets are numbered in this loop. For example, a
                            ' right-hand set stored first with 3 items and a left-hand set with 4
                            ' items get 5–7 and 1–4 respectively.
                            If exerciseSet.AssignedColumnIndex = 0 Then
                                If exerciseSet.Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByRow Then
                                    exerciseSetCounter = NumberByRow(exerciseSet, exerciseSetCounter, delimiter, drawInCircle)
                                Else
                                    exerciseSetCounter = NumberByColumn(exerciseSet, exerciseSetCounter, delimiter, drawInCircle)
                                End If
                            End If
                        End If
                    Next

                    'for sections in columns 1 and 2, do everything in column 1 first
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            If exerciseSet.AssignedColumnIndex = 1 Then
                                If exerciseSet.Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByRow Then
                                    exerciseSetCounter = NumberByRow(exerciseSet, exerciseSetCounter, delimiter, drawInCircle)
                                Else
                                    exerciseSetCounter = NumberByColumn(exerciseSet, exerciseSetCounter, delimiter, drawInCircle)
                                End If
                            End If
                        End If
                    Next
                Next

            ' Each set starts again from 0, so every set's exercises are numbered from 1
            ' regardless of the sets before it.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSet
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            If exerciseSet.Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByRow Then
                                exerciseSetCounter = NumberByRow(exerciseSet, 0, delimiter, drawInCircle)
                            Else
                                exerciseSetCounter = NumberByColumn(exerciseSet, 0, delimiter, drawInCircle)
                            End If
                        End If
                    Next
                Next

            ' Exercises carry no numbers in this system. Only the set letters assigned by
            ' SetDocumentNumberingWidth identify them.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetLetterOnly
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then

                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            For Each exercise In exerciseSet.Items
                                exercise.ExerciseNumberValue = -1
                                exercise.SetExerciseNumberLabel(String.Empty, False)
                            Next

                        End If
                    Next
                Next

            ' Numbers each set from 1 as the ExerciseSet system does. The difference is in the
            ' letters, which SetDocumentNumberingWidth leaves empty for this system.
            Case Enumerations.NumberingSystemEnumeration.ExerciseSetNoLetter
                For Each dataSection In Me.DocumentData.Sections
                    For Each dataElement In dataSection.DataElements
                        If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then

                            exerciseSet = CType(dataElement, DocData.ExerciseSet)
                            If exerciseSet.Numbering.Direction = Enumerations.NumberingDirectionEnumeration.ByRow Then
                                exerciseSetCounter = NumberByRow(exerciseSet, 0, delimiter, drawInCircle)
                            Else
                                exerciseSetCounter = NumberByColumn(exerciseSet, 0, delimiter, drawInCircle)
                            End If
                        End If
                    Next
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Numbers the set's items in their stored order, incrementing before each assignment, and
    ''' returns the last number used so the caller can continue from it. Example: a counter of 4
    ''' with three items in Period style gives "5.", "6." and "7." and returns 7. With no items, the
    ''' counter comes back unchanged.
    ''' </summary>
    Private Shared Function NumberByRow(exerciseSet As DocData.ExerciseSet, counter As Int32, decoration As String, drawInCircle As Boolean) As Int32

        Dim exercise As Items.Exercise

        ' Row order is simply storage order, because items are laid out left to right and then
        ' wrap to the next row.
        For Each exercise In exerciseSet.Items
            counter += 1
            exercise.ExerciseNumberValue = counter
            exercise.SetExerciseNumberLabel(CStr(counter) & decoration, drawInCircle)
        Next

        Return counter

    End Function

    ''' <summary>
    ''' Numbers items down each column of the set's grid before moving right. Item i sits at row i \
    ''' exercisesPerRow and column i Mod exercisesPerRow. Example: with 7 items and 3 per row, items
    ''' are visited 0, 3, 6, 1, 4, 2, 5 and get numbers counter+1 through counter+7. It returns the
    ''' last number, as NumberByRow does.
    ''' </summary>
    Private Shared Function NumberByColumn(exerciseSet As DocData.ExerciseSet, counter As Int32, decoration As String, drawInCircle As Boolean) As Int32

        Dim index As Int32
        Dim exercise As Items.Exercise

        Dim itemIndex As Int32
        Dim exercisesPerRow As Int32 = exerciseSet.MyExercisesPerRow
        Dim columnIndex As Int32
        Dim rowIndex As Int32

        ' The loop runs once per item, so each exercise gets exactly one number. Only the visiting
        ' order comes from itemIndex.
        For index = 0 To exerciseSet.Items.Count - 1

            ' Incremented before use, so a caller passing 0 gets 1 on the first exercise.
            counter += 1
            ' itemIndex starts at 0, so the top-left exercise always gets the first number.
            exercise = CType(exerciseSet.Items(itemIndex), Items.Exercise)
            exercise.ExerciseNumberValue = counter
            exercise.SetExerciseNumberLabel(CStr(counter) & decoration, drawInCircle)

            'increment to get to the next index properly
            rowIndex += 1
            ' Steps one row down in the same column. When that passes the last item, which happens
            ' below a short last row, it restarts at row 0 of the next column. In the example, the
            ' step after item 6 gives index 9, which is out of range, so it wraps to item 1.
            itemIndex = exercisesPerRow * rowIndex + columnIndex
            If (itemIndex) > (exerciseSet.Items.Count - 1) Then
                rowIndex = 0
                columnIndex += 1
                itemIndex = exercisesPerRow * rowIndex + columnIndex
            End If

        Next

        Return counter

    End Function

#End Region

#Region "Document Answer Bank"

    Private Sub SetDocumentAnswerBank()

        Dim dataSection As DocData.Section
        Dim dataElement As DocData.Element
        Dim exercise As Items.Exercise
        Dim exerciseSet As DocData.ExerciseSet

        For Each dataSection In Me.DocumentData.Sections
            For Each dataElement In dataSection.DataElements
                If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    exerciseSet = CType(dataElement, DocData.ExerciseSet)
                    For Each exercise In exerciseSet.Items
                    Next

                End If
            Next
        Next

    End Sub

#End Region

#Region "Duplicate Problem Warnings"

    ''' <summary>
    ''' Gathers one line per exercise set with a pending duplicate warning and shows them all in a
    ''' single info message under the resource heading.
    ''' </summary>
    Friend Sub ShowDuplicatesWarning()

        Dim dataElement As DocData.Element
        Dim exerciseSet As DocData.ExerciseSet
        Dim message As String = String.Empty
        Dim listOfSets As String = String.Empty
        Dim lineBreak As String = ControlChars.CrLf

        message = My.Resources.MessageDuplicateExercises & lineBreak & lineBreak

        For indexSection As Int32 = 0 To Me.DocumentData.Sections.Count - 1
            For Each dataElement In Me.DocumentData.Sections(indexSection).DataElements
                If dataElement.ElementType = Enumerations.ElementTypeEnumeration.ExerciseSet Then
                    exerciseSet = CType(dataElement, DocData.ExerciseSet)
                    ' A set is listed only when BlockMessages is off and HasDuplicateWarning,
                    ' ShowDuplicateWarningEnabled and ShowDuplicates are all true.
                    If Not exerciseSet.BlockMessages Then
                        'there could be empty exercise sets with this warning enabled
                        If exerciseSet.HasDuplicateWarning AndAlso exerciseSet.ShowDuplicateWarningEnabled AndAlso exerciseSet.ShowDuplicates Then
                            'this Sub may be called more than once in several ExerciseSet Events to assure that it appears last
                            exerciseSet.ShowDuplicates = False
                            ' Each line is the set's key, a colon, two spaces and its
                            ' DuplicateCount, so a set keyed S1 with 2 duplicates adds "S1:  2".
                            listOfSets += exerciseSet.Key & ":  " & CStr(exerciseSet.DuplicateCount) & lineBreak
                        End If
                    End If
                End If
            Next
        Next

        ' Nothing is shown when no set qualified, so a later call made after the flags were
        ' cleared stays silent. Focus is then put back on the document panel.
        If listOfSets <> String.Empty Then
            message += listOfSets
            Utilities.ShowInfoMessage(Me, message)
            Me.PanelDocumentViewDocumentBase.Focus()
        End If

    End Sub

#End Region

#Region "Manage Document"


    ''' <summary>
    ''' Rebuilds the whole display from DocumentData. It clears the previous display sections and
    ''' pages, copies background and header/footer settings to the page set, and then turns every
    ''' data section into a DisplaySection before paginating. The page set receives the result of
    ''' Clone for header and footer properties, while ConstructHeader and ConstructFooter read the
    ''' document's own properties together with the serial and version numbers.
    ''' </summary>
    Private Sub BuildDocument(adjustNumberingWidth As Boolean)

        Dim displaySection As DisplaySection

        Me.DocumentDisplay.Sections.Clear()
        Me.DocumentPages.Pages.Clear()
        Me.DocumentPages.BackgroundImage = Me.DocumentData.Properties.MyBackgroundProperties.MyBackgroundImage
        Me.DocumentPages.BackgroundStretch = Me.DocumentData.Properties.MyBackgroundProperties.Stretch
        Me.DocumentPages.BackgroundFirstPageOnly = Me.DocumentData.Properties.MyBackgroundProperties.FirstPageOnly
        Me.DocumentPages.BackgroundVisible = Me.DocumentData.Properties.MyBackgroundProperties.Visible

        Me.DocumentPages.MyHeaderProperties = CType(Me.DocumentData.Properties.MyHeaderProperties.Clone, HeaderProperties)
        Me.DocumentPages.MyFooterProperties = CType(Me.DocumentData.Properties.MyFooterProperties.Clone, FooterProperties)

        Me.DocumentPages.FilePath = Me.FilePath
        Me.DocumentPages.FileName = Me.FileName

        Me.DocumentPages.ConstructHeader(Me.DocumentData.Properties.MyHeaderProperties, Me.DocumentData.Properties.SerialNumber, CStr(Me.DocumentData.Properties.VersionNumber))
        Me.DocumentPages.ConstructFooter(Me.DocumentData.Properties.MyFooterProperties, Me.DocumentData.Properties.SerialNumber, CStr(Me.DocumentData.Properties.VersionNumber))

        ' A first page is added before any section is placed, so the page collection is not empty
        ' when sections are added to pages.
        Me.DocumentPages.AddNewPage()

        For Each dataSection As DocData.Section In Me.DocumentData.Sections

            ' Each section is sized to the page's inside width and carries its own padding,
            ' border, column spacing and width, index, background and new-page flag.
            displaySection = New DisplaySection(dataSection.SectionType,
                                                Me.DocumentPages.PageInsideWidth,
                                                dataSection.Padding,
                                                dataSection.Border,
                                                dataSection.ColumnSpacing,
                                                dataSection.ColumnWidth,
                                                dataSection.Index,
                                                dataSection.BackgroundColor,
                                                dataSection.StartOnNewPage)

            ' Only TwoColumn sections split elements: an AssignedColumnIndex of 0 goes to column 0
            ' and any other value goes to column 1. One-column, answer-block and auto-column
            ' sections put every element in column 0, whatever index it is assigned.
            Select Case dataSection.SectionType
                Case Enumerations.SectionTypeEnumeration.OneColumn
                    For Each dataElement As DocData.Element In dataSection.DataElements
                        dataElement.AddToDisplayColumn(displaySection.Columns(0))
                    Next
                Case Enumerations.SectionTypeEnumeration.AnswerBlock
                    For Each dataElement As DocData.Element In dataSection.DataElements
                        dataElement.AddToDisplayColumn(displaySection.Columns(0))
                    Next
                Case Enumerations.SectionTypeEnumeration.TwoColumn
                    For Each dataElement As DocData.Element In dataSection.DataElements
                        If dataElement.AssignedColumnIndex = 0 Then
                            dataElement.AddToDisplayColumn(displaySection.Columns(0))
                        Else
                            dataElement.AddToDisplayColumn(displaySection.Columns(1))
                        End If
                    Next
                Case Enumerations.SectionTypeEnumeration.AutoColumn
                    For Each dataElement As DocData.Element In dataSection.DataElements
                        dataElement.AddToDisplayColumn(displaySection.Columns(0))
                    Next
            End Select

            'the display object exists
            Me.DocumentDisplay.Sections.Add(displaySection)
        Next

        ' Numbering runs after every element sits in a display column but before any section is
        ' placed on pages, so labels are set before layout. Passing False keeps the exercises'
        ' existing numbers.
        If adjustNumberingWidth Then
            SetDocumentNumbering()
        End If

        ' Sections go onto pages in document order, only after all of them have been built.
        For Each displaySection In Me.DocumentDisplay.Sections
            Me.DocumentPages.AddDisplaySectionToPages(displaySection)
        Next

    End Sub

    ''' <summary>
    ''' Shows the document after a build. An out-of-range current page, such as index 5 after the
    ''' document shrank to 3 pages, falls back to the last page. The document is then marked
    ''' changed, the save buttons are refreshed, and duplicate warnings come last.
    ''' </summary>
    Private Sub DrawPagePostBuild()

        If Not IsValidPageIndex(Me.CurrentPageIndex) Then Me.CurrentPageIndex = Me.DocumentPages.Pages.Count - 1
        DrawPage(Me.CurrentPageIndex)
        Me.DocumentIsChanged = True
        FormWorkspace.UpdateQatSaveButtons()

        ShowDuplicatesWarning()

    End Sub

    ''' <summary>
    ''' Returns True only for 0 through Pages.Count - 1. With 3 pages, 2 is valid while 3 and -1 are
    ''' not.
    ''' </summary>
    Private Function IsValidPageIndex(pageIndex As Int32) As Boolean
        If pageIndex < 0 OrElse pageIndex > Me.DocumentPages.Pages.Count - 1 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Edits the header or the footer in a modal dialog loaded with the current properties, file
    ''' path and name, serial number, page count and version. Only an OK result stores a Clone of
    ''' the dialog's properties and rebuilds through RefreshNoElementsAndBuild. Any other result
    ''' leaves the document untouched, and the Using block disposes the form once it closes.
    ''' </summary>
    Public Sub OpenHeaderFooterDialog(isHeader As Boolean)

        Using headerFooter As New FormHeaderFooter()
            headerFooter.IsDocument = True
            Dim dlgRes As Windows.Forms.DialogResult

            If isHeader Then
                headerFooter.LoadHeader(Me.DocumentData.Properties.MyHeaderProperties, Me.FilePath, Me.FileName, Me.DocumentData.Properties.SerialNumber, Me.DocumentPages.Pages.Count, CStr(Me.DocumentData.Properties.VersionNumber))
                dlgRes = headerFooter.ShowDialog(Me)
                If dlgRes = Windows.Forms.DialogResult.OK Then
                    Me.DocumentData.Properties.MyHeaderProperties = CType(headerFooter.MyHeaderProperties.Clone, HeaderProperties)
                    Me.RefreshNoElementsAndBuild()
                End If

            Else
                headerFooter.LoadFooter(Me.DocumentData.Properties.MyFooterProperties, Me.FilePath, Me.FileName, Me.DocumentData.Properties.SerialNumber, Me.DocumentPages.Pages.Count, CStr(Me.DocumentData.Properties.VersionNumber))
                dlgRes = headerFooter.ShowDialog(Me)
                If dlgRes = Windows.Forms.DialogResult.OK Then
                    Me.DocumentData.Properties.MyFooterProperties = CType(headerFooter.MyFooterProperties.Clone, FooterProperties)
                    Me.RefreshNoElementsAndBuild()
                End If
            End If

        End Using

    End Sub

#End Region


End Class
