' A window for editing a collection of currency units, each with obverse and reverse pictures, a
' decimal value and an active flag, shown as rows of a grid. Data moves one way at a time:
' CollectionToGrid fills rows from MyCurrencyCollection on load and after opening a file, and
' GridToCollection rebuilds the collection from the rows before saving or when the form closes
' with OK. Each image cell pair keeps a small preview for display and the full original image for
' saving. m_blockGridEvents suppresses change tracking while rows are filled in code.
' m_collectionChanged, set only through CollectionChanged, decides whether OkToClose asks to save
' before New, close or discarding edits.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports DevComponents.DotNetBar.SuperGrid
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI

Namespace ConsumerMath

Public Class FormCurrencyCollection

    Private m_collectionChanged As Boolean

    ''' <summary>
    ''' Starts True so that cell values set while the form is built and loaded are not counted as
    ''' user edits; the Load handler clears it after the first fill.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    Private m_maxRowHeight As Integer

    Private m_maxPictureColumnWidth As Integer

    ''' <summary>
    ''' An empty path means the collection has never been saved, which makes Save go through SaveAs
    ''' to ask for a name.
    ''' </summary>
    Private _filePath As String = String.Empty

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared with the caller: a collection set before the form loads is what CollectionToGrid
    ''' shows, and on an OK close the same object is rebuilt from the grid.
    ''' </summary>
    Private _myCurrencyCollection As New ZallaLor.MathResourceStudio7.MyCollections.TCollection(Of CurrencyUnit)

    Public Property MyCurrencyCollection() As MyCollections.TCollection(Of CurrencyUnit)
        Get
            Return _myCurrencyCollection
        End Get
        Set(ByVal value As MyCollections.TCollection(Of CurrencyUnit))
            _myCurrencyCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the system message-box font face at 9 points for both the form and the ribbon, then
    ''' sets up the ribbon and grid before the tab order is built across the finished controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Dim myFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(myFont.Name, 9, myFont.Style)
        RadRibbonBar1.Font = New Font(myFont.Name, 9, myFont.Style)
        PrepareRibbonBar()
        Utilities.PrepareGrid(SuperGridControl1)
        Dim tabScheme As New TabOrderManager(Me)
        tabScheme.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
    End Sub

    Private Sub FormCurrencyCollection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A saved Left of 0 is taken as "no saved position", so the window opens 50 pixels right
        ' of and below the workspace; the saved height and width are applied either way.
        If FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Left = 0 Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Width
        CollectionToGrid()
        If FilePath.Trim() <> String.Empty Then
            Me.Text = "Currency Collection: " & System.IO.Path.GetFileName(FilePath)
        Else
            Me.Text = "Currency Collection"
        End If
        ' Turned off only after CollectionToGrid has filled the rows, so the initial fill does not
        ' enable Save.
        m_blockGridEvents = False
    End Sub

    Private Sub FormCurrencyCollection_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not OkToClose() Then
            e.Cancel = True
        End If
        ' On OK the collection is rebuilt from the grid so the caller reading MyCurrencyCollection
        ' sees the edited rows, and the file path becomes the current one in the settings.
        If Me.DialogResult = DialogResult.OK Then
            GridToCollection()
            FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = Me.FilePath
        End If
        ' Bounds are stored only in the normal window state, so a minimized or maximized size and
        ' position never become the saved defaults.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.CurrencyCollectionEditorLocationSize.Top = Me.Top
        End If
    End Sub

    Private Sub SetUpColumns()
    End Sub

