' Implements part of the document view control: undo and redo of the whole document data, zoom and
' scroll handling for the document panel, the close prompt, the display context menu, toast
' messages, serial and version number stamping, and property grid event handling. Undo and Redo
' replace the view's DocumentData with a snapshot from the UndoRedo class, whose two stacks hold
' cloned DocumentData objects, then reload the property grid and rebuild the pages. Ctrl plus
' mouse wheel saves the vertical scroll offset, turns AutoScroll off and changes the shared zoom
' setting and slider, and TurnOnScroll later restores the saved offset. Serial and version changes
' are written to the document properties and to each title group element, and the document is
' rebuilt only when a header, footer or title group shows the matching tag.
#Region " Imports "

Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.EventArgs
Imports System.Drawing
Imports System.Drawing.Printing
Imports AYTRichTextBoxPrintControl

#End Region

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl


#Region " Definitions "



#End Region

#Region " Document Undo-Redo "

    ''' <summary>
    ''' Replaces the whole document with the previous snapshot, then shows the active element in the
    ''' property grid (or the active section if it has no active element) before rebuilding and
    ''' redrawing, so the grid and pages match the restored data.
    ''' </summary>
    Public Sub Undo()
        DocumentData = Me.UndoRedo.UndoPull
        Dim tSection As Section = Me.AcquireActiveDataSection()
        If (tSection IsNot Nothing) Then
            Dim tElement As Element = tSection.AcquireActiveDataElement()
            If (tElement IsNot Nothing) Then
                Me.LoadElementPropertyGrid(tElement)
            Else
                Me.LoadElementPropertyGrid(tSection)
            End If
        End If
        Me.BuildDocument(True)
        Me.DrawPagePostBuild()
    End Sub

    ''' <summary>
    ''' Mirror of Undo: takes the most recently undone snapshot and repeats the same grid reload,
    ''' rebuild and redraw steps.
    ''' </summary>
    Public Sub Redo()
        DocumentData = Me.UndoRedo.RedoPull
        Dim tSection As Section = Me.AcquireActiveDataSection()
        If (tSection IsNot Nothing) Then
            Dim tElement As Element = tSection.AcquireActiveDataElement()
            If (tElement IsNot Nothing) Then
                Me.LoadElementPropertyGrid(tElement)
            Else
                Me.LoadElementPropertyGrid(tSection)
            End If
        End If
        Me.BuildDocument(True)
        Me.DrawPagePostBuild()
    End Sub

#End Region

#Region "Document Zoom"

    ''' <summary>
    ''' Returns a zoom percentage that fits the page to the document panel, either by width
    ''' ("width") or as a whole page ("page"); any other string leaves docZoom at 0. In landscape,
    ''' the bounds height is used as the page width. Each divisor adds 40 to the page size as a
    ''' margin.
    ''' </summary>
    Public Function CalculateDocumentZoom(ByVal zoomValue As String) As Integer

        Dim width As Integer
        Dim docZoom As Integer

        Select Case zoomValue

            Case "width"
                width = Me.PanelDocumentViewDocumentBase.Width
                Dim pageBoundsWidth As Integer
                If Me.DocumentPages.PrintSettings.Landscape Then
                    pageBoundsWidth = Me.BoundsHeight
                Else
                    pageBoundsWidth = Me.BoundsWidth
                End If
                ' Example: a panel 900 wide and a portrait page 860 wide give 900 / 900 * 100 =
                ' 100. CInt rounds to the nearest integer, with halves going to the even value.
                docZoom = CInt((width / (pageBoundsWidth + 40)) * 100)

            Case "page"
                Dim pageBoundsWidth As Integer
                Dim pageBoundsHeight As Integer
                width = Me.PanelDocumentViewDocumentBase.Width
                Dim height As Integer = Me.PanelDocumentViewDocumentBase.Height
                If Me.DocumentPages.PrintSettings.Landscape Then
                    pageBoundsWidth = Me.BoundsHeight
                    pageBoundsHeight = Me.BoundsWidth
                Else
                    pageBoundsWidth = Me.BoundsWidth
                    pageBoundsHeight = Me.BoundsHeight
                End If

                ' Picks the tighter dimension so the whole page fits. The comparison uses the bare
                ' page size, but the result includes the 40 margin. Example: panel 900 x 600 and
                ' page 860 x 1100 give 1.05 against 0.55, so height wins and the result is 600 /
                ' 1140 * 100, about 52.6, which rounds to 53.
                If (width / pageBoundsWidth) < (height / pageBoundsHeight) Then
                    docZoom = CInt((width / (pageBoundsWidth + 40)) * 100)
                Else
                    docZoom = CInt((height / (pageBoundsHeight + 40)) * 100)
                End If

        End Select

        Return docZoom

    End Function

    ''' <summary>
    ''' Stores the new zoom and redraws the current page at the resized scale.
    ''' </summary>
    Public Sub ProcessDocumentZoom(ByVal zoomValue As Integer)
        Me.Zoom = zoomValue
        Me.DrawPageWithResize(Me.CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Zooms only while Ctrl is held; otherwise the wheel scrolls normally.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_MouseWheel(sender As Object, e As MouseEventArgs) Handles PanelDocumentViewDocumentBase.MouseWheel
        If Not FormWorkspace.CtrlIsDown Then Exit Sub
        ' On the first zoom step, saves the vertical offset and turns AutoScroll off so zooming
        ' does not also scroll the panel. ZoomIsOn records that TurnOnScroll still has to restore
        ' scrolling.
        If Me.PanelDocumentViewDocumentBase.AutoScroll Then
            m_scrollPosition.Y = Me.PanelDocumentViewDocumentBase.AutoScrollPosition.Y
            Me.PanelDocumentViewDocumentBase.AutoScroll = False
            FormWorkspace.ZoomIsOn = True
        End If
        ' A negative delta (wheel moved toward the user) zooms out and a positive one zooms in; a
        ' zero delta does nothing.
        Select Case Math.Sign(e.Delta)
            Case Is < 0 'down
                ProcessMouseWheelZoom(1)
            Case Is > 0 'up
                ProcessMouseWheelZoom(2)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Converts the direction code (1 for down, 2 for up) into a step of 2 zoom points. Any other
    ''' code leaves the step at 0.
    ''' </summary>
    Private Sub ProcessMouseWheelZoom(ByVal zoomDirection As Integer)
        Dim zoomStep As Integer
        Select Case zoomDirection
            Case 1 'down
                zoomStep = -2
            Case 2 'up
                zoomStep = 2
        End Select
        ' No zoom change is made while the document is loading.
        If m_isLoading Then Exit Sub
        ' The slider is assigned the raw sum and then read back, so the stored zoom never leaves
        ' the slider's range. Example: at 10 with a minimum of 10, a step of -2 stores 8, the
        ' slider holds 10, and 10 is written back.
        FormWorkspace.AppSettings.DocumentZoom += zoomStep
        FormWorkspace.SliderItemZoom.Value = FormWorkspace.AppSettings.DocumentZoom
        FormWorkspace.AppSettings.DocumentZoom = FormWorkspace.SliderItemZoom.Value 'the slider stays within its ends
    End Sub

#End Region

#Region "Document Scroll"

    ''' <summary>
    ''' Saves the vertical offset before an operation that may reset scrolling; nothing is saved
    ''' while AutoScroll is off, because the offset stored by the wheel handler is still the one to
    ''' restore.
    ''' </summary>
    Public Sub CaptureScrollPosition()
        If Me.PanelDocumentViewDocumentBase.AutoScroll Then
            m_scrollPosition.Y = Me.PanelDocumentViewDocumentBase.AutoScrollPosition.Y
        End If
    End Sub

    ''' <summary>
    ''' AutoScrollPosition reports negative offsets but must be assigned positive ones, so both
    ''' values pass through Math.Abs. The saved Y offset is restored and the current X offset is
    ''' kept.
    ''' </summary>
    Public Sub TurnOnScroll()
        Me.PanelDocumentViewDocumentBase.AutoScroll = True
        Me.PanelDocumentViewDocumentBase.AutoScrollPosition = New System.Drawing.Point(Math.Abs(Me.PanelDocumentViewDocumentBase.AutoScrollPosition.X), Math.Abs(m_scrollPosition.Y))
    End Sub

    ''' <summary>
    ''' PageDown and PageUp jump straight to the end or start of the document instead of moving by
    ''' one page.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_KeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles PanelDocumentViewDocumentBase.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Then
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Maximum
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Maximum
        End If
        If e.KeyCode = Keys.PageUp Then
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Minimum
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Minimum
        End If
    End Sub

    ''' <summary>
    ''' Clicking or scrolling the panel or the page image gives the panel focus, so it receives the
    ''' mouse wheel and PreviewKeyDown events handled above.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_Click(sender As Object, e As EventArgs) Handles PanelDocumentViewDocumentBase.Click
        Me.PanelDocumentViewDocumentBase.Focus()
    End Sub

    Private Sub PanelDocumentViewDocumentBase_Scroll(sender As Object, e As ScrollEventArgs) Handles PanelDocumentViewDocumentBase.Scroll
        Me.PanelDocumentViewDocumentBase.Focus()
    End Sub

    Private Sub PictureBoxDocument_Click(sender As Object, e As EventArgs) Handles PictureBoxDocument.Click
        Me.PanelDocumentViewDocumentBase.Focus()
    End Sub

#End Region

#Region " Save and Close "

    ''' <summary>
    ''' OK means the caller may go on closing and Cancel means it must stop. An unchanged document
    ''' closes without a prompt, and a failed save counts as Cancel so unsaved work is kept.
    ''' </summary>
    Public Function IsOkToClose() As DialogResult
        If Not Me.DocumentIsChanged Then
            Return DialogResult.OK
        End If
        Dim question = "Do you want to save the changes to " & Me.FileName & "."
        Dim result = Utilities.ShowQuestionMessageYesNoCancel(Me, question)
        Select Case result
            Case Windows.Forms.DialogResult.Yes
                If Not Me.Save() Then
                    Return DialogResult.Cancel
                End If
                Return DialogResult.OK
            Case Windows.Forms.DialogResult.No
                Return DialogResult.OK
            Case Windows.Forms.DialogResult.Cancel
                Return DialogResult.Cancel
        End Select
        ' Reached only if the dialog returns a result other than Yes, No or Cancel; closing is
        ' then allowed.
        Return DialogResult.OK
    End Function


    ''' <summary>
    ''' Only saves the item options; the view itself is not disposed here.
    ''' </summary>
    Public Sub Close()
        Me.SaveAllItemOptions()
    End Sub


#End Region

#Region " Context Menu Strip "

#Region "Context Menu"

    ''' <summary>
    ''' Dispatches on the clicked item's Name, so a renamed menu item stops working without any
    ''' compile error.
    ''' </summary>
    Private Sub ContextMenuStripDisplay_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStripDisplay.ItemClicked

        Dim itemName = e.ClickedItem.Name
        Select Case itemName

            Case "GenerateActiveSetToolStripMenuItem"
                Me.GenerateSet()

            Case "GenerateAllSetsToolStripMenuItem"
                ' The menu is hidden before any modal dialog or save so it does not stay open over
                ' it.
                Me.ContextMenuStripDisplay.Hide()
                Dim response = Utilities.ShowWarningMessageYesNo("New exercise values will be generated for all exercise sets in the document and any custom edits will be lost." & vbCrLf & vbCrLf & "Do you want to continue?")
                If response = Windows.Forms.DialogResult.Yes Then Me.GenerateSets()

            Case "AnswerKeyToolStripMenuItem"
                Me.ShowKey()

            Case "CutToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                ' Cut changes the document, so the undo buttons are refreshed as well; Copy only
                ' fills the shared clipboard item and leaves the undo state unchanged.
                FormWorkspace.ClipboardItem = CutSelectedObject()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                FormWorkspace.UpdateQatUndoButtons()
                Cursor.Current = Cursors.Default

            Case "CopyToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                FormWorkspace.ClipboardItem = CopyActiveObject()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                Cursor.Current = Cursors.Default

            Case "DeleteToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                DeleteObject()
                FormWorkspace.UpdateQatUndoButtons()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                Cursor.Current = Cursors.Default

            Case "SaveToolStripMenuItem"
                Me.ContextMenuStripDisplay.Hide()
                ' The results of Save, SaveAs and SaveAsTemplate are not used here; each method
                ' handles its own outcome.
                If Me.Save() Then
                End If

            Case "SaveAsToolStripMenuItem"
                Me.ContextMenuStripDisplay.Hide()
                If Me.SaveAs() Then
                End If

            Case "SaveAsQuickDocumentToolStripMenuItem"
                If Me.SaveAsTemplate() Then
                End If

            Case "PrintToolStripMenuItem"
                Me.Print()

            Case "CloseToolStripMenuItem"
                Me.ContextMenuStripDisplay.Hide()
                FormWorkspace.CloseActiveDocument()

        End Select

    End Sub

    ''' <summary>
    ''' Inserts the shared clipboard item after the active object, then refreshes the workspace
    ''' buttons because the document and undo history have changed.
    ''' </summary>
    Private Sub PasteAfterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteAfterToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Me.PasteObject(FormWorkspace.ClipboardItem, PastePositionEnumeration.PasteAfter)
        FormWorkspace.UpdateQatUndoButtons()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as paste after, except the item is inserted before the active object.
    ''' </summary>
    Private Sub PasteBeforeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteBeforeToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Me.PasteObject(FormWorkspace.ClipboardItem, PastePositionEnumeration.PasteBefore)
        FormWorkspace.UpdateQatUndoButtons()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Recomputes which menu items are enabled each time the menu is shown or hidden, so they
    ''' reflect the current document and clipboard.
    ''' </summary>
    Private Sub ContextMenuStripDisplay_VisibleChanged(sender As Object, e As EventArgs) Handles ContextMenuStripDisplay.VisibleChanged
        Me.UpdateSaveButton()
        Me.UpdateEditButtons()
    End Sub

    Private Sub UpdateSaveButton()
        Me.SaveToolStripMenuItem.Enabled = Me.DocumentIsChanged
    End Sub

    ''' <summary>
    ''' Cut, Copy and Delete need at least one section; Paste needs something in the shared
    ''' clipboard item.
    ''' </summary>
    Private Sub UpdateEditButtons()
        If Me.DocumentData.Sections.Count > 0 Then
            Me.CutToolStripMenuItem.Enabled = True
            Me.CopyToolStripMenuItem.Enabled = True
            Me.DeleteToolStripMenuItem.Enabled = True
        Else
            Me.CutToolStripMenuItem.Enabled = False
            Me.CopyToolStripMenuItem.Enabled = False
            Me.DeleteToolStripMenuItem.Enabled = False
        End If
        If FormWorkspace.ClipboardItem IsNot Nothing Then
            Me.PasteToolStripMenuItem.Enabled = True
        Else
            Me.PasteToolStripMenuItem.Enabled = False
        End If
    End Sub

#End Region

#Region "Toast Notification"

    ''' <summary>
    ''' The toast settings are static on the library class and apply to every toast. A 12-point copy
    ''' of the control's font is created only when the cached font's name, size or style differs.
    ''' </summary>
    Private Sub ShowToastNotification(ByVal message As String, ByVal interval As Integer)

        Try
            Dim tFont As Font = ToastNotification.ToastFont
            If tFont Is Nothing OrElse tFont.Name <> Me.Font.Name OrElse tFont.Size <> 12 OrElse tFont.Style <> Me.Font.Style Then
                tFont = New Font(Me.Font.Name, 12, Me.Font.Style)
            End If
            DevComponents.DotNetBar.ToastNotification.DefaultToastPosition = DevComponents.DotNetBar.eToastPosition.MiddleCenter
            ToastNotification.DefaultToastGlowColor = eToastGlowColor.Orange
            ToastNotification.ToastBackColor = Color.LightYellow
            ToastNotification.ToastForeColor = Color.Black
            ToastNotification.ToastFont = tFont
            ToastNotification.Show(Me.PanelDocumentViewDocumentBase, message, interval)
        Catch ex As ArgumentException
        End Try

    End Sub

#End Region

#Region "Serial Number"

    Private Sub ButtonItemSerialNumber_Click(sender As Object, e As EventArgs) Handles ButtonItemSerialNumber.Click
        Me.AddSerialNumber()
    End Sub

    ''' <summary>
    ''' Stores a new serial number in the document properties, then pushes it to the label and the
    ''' title groups.
    ''' </summary>
    Public Sub AddSerialNumber()
        Dim serialNumber = Me.GetNewSerialNumber()
        Me.DocumentData.Properties.SerialNumber = serialNumber
        Me.UpdateSerialNumber(serialNumber)
    End Sub

    ''' <summary>
    ''' Copies the serial number into every title group element and marks a rebuild as needed if the
    ''' header, the footer or any title group shows the serial number tag. Otherwise the text
    ''' changes without a costly rebuild.
    ''' </summary>
    Friend Sub UpdateSerialNumber(ByVal mySerialNumber As String)
        Me.LabelItemSerialNumber.Text = mySerialNumber
        Dim needUpdate As Boolean
        If Me.DocumentData.Properties.MyHeaderProperties.HasSerialNumberTag OrElse _
            Me.DocumentData.Properties.MyFooterProperties.HasSerialNumberTag Then
            needUpdate = True
        End If
        For Each tSection As Section In Me.DocumentData.Sections
            For Each tElement As Element In tSection.DataElements
                If tElement.ElementType = ElementTypeEnumeration.DesignElement Then
                    If tElement.ElementName = "TitleGroupElement" Then
                        Dim tde As DesignElement = DirectCast(tElement, DesignElement)
                        tde.SerialNumber = mySerialNumber
                        If tde.HasSerialNumberTag Then needUpdate = True
                    End If
                End If
            Next
        Next
        If needUpdate Then
            ' The rebuild runs with an hourglass cursor and the application locked; Finally
            ' unlocks it even if the rebuild throws.
            Using New Hourglass
                Try
                    FormWorkspace.LockApplication(True)
                    Utilities.PauseForEvents(500)
                    Me.RefreshAllElementsAndBuild()
                Finally
                    FormWorkspace.LockApplication(False)
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The serial number is the count of whole seconds since a fixed reference date, written as
    ''' digits. Two calls in the same second therefore give the same number. CLng rounds fractional
    ''' seconds, so 100000.6 seconds gives "100001".
    ''' </summary>
    Private Function GetNewSerialNumber() As String
        Dim t1 As Date = Date.Now
        Dim t0 As Date = New Date(2015, 1, 1)
        Dim ts As TimeSpan = t1 - t0
        Dim serialNumber As Long = CLng(ts.TotalSeconds)
        Return CStr(serialNumber)
    End Function

#End Region

#Region "Version Number"

    Private Sub ButtonItemIncrement_Click(sender As Object, e As EventArgs) Handles ButtonItemIncrement.Click
        Me.IncrementVersioning(1)
    End Sub

    Private Sub ButtonItemDecrement_Click(sender As Object, e As EventArgs) Handles ButtonItemDecrement.Click
        Me.IncrementVersioning(-1)
    End Sub

    ''' <summary>
    ''' Adds the increment (+1 or -1 from the buttons) to the stored version number and then
    ''' displays and propagates the result.
    ''' </summary>
    Friend Sub IncrementVersioning(ByVal increment As Integer)
        Dim versionNumber As Integer
        Me.DocumentData.Properties.VersionNumber += increment
        versionNumber = Me.DocumentData.Properties.VersionNumber
        Me.UpdateVersionNumber(versionNumber)
    End Sub

    ''' <summary>
    ''' Same pattern as UpdateSerialNumber: the label shows "Version: n", every title group receives
    ''' the number as text, and the document is rebuilt only when a header, footer or title group
    ''' shows the version tag.
    ''' </summary>
    Friend Sub UpdateVersionNumber(ByVal myVersionNumber As Integer)
        Dim versionNumber = CStr(myVersionNumber)
        Me.LabelItemVersion.Text = "Version: " & versionNumber
        Dim needUpdate As Boolean
        If Me.DocumentData.Properties.MyHeaderProperties.HasVersionTag OrElse _
           Me.DocumentData.Properties.MyFooterProperties.HasVersionTag Then
            needUpdate = True
        End If
        For Each tSection As Section In Me.DocumentData.Sections
            For Each tElement As Element In tSection.DataElements
                If tElement.ElementType = ElementTypeEnumeration.DesignElement Then
                    If tElement.ElementName = "TitleGroupElement" Then
                        Dim tde As DesignElement = DirectCast(tElement, DesignElement)
                        tde.VersionNumber = versionNumber
                        If tde.HasVersionNumberTag Then needUpdate = True
                    End If
                End If
            Next
        Next
        If needUpdate Then
            Using New Hourglass
                Try
                    FormWorkspace.LockApplication(True)
                    Utilities.PauseForEvents(500)
                    Me.RefreshAllElementsAndBuild()
                Finally
                    FormWorkspace.LockApplication(False)
                End Try
            End Using
        End If
    End Sub

#End Region


#End Region

#Region " Property Grid "

#Region " Title Group Element "

    ''' <summary>
    ''' Copies the view's current file name and path into every title group element so they can
    ''' display them.
    ''' </summary>
    Private Sub UpdateFileInfoForTitleGroups()
        For Each tSection As Section In Me.DocumentData.Sections
            For Each tElement As Element In tSection.DataElements
                If tElement.ElementType = ElementTypeEnumeration.DesignElement Then
                    If tElement.ElementName = "TitleGroupElement" Then
                        Dim tde As DesignElement = DirectCast(tElement, DesignElement)
                        tde.FileName = Me.FileName
                        tde.FilePath = Me.FilePath
                    End If
                End If
            Next
        Next
    End Sub

#End Region

    Private Sub MyPropertyGrid1_OnDocumentRefresh(sender As Object, e As MyEventArgs) Handles MyPropertyGrid1.OnDocumentRefresh
        Me.RefreshActiveElementAndBuild()
    End Sub

    ''' <summary>
    ''' Moves one page forward or back as requested by the grid, then rebuilds.
    ''' </summary>
    Private Sub MyPropertyGrid1_OnChangePage(sender As Object, e As ChangePageEventArgs) Handles MyPropertyGrid1.OnChangePage
        If e.NextPage Then
            Me.CurrentPageIndex += 1
        Else
            Me.CurrentPageIndex -= 1
        End If
        Me.RefreshActiveElementAndBuild()
    End Sub

    Private Sub MyPropertyGrid1_OnExerciseSetGenerate(sender As Object, e As MyEventArgs) Handles MyPropertyGrid1.OnExerciseSetGenerate
        Me.GenerateSet()
    End Sub

    Private Sub MyPropertyGrid1_OnExerciseSetUpdate(sender As Object, e As MyEventArgs) Handles MyPropertyGrid1.OnExerciseSetUpdate
        Me.UpdateSet()
    End Sub

    Private Sub MyPropertyGrid1_OnExerciseSetUpdateSecondary(sender As Object, e As MyEventArgs) Handles MyPropertyGrid1.OnExerciseSetUpdateSecondary
        Me.UpdateSetSecondary()
    End Sub

    ''' <summary>
    ''' Runs the editor the grid asked for on the active element and returns early when no section
    ''' or element is active. Each editor returns True when something changed, and only then does
    ''' the view take focus back and rebuild.
    ''' </summary>
    Private Sub MyPropertyGrid1_OnEdit(sender As Object, e As EditEventArgs) Handles MyPropertyGrid1.OnEdit
        Dim tSection As Section = Me.AcquireActiveDataSection()
        If tSection Is Nothing Then Exit Sub
        Dim tElement As Element = tSection.AcquireActiveDataElement()
        If tElement Is Nothing Then Exit Sub
        Select Case e.PropertyId
            Case PropertyIdEnumeration.ButtonEditElement1
                If tElement.EditElement1() Then
                    Me.Focus()
                    Me.RefreshActiveElementAndBuild()
                End If
            Case PropertyIdEnumeration.ButtonEditElement2
                If tElement.EditElement2() Then
                    Me.Focus()
                    Me.RefreshActiveElementAndBuild()
                End If
            Case PropertyIdEnumeration.ButtonEditElement5
                If tElement.EditElement5() Then
                    Me.Focus()
                    Me.RefreshActiveElementAndBuild()
                End If
            Case PropertyIdEnumeration.ButtonEditElement3
                If tElement.EditElement3() Then
                    Me.Focus()
                    Me.RefreshActiveElementAndBuild()
                End If
            Case PropertyIdEnumeration.ButtonEditElement4
                If tElement.EditElement4() Then
                    Me.Focus()
                    Me.RefreshActiveElementAndBuild()
                End If
            ' Every other property id goes to the element's general EditItem, which decides what
            ' to do with it.
            Case Else
                If tElement.EditItem(e.PropertyId) Then
                    Me.Focus()
                    Me.RefreshActiveElementAndBuild()
                End If
        End Select
    End Sub

#End Region

End Class

''' <summary>
''' Handles the undo and redo stacks for saving the history of Doc Data
''' </summary>
Public Class UndoRedo

#Region " Constructor "


    Public Sub New()
    End Sub


#End Region

#Region " Undo-Redo "

    ''' <summary>
    ''' The snapshot that matches the document on screen; it is kept on neither stack until a new
    ''' edit, undo or redo moves it onto one.
    ''' </summary>
    Private _currentDocData As DocumentData

    Public Property CurrentDocData() As DocumentData
        Get
            Return Me._currentDocData
        End Get
        Set(ByVal Value As DocumentData)
            Me._currentDocData = Value
        End Set
    End Property

    Private _undoStack As TCollection(Of DocumentData) = New TCollection(Of DocumentData)
    Public ReadOnly Property UndoStack() As TCollection(Of DocumentData)
        Get
            Return Me._undoStack
        End Get
    End Property

    Private _redoStack As TCollection(Of DocumentData) = New TCollection(Of DocumentData)
    Public ReadOnly Property RedoStack() As TCollection(Of DocumentData)
        Get
            Return Me._redoStack
        End Get
    End Property

    ''' <summary>
    ''' Sets the starting snapshot without touching either stack. A clone is stored so later edits
    ''' to the live document do not change the snapshot.
    ''' </summary>
    Public Sub SetCurrent(ByVal docData As DocumentData)
        If docData Is Nothing Then
            Throw New ArgumentNullException("docData")
        End If
        Dim clone As DocumentData = DirectCast(docData.Clone, DocumentData)
        Me.CurrentDocData = clone
    End Sub

    ''' <summary>
    ''' A new edit invalidates any redo history, so the redo stack is cleared first. The previous
    ''' snapshot is then pushed for undo, a clone of the new state becomes current, and the oldest
    ''' entry is trimmed. If no current snapshot exists yet, nothing is pushed.
    ''' </summary>
    Public Sub AddToStack(ByVal docData As DocumentData)
        Me.RedoStack.Clear()
        If Me.CurrentDocData IsNot Nothing Then
            Me.UndoStack.Add(Me.CurrentDocData)
        End If
        Dim clone As DocumentData = DirectCast(docData.Clone, DocumentData)
        Me.CurrentDocData = clone
        Me.RemoveStackBottom()
    End Sub

    ''' <summary>
    ''' The current snapshot moves to the redo stack and the top of the undo stack becomes current.
    ''' The caller receives a clone, so editing the live document does not change the stored
    ''' snapshot.
    ''' </summary>
    Public Function UndoPull() As DocumentData
        Me.RedoStack.Add(Me.CurrentDocData)
        ' With an empty undo stack the current snapshot has still been pushed for redo, and
        ' Nothing is returned.
        If Me.UndoStack.Count = 0 Then
            Return Nothing
        End If
        Dim docData As DocumentData = Me.UndoStack.Item(Me.UndoStack.Count - 1)
        Me.CurrentDocData = docData
        Dim clone As DocumentData = DirectCast(docData.Clone, DocumentData)
        Me.UndoStack.Remove(docData)
        Return clone
    End Function

    ''' <summary>
    ''' The reverse of UndoPull: the current snapshot goes to the undo stack and the most recent
    ''' redo entry becomes current, returned as a clone. Unlike UndoPull, it does not check for an
    ''' empty stack.
    ''' </summary>
    Public Function RedoPull() As DocumentData
        Me.UndoStack.Add(Me.CurrentDocData)
        Dim docData As DocumentData = Me.RedoStack.Item(Me.RedoStack.Count - 1)
        Me.CurrentDocData = docData
        Dim clone As DocumentData = DirectCast(docData.Clone, DocumentData)
        Me.RedoStack.Remove(docData)
        Return clone
    End Function

    ''' <summary>
    ''' Keeps at most 5 undo entries by dropping the oldest, at index 0, once a sixth is added.
    ''' Example: after the sixth push there are 6 entries, so the first is removed and 5 remain.
    ''' </summary>
    Private Sub RemoveStackBottom()
        If Me.UndoStack.Count > 5 Then
            Me.UndoStack.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' Releases every snapshot. Afterwards both stacks are Nothing, so any later call that uses
    ''' them would throw a NullReferenceException.
    ''' </summary>
    Public Sub Close()
        Me.UndoStack.Clear()
        Me._undoStack = Nothing
        Me.RedoStack.Clear()
        Me._redoStack = Nothing
        Me.CurrentDocData = Nothing
    End Sub

#End Region

End Class