#Region "Procedures for Ribbon Bar"

    Private Sub PrepareRibbonBar()
        ' A maximum height of 80 with zero width caps only the ribbon's height; each group is then
        ' capped at 72 with 4-pixel side padding.
        RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 80)
        Dim myRibbonBarGroup As RadRibbonBarGroup = Nothing
        Dim tab As RibbonTab
        For Each tab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    myRibbonBarGroup = CType(item, RadRibbonBarGroup)
                    myRibbonBarGroup.MaxSize = New Size(0, 72)
                    myRibbonBarGroup.Padding = New Padding(4, 0, 4, 0)
                End If
            Next
        Next
        ' Save stays disabled until CollectionChanged(True) reports an edit.
        RadButtonElementSave.IsEnabled = False
        RemoveRibbonGroupBorders()
        RemoveRibbonGroupCaptions()
        AddScreenTipsAndShortcuts()
    End Sub

    Private Sub RadRibbonBar1_KeyTipShowing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing
        ' Cancelling here keeps the ribbon's key tips from ever appearing.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Each button gets its own new screen-tip element; New, Open and Save also get Ctrl+N, Ctrl+O
    ''' and Ctrl+S shortcuts, while Save As and Remove Row(s) get tips only.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()
        Dim screenTipElement As New RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "New" & " (Ctrl+N)"
        screenTipElement.MainTextLabel.Text = "Create a new currency collection."
        RadButtonElementNew.ScreenTip = screenTipElement
        RadButtonElementNew.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.N))
        screenTipElement = New RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Open" & " (Ctrl+O)"
        screenTipElement.MainTextLabel.Text = "Open an existing currency collection."
        RadButtonElementOpen.ScreenTip = screenTipElement
        RadButtonElementOpen.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.O))
        screenTipElement = New RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Save" & " (Ctrl+S)"
        screenTipElement.MainTextLabel.Text = "Save the active currency collection."
        RadButtonElementSave.ScreenTip = screenTipElement
        RadButtonElementSave.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.S))
        screenTipElement = New RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Save As"
        screenTipElement.MainTextLabel.Text = "Save the active currency collection with a specified file name."
        RadButtonElementSaveAs.ScreenTip = screenTipElement
        screenTipElement = New RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Remove Row(s)"
        screenTipElement.MainTextLabel.Text = "Remove the selected row or rows."
        RadButtonElementRemoveRow.ScreenTip = screenTipElement

    End Sub

    Private Sub RadRibbonBar1_ScreenTipNeeded(ByVal sender As System.Object, ByVal e As Telerik.WinControls.ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded
        ' Tips appear after a 400 ms delay and are laid out with the form's font before showing.
        e.Delay = 400
        Dim screenTip As RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, RadOffice2007ScreenTipElement)
        If screenTip IsNot Nothing Then
            screenTip.PrepareRadScreenTip(Me.Font)
        End If
    End Sub


    Private Sub RemoveRibbonGroupBorders()
        Dim myRibbonBarGroup As RadRibbonBarGroup
        Dim tab As RibbonTab
        For Each tab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    myRibbonBarGroup = CType(item, RadRibbonBarGroup)
                    ' Relies on the third child of each group being its border primitive; a
                    ' different layout would make this cast throw.
                    CType(myRibbonBarGroup.GetChildAt(2), BorderPrimitive).BottomWidth = 0.0F
                End If
            Next
        Next
    End Sub

    Private Sub RemoveRibbonGroupCaptions()
        Dim myRibbonBarGroup As RadRibbonBarGroup
        Dim tab As RibbonTab
        For Each tab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    myRibbonBarGroup = CType(item, RadRibbonBarGroup)
                    ' Relies on the second child of each group being the caption layout panel; the
                    ' caption is hidden while the panel itself stays visible.
                    CType(myRibbonBarGroup.GetChildAt(1), Layouts.ElementWithCaptionLayoutPanel).ShowCaption = False
                    myRibbonBarGroup.GetChildAt(1).Visibility = ElementVisibility.Visible
                End If
            Next
        Next
    End Sub

#End Region

#Region "Data Transfer Between Grid and Collection"

    ''' <summary>
    ''' An empty or missing collection returns at once and leaves any existing grid rows and the
    ''' event-blocking flag unchanged.
    ''' </summary>
    Public Sub CollectionToGrid()
        If Me.MyCurrencyCollection Is Nothing Then Exit Sub
        If MyCurrencyCollection.Count <= 0 Then
            Exit Sub
        End If
        ' Blocks change tracking while rows are added so that filling the grid does not count as
        ' an edit.
        m_blockGridEvents = True
        SuperGridControl1.SuspendLayout()
        SuperGridControl1.PrimaryGrid.Rows.Clear()
        Dim oneCurrencyUnit As CurrencyUnit
        Dim newGridRow As GridRow
        Dim recordCount As Integer
        For index As Integer = 0 To MyCurrencyCollection.Count - 1
            oneCurrencyUnit = MyCurrencyCollection(index)
            newGridRow = Me.SuperGridControl1.PrimaryGrid.NewRow()
            newGridRow.RowHeight = 32
            ' The visible image columns hold previews made by ImageUtilities, while the two
            ' "Original" columns keep the full images that GridToCollection reads back.
            newGridRow.Cells("ColumnObverseImage").CellStyles.Default.Image = ImageUtilities.GetEditorPreviewImage(oneCurrencyUnit.ObverseImage.Image)
            newGridRow.Cells("ColumnReverseImage").CellStyles.Default.Image = ImageUtilities.GetEditorPreviewImage(oneCurrencyUnit.ReverseImage.Image)
            newGridRow.Cells("ColumnObverseImageOriginal").CellStyles.Default.Image = oneCurrencyUnit.ObverseImage.Image
            newGridRow.Cells("ColumnReverseImageOriginal").CellStyles.Default.Image = oneCurrencyUnit.ReverseImage.Image
            newGridRow.Cells("ColumnValue").Value = oneCurrencyUnit.Value
            newGridRow.Cells("ColumnActive").Value = oneCurrencyUnit.IsActive
            SuperGridControl1.PrimaryGrid.Rows.Add(newGridRow)
            recordCount = recordCount + 1
            ' Every 200 rows the grid is repainted and events are given 50 ms; for 450 units this
            ' happens after rows 200 and 400, and the last 50 rows wait for ResumeLayout.
            If recordCount = 200 Then
                SuperGridControl1.Refresh()
                Utilities.PauseForEvents(50)
                recordCount = 0
            End If
        Next
        ' Row heights are set from the preview images only after all rows exist, since
        ' AdjustRowHeight walks every row.
        Me.AdjustRowHeight()
        SuperGridControl1.ResumeLayout()
        Me.m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Rebuilds the collection from scratch, so row order in the grid becomes item order in the
    ''' collection and deleted rows simply disappear.
    ''' </summary>
    Private Sub GridToCollection()
        MyCurrencyCollection.Clear()
        Dim currencies As GridRow, oneCurrency As CurrencyUnit = Nothing
        For gridRowIndex As Integer = 0 To SuperGridControl1.PrimaryGrid.Rows.Count - 1
            currencies = CType(SuperGridControl1.PrimaryGrid.Rows(gridRowIndex), GridRow)
            ' The grid's blank insert row is skipped so it never becomes an empty currency unit.
            If Not currencies.IsInsertRow Then
                oneCurrency = New CurrencyUnit
                oneCurrency.ObverseImage.Image = currencies.Cells("ColumnObverseImageOriginal").CellStyles.Default.Image
                ' Display dimensions are recomputed after each image is assigned so they match the
                ' image taken from the grid.
                oneCurrency.ObverseImage.SetImageDisplayDimensions()
                oneCurrency.ReverseImage.Image = currencies.Cells("ColumnReverseImageOriginal").CellStyles.Default.Image
                oneCurrency.ReverseImage.SetImageDisplayDimensions()
                ' Cell values are converted with CDec and CBool, so the value column must hold
                ' something convertible to a decimal and the active column something convertible
                ' to a Boolean.
                oneCurrency.Value = CDec(currencies.Cells("ColumnValue").Value)
                oneCurrency.IsActive = CBool(currencies.Cells("ColumnActive").Value)
                MyCurrencyCollection.Add(oneCurrency)
            End If
        Next
    End Sub

#End Region

    Private Sub SuperGridControl1_BeginEdit(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridEditEventArgs) Handles SuperGridControl1.BeginEdit
        ' Only the value column is adjusted, and its editor is assumed to be a double-input
        ' control; another editor type would make the cast throw.
        If e.GridCell.GridColumn.Name = "ColumnValue" Then
            Dim doubleControl As DevComponents.DotNetBar.SuperGrid.GridDoubleInputEditControl = _
                CType(e.EditControl, DevComponents.DotNetBar.SuperGrid.GridDoubleInputEditControl)
            ' Arrow steps move the value by 0.01, and free text entry lets a value be typed
            ' directly.
            doubleControl.Increment = 0.01
            doubleControl.FreeTextEntryMode = True
            doubleControl.ContextMenuStrip = ContextMenuStrip1
            ' The same context menu is placed on every child control of the editor so a
            ' right-click anywhere inside it shows that menu.
            For icontrol As Integer = 0 To doubleControl.Controls.Count - 1
                doubleControl.Controls(icontrol).ContextMenuStrip = ContextMenuStrip1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking either preview column opens the picture editor for that side of the row,
    ''' then row heights are recomputed for the new preview and the collection is marked changed
    ''' even when the editor was cancelled.
    ''' </summary>
    Private Sub SuperGridControl1_CellDoubleClick(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridCellDoubleClickEventArgs) Handles SuperGridControl1.CellDoubleClick
        If e.GridCell.GridColumn.Name = "ColumnObverseImage" Then
            LoadPicture(e.GridCell.GridRow.Index, True)
            AdjustRowHeight()
            e.GridCell.EditorDirty = True
            e.GridCell.EditorDirty = False
            CollectionChanged(True)
        ElseIf e.GridCell.GridColumn.Name = "ColumnReverseImage" Then
            LoadPicture(e.GridCell.GridRow.Index, False)
            AdjustRowHeight()
            e.GridCell.EditorDirty = True
            e.GridCell.EditorDirty = False
            CollectionChanged(True)
        End If
    End Sub

    Private Sub SuperGridControl1_CellValueChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        ' Ignored while rows are being filled in code, so only user edits enable Save.
        If m_blockGridEvents Then Exit Sub
        CollectionChanged(True)
    End Sub

    Private Sub SuperGridControl1_RowAdded(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridRowAddedEventArgs) Handles SuperGridControl1.RowAdded
        Dim justAdded As GridRow = Nothing
        ' Assumes the added row is the last one in the primary grid and scrolls it into view.
        justAdded = CType(SuperGridControl1.PrimaryGrid.Rows(SuperGridControl1.PrimaryGrid.Rows.Count - 1), GridRow)
        justAdded.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Each row takes the taller of its two preview images plus 4 pixels, or 36 pixels when that
    ''' height does not exceed the grid's minimum row height; for previews 60 and 40 high with a
    ''' smaller minimum the row becomes 64.
    ''' </summary>
    Private Sub AdjustRowHeight()
        Dim imageCurrent As Image = Nothing
        Dim imageReverse As Image = Nothing
        Dim heightObverse As Integer
        Dim heightReverse As Integer
        Dim rowheight As Integer
        For Each row As GridRow In Me.SuperGridControl1.PrimaryGrid.Rows
            heightObverse = 0
            heightReverse = 0
            imageCurrent = CType(row.Cells("ColumnObverseImage").CellStyles.Default.Image, Image)
            imageReverse = CType(row.Cells("ColumnReverseImage").CellStyles.Default.Image, Image)
            ' A cell with no image counts as height 0, so a row with no pictures falls into the
            ' 36-pixel case.
            If imageCurrent IsNot Nothing Then
                heightObverse = imageCurrent.Height
            End If
            If imageReverse IsNot Nothing Then
                heightReverse = imageReverse.Height
            End If
            If heightObverse > heightReverse Then
                rowheight = heightObverse
            Else
                rowheight = heightReverse
            End If
            If rowheight > Me.SuperGridControl1.PrimaryGrid.MinRowHeight Then
                row.RowHeight = rowheight + 4
            Else
                row.RowHeight = 36
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes every selected row except the insert row, and marks a change only when at least one
    ''' row was actually removed.
    ''' </summary>
    Private Sub DeleteRow()
        Dim rows As SelectedElementCollection = Me.SuperGridControl1.PrimaryGrid.GetSelectedRows()
        If rows.Count = 0 Then Exit Sub
        Dim workRow As GridRow = Nothing
        Dim rowsWereDeleted As Boolean
        ' The selection is walked from the end so that, if removing a row also drops it from the
        ' selection list, the indices still to visit keep pointing at the same rows.
        For i As Integer = rows.Count - 1 To 0 Step -1
            workRow = CType(rows(i), GridRow)
            If Not workRow.IsInsertRow Then
                Me.SuperGridControl1.PrimaryGrid.Rows.Remove(workRow)
                rowsWereDeleted = True
            End If
        Next
        If rowsWereDeleted Then
            CollectionChanged(True)
        End If
    End Sub

    ''' <summary>
    ''' Edits the full original image, not the preview, and writes back both the new original and a
    ''' fresh preview for the chosen side.
    ''' </summary>
    Private Sub LoadPicture(ByVal rowIndex As Integer, ByVal isObverse As Boolean)
        Dim row As GridRow = CType(Me.SuperGridControl1.PrimaryGrid.Rows(rowIndex), GridRow)
        Dim imageTarget As GridCell = Nothing
        If isObverse Then
            imageTarget = row.Cells("ColumnObverseImageOriginal")
        Else
            imageTarget = row.Cells("ColumnReverseImageOriginal")
        End If
        Dim currentImage As Image = CType(imageTarget.CellStyles.Default.Image, Image)
        currentImage = EditPicture(currentImage)
        ' When the editor yields no image, for example when it was cancelled on a cell that had
        ' none, the resource image fills the cell, so after this step both image cells of that
        ' side always hold an image.
        If currentImage Is Nothing Then
            currentImage = My.Resources.Image
        End If
        If isObverse Then
            row.Cells("ColumnObverseImage").CellStyles.Default.Image = ImageUtilities.GetEditorPreviewImage(currentImage)
            row.Cells("ColumnObverseImageOriginal").CellStyles.Default.Image = currentImage
        Else
            row.Cells("ColumnReverseImage").CellStyles.Default.Image = ImageUtilities.GetEditorPreviewImage(currentImage)
            row.Cells("ColumnReverseImageOriginal").CellStyles.Default.Image = currentImage
        End If
    End Sub

    ''' <summary>
    ''' Hands the editor a clone so changes made inside it never touch the caller's image until OK;
    ''' Cancel returns the image passed in, OK with no image returns Nothing, and an
    ''' ArgumentException while reading the result also returns Nothing.
    ''' </summary>
    Public Function EditPicture(ByVal myImage As Image) As Image
        Dim pictureEditor As New DesignElements.FormPictureEditor
        Dim newPicture As Image = Nothing
        Using pictureEditor
            If myImage IsNot Nothing Then
                pictureEditor.ModifiedOriginalImage = ImageUtilities.GetClonedImage(myImage)
            End If
            If pictureEditor.ShowDialog(Me) = DialogResult.OK Then
                Try
                    If pictureEditor.HasImage Then
                        newPicture = pictureEditor.ModifiedOriginalImage()
                    End If
                Catch ex As ArgumentException
                    newPicture = Nothing
                End Try
            Else
                newPicture = myImage
            End If
        End Using
        Return newPicture
    End Function

#Region "Ribbon Bar Buttons"

    Private Sub RadButtonElementNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub

    Private Sub RadButtonElementOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadButtonElementOpen.Click
        Open()
    End Sub

    Private Sub RadButtonElementSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadButtonElementSave.Click
        Save()
    End Sub

    Private Sub RadButtonElementSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadButtonElementSaveAs.Click
        SaveAs()
    End Sub

    Private Sub RadButtonElementRemoveRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadButtonElementRemoveRow.Click
        DeleteRow()
    End Sub

#End Region

#Region "New - Open - Save - Save As"

    ''' <summary>
    ''' Clears the grid only after any pending changes are saved or discarded; it leaves
    ''' MyCurrencyCollection as it is until the next GridToCollection rebuilds it.
    ''' </summary>
    Private Sub NewCollection()
        If Not OkToClose() Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        SuperGridControl1.PrimaryGrid.Rows.Clear()
        FilePath = String.Empty
        Me.Text = "Currency Collection"
        Me.CollectionChanged(False)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True when there is nothing unsaved or the user chooses No; Yes returns whatever Save
    ''' returns, so a failed or cancelled save blocks the action, and Cancel returns False; any
    ''' other dialog result also returns True.
    ''' </summary>
    Private Function OkToClose() As Boolean
        If m_collectionChanged = False Then
            Return True
        End If
        Select Case Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
            Case DialogResult.Yes
                If Save() Then
                    Return True
                End If
                Return False
            Case DialogResult.No
                Return True
            Case DialogResult.Cancel
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' The file name is taken from the dialog and then loaded; the form's path, title and the
    ''' workspace's default folder and current file setting change only when OpenCollection
    ''' succeeds.
    ''' </summary>
    Private Sub Open()
        Dim fileName As String = String.Empty
        Using openDialog = New OpenFileDialog
            openDialog.ValidateNames = True
            openDialog.InitialDirectory = FileUtilities.AcquireCurrencyCollectionsFolder()
            openDialog.Filter = "Currency Collection (*.xml)|*.xml"
            If openDialog.ShowDialog() = DialogResult.OK Then
                fileName = openDialog.FileName
                If fileName Is Nothing Then Exit Sub
            Else
                Exit Sub
            End If
        End Using
        Utilities.PauseForEvents(100)
        Me.Cursor = Cursors.WaitCursor
        If OpenCollection(fileName) Then
            CollectionChanged(False)
            FilePath = fileName
            Me.Text = "Currency Collection: " & System.IO.Path.GetFileName(FilePath)
            FormWorkspace.AppSettings.MyDefaultFolders.Currency = System.IO.Path.GetDirectoryName(fileName)
            FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = fileName
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns False with a warning when the document cannot be read or is not marked as a currency
    ''' collection; other exceptions from reading are not caught here and pass to the caller.
    ''' </summary>
    Private Function OpenCollection(ByVal collectionPath As String) As Boolean
        Dim myDoc As New XmlDocument
        Try
            myDoc = XmlUtilities.GetNewXmlDocumentForRead(collectionPath)
            If myDoc Is Nothing Then
                FileCannotBeOpened()
                Return False
            End If
            Dim navigator As XPathNavigator = myDoc.CreateNavigator
            If Not XmlUtilities.DataFileTypeIsMatch(navigator, "CurrencyCollection") Then
                FileCannotBeOpened()
                Return False
            End If
            ' The collection is cleared only after the file type has been checked, so a rejected
            ' file leaves the current data in place.
            MyCurrencyCollection.Clear()
            navigator = myDoc.CreateNavigator()
            ' Reads the first CurrencyUnits element in the same namespace SaveCollection writes,
            ' and treats each of its child elements as one unit whose own child elements are given
            ' to ReadXml.
            Dim unitsIterator As XPathNodeIterator = navigator.SelectDescendants("CurrencyUnits", "http://www.zallalor.com", True)
            Dim unitIterator As XPathNodeIterator
            unitsIterator.MoveNext()
            unitIterator = unitsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If unitIterator.Count > 0 Then
                Dim oneCurrencyUnit As CurrencyUnit
                Dim currencyUnitsIterator As XPathNodeIterator
                Do While unitIterator.MoveNext()
                    oneCurrencyUnit = New CurrencyUnit
                    currencyUnitsIterator = unitIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    oneCurrencyUnit.ReadXml(currencyUnitsIterator)
                    MyCurrencyCollection.Add(oneCurrencyUnit)
                Loop
            End If
            ' When the file holds no units the collection is empty and CollectionToGrid returns
            ' without touching the grid.
            CollectionToGrid()
            Return True
        Finally
            myDoc = Nothing
        End Try
    End Function

    Private Sub FileCannotBeOpened()
        Utilities.ShowWarningMessage("The currency collection file cannot be opened. The file may be damaged or is not a currency collection file.")
    End Sub

    ''' <summary>
    ''' Without a path the whole job goes to SaveAs; with one, the grid must contain data, the
    ''' collection is rebuilt from the grid and written to the existing file; True only when the
    ''' file was written.
    ''' </summary>
    Private Function Save() As Boolean
        If FilePath = String.Empty Then
            If SaveAs() Then
                CollectionChanged(False)
                Return True
            End If
        Else
            If Not CheckForData() Then
                Return False
            End If
            GridToCollection()
            If SaveCollection(FilePath) Then
                CollectionChanged(False)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks for data and rebuilds the collection before the dialog opens, so the collection
    ''' reflects the grid even if the user then cancels; Cancel returns False with the path
    ''' unchanged.
    ''' </summary>
    Private Function SaveAs() As Boolean
        If Not CheckForData() Then
            Return False
        End If
        GridToCollection()
        Using saveDialog = New SaveFileDialog
            saveDialog.AddExtension = True
            saveDialog.ValidateNames = True
            saveDialog.OverwritePrompt = True
            saveDialog.DefaultExt = ".xml"
            saveDialog.FileName = "currency collection"
            saveDialog.Filter = "Currency Collection (*.xml)|*.xml"
            saveDialog.InitialDirectory = FileUtilities.AcquireCurrencyCollectionsFolder()
            If saveDialog.ShowDialog() = DialogResult.OK Then
                If saveDialog.FileName Is Nothing Then
                    Return False
                End If
                ' The path is stored before writing, so it keeps the chosen name even if
                ' SaveCollection then fails.
                FilePath = saveDialog.FileName
            Else
                Return False
            End If
        End Using
        Utilities.PauseForEvents(100)
        If SaveCollection(FilePath) Then
            Me.Text = "Currency Collection: " & System.IO.Path.GetFileName(FilePath)
            FormWorkspace.AppSettings.MyDefaultFolders.Currency = System.IO.Path.GetDirectoryName(FilePath)
            FormWorkspace.AppSettings.MyFilePaths.CurrentCurrencyCollectionFilePath = FilePath
            CollectionChanged(False)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes a CurrencyCollection root holding the application info and a CurrencyUnits element
    ''' with one entry per unit in the collection's current order, in the layout OpenCollection
    ''' reads back.
    ''' </summary>
    Private Function SaveCollection(ByVal collectionPath As String) As Boolean
        Dim myFileStream As FileStream = Nothing
        Dim saved As Boolean
        Try
            myFileStream = FileUtilities.OpenFileStreamWrite(collectionPath, False)
            ' A stream that cannot be opened returns False without a message here.
            If myFileStream Is Nothing Then Return False
            Using myWriter As XmlWriter = XmlUtilities.GetNewXmlWriter(myFileStream, System.Text.Encoding.Unicode)

                With myWriter
                    .WriteStartElement("CurrencyCollection", "http://www.zallalor.com") ' Start "CurrencyCollection".
                    'write element: Application
                    XmlUtilities.WriteApplicationInfo(myWriter, "CurrencyCollection")
                    .WriteStartElement("CurrencyUnits", "http://www.zallalor.com") ' Start "CurrencyUnits".
                    'write currency unit elements
                    For Each unit As CurrencyUnit In MyCurrencyCollection
                        unit.WriteXml(myWriter)
                    Next
                    .WriteEndElement() ' End "CurrencyUnits".
                    .WriteEndElement() ' End "CurrencyCollection".
                    .WriteEndDocument()
                    .Flush()
                End With
                ' Set only after the document has been ended and flushed, so any exception before
                ' this point returns False.
                saved = True
            End Using
        Catch ex As IOException
            Utilities.ShowWarningMessage("Currency units file could not be saved. Reason: " & ex.Message)
        Catch ex As UnauthorizedAccessException
            Utilities.ShowWarningMessage("Currency units file could not be saved. Reason: " & ex.Message)
        Finally
            ' The stream is disposed even when writing failed, and an I/O error while disposing is
            ' swallowed so it cannot replace the original result.
            Try
                If Not (myFileStream Is Nothing) Then
                    myFileStream.Dispose()
                End If
            Catch ex As IOException
                'ignore
            End Try
        End Try
        Return saved
    End Function

    ''' <summary>
    ''' A grid with no rows, or with rows where none has an image in the cells RowHasData checks,
    ''' shows the "nothing to save" message and returns False.
    ''' </summary>
    Private Function CheckForData() As Boolean
        If Me.SuperGridControl1.PrimaryGrid.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
        Dim anyRowHasData As Boolean
        For Each row As GridRow In Me.SuperGridControl1.PrimaryGrid.Rows
            If RowHasData(row) Then
                anyRowHasData = True
                Exit For
            End If
        Next
        If anyRowHasData Then
            Return True
        Else
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
    End Function

    ''' <summary>
    ''' A row counts as having data when either the cell at position 2 or the cell at position 3
    ''' holds an image; the value and active columns are not considered.
    ''' </summary>
    Private Function RowHasData(ByVal row As GridRow) As Boolean
        If (row.Cells(2).CellStyles.Default.Image IsNot Nothing) OrElse (row.Cells(3).CellStyles.Default.Image IsNot Nothing) Then
            Return True
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' The only place that sets the change flag, keeping it and the Save button's enabled state the
    ''' same.
    ''' </summary>
    Private Sub CollectionChanged(ByVal isChanged As Boolean)
        m_collectionChanged = isChanged
        RadButtonElementSave.IsEnabled = isChanged
    End Sub

End Class

End Namespace
