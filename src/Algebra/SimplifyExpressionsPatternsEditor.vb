' Provides a dialog for building, previewing and saving a list of expression patterns, each with
' an active flag and a pattern string. The constructor receives a pattern collection and file
' path, and Load copies the collection into the grid. From then on the grid holds the working
' data, and GridToCollection rebuilds the collection from it only when saving. A changed flag and
' a grid-event block flag are shared across methods: edits mark the document changed unless the
' block flag is on. Close, New and Open go through OkToClose, which offers to save first. Pattern
' text is typed or assembled with tag buttons, filtered keystroke by keystroke, and checked by
' IsValidPattern before it is added or previewed.
Imports System.ComponentModel
Imports System.IO
Imports DevComponents.DotNetBar.SuperGrid
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml
Imports System.Xml.XPath
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Namespace Algebra
Public Class SimplifyExpressionsPatternsEditor

    ''' <summary>
    ''' True once the grid differs from the last load or save. Always set through DocumentIsChanged
    ''' so the Save button stays in step with it.
    ''' </summary>
    Private m_documentIsChanged As Boolean
    ''' <summary>
    ''' Starts True so that cell changes raised while the form is built and the grid is first filled
    ''' do not mark the document changed. Load clears it once the initial fill is done.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' Declared WithEvents, and its setter attaches the shared context menu, so whichever text box
    ''' last got focus or began a grid edit receives the cut, copy, paste and undo commands.
    ''' </summary>
    Private WithEvents _currentTextBox As TextBox

    Public Property CurrentTextBox As TextBox
        Get
            Return _currentTextBox
        End Get
        Set(value As TextBox)
            _currentTextBox = value
            _currentTextBox.ContextMenuStrip = ContextMenuStrip1
        End Set
    End Property

    Public Property PatternsFilePath As String = String.Empty
    Public Property Patterns As New TCollection(Of PatternItem)
    ''' <summary>
    ''' RangeHigh through DotForMultiplication are never used by the editor itself. Preview copies
    ''' them onto the checker dialog so a pattern can be sampled under the caller's settings.
    ''' </summary>
    Public Property RangeHigh As Integer = 9
    Public Property RangeLow As Integer = 1
    Public Property DecimalPlaces As String = 0
    Public Property MaxDecimalPlaces As Integer = 3
    Public Property Exponents As String = 2
    Public Property VariableLetter As String = "y"
    Public Property DotForMultiplication As Boolean
    Public Property PreventConsecutiveSymbols As Boolean

    ''' <summary>
    ''' Callers pass the collection to edit and the file it came from. The grid is filled from the
    ''' collection later, in Load, not here.
    ''' </summary>
    Sub New(patterns As TCollection(Of PatternItem), patternsFilePath As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim messageFont = SystemFonts.MessageBoxFont
        ' Each font is built from the system message-box font's name and style at a fixed size, so
        ' the dialog follows the system typeface while keeping sizes the layout expects.
        Me.Font = New Drawing.Font(messageFont.Name, 9, messageFont.Style)

        Me.Patterns = patterns
        Me.PatternsFilePath = patternsFilePath


        SuperTooltip1.DefaultFont = New Drawing.Font(messageFont.Name, 9, messageFont.Style)
        RadRibbonBar1.Font = New Drawing.Font(messageFont.Name, 9, messageFont.Style)

        ' The ribbon is adjusted before the grid is prepared. Save starts disabled here and is
        ' switched only through DocumentIsChanged after that.
        PrepareRibbonBar()

        Me.BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter
        TextBoxPattern.Font = New Drawing.Font(messageFont.Name, 10.5, messageFont.Style)

        PrepareGrid(SuperGridControl1)

        Dim buttonFont As New Drawing.Font(messageFont.Name, 9.75, messageFont.Style)
        ButtonIntegerNumber.Font = buttonFont
        ButtonDecimalNumber.Font = buttonFont
        ButtonExponent.Font = buttonFont
        ButtonAddition.Font = buttonFont
        ButtonSubtraction.Font = buttonFont
        ButtonMultiplication.Font = buttonFont
        ButtonDivision.Font = buttonFont
        ButtonParenthesisLeft.Font = buttonFont
        ButtonParenthesisRight.Font = buttonFont
        ButtonBracketLeft.Font = buttonFont
        ButtonBracketRight.Font = buttonFont

        ' KeyPreview lets the form see key events before the focused control does.
        Me.KeyPreview = True

        ' The path is passed through VerifyFilePath before it picks the title. An empty result
        ' gives the default-patterns caption instead of a file name.
        Me.PatternsFilePath = SimplifyExpressionsUtilities.VerifyFilePath(Me.PatternsFilePath)
        If Me.PatternsFilePath <> String.Empty Then
            Me.Text = "Equation Patterns: " & System.IO.Path.GetFileName(Me.PatternsFilePath)
        Else
            Me.Text = "Equation Patterns: default patterns"
        End If

        ' Tab order is laid out across each row first, then down, rather than following the
        ' designer's order.
        Dim tabOrderMgr As New TabOrderManager(Me)
        tabOrderMgr.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)

    End Sub

    ''' <summary>
    ''' Restores the saved window bounds, fills the grid, then clears the changed flag and the event
    ''' block in that order. The initial fill therefore can never leave the document marked as
    ''' edited.
    ''' </summary>
    Private Sub PatternsEditor_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' A saved Left of zero is taken to mean no position has been stored, so the window opens
        ' 50 pixels right of and below the workspace. Height and width are always taken from the
        ' settings.
        If FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = 0 Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width

        CollectionToGrid()

        TextBoxPattern.Focus()

        DocumentIsChanged(False)

        m_blockGridEvents = False

    End Sub

    ''' <summary>
    ''' OkToClose may ask to save. Answering Cancel, or a failed save, keeps the form open.
    ''' </summary>
    Private Sub PatternsEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If OkToClose() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If

        ' Bounds are stored only in the Normal state, so maximized or minimized sizes never
        ' overwrite the remembered window rectangle.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top = Me.Top
        End If

    End Sub
    ''' <summary>
    ''' Adds one active row with the given template text. It is the same as AddToDataGridView.
    ''' </summary>
    Private Sub AddToDataGrid(value As String)
        Dim row As GridRow
        row = SuperGridControl1.PrimaryGrid.NewRow
        row.Cells("GridColumnActive").Value = True
        row.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(row)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from Patterns, one row per item in collection order, copying the Active
    ''' flag and the Value text.
    ''' </summary>
    Private Sub CollectionToGrid()

        Dim row As GridRow
        Dim item As PatternItem

        SuperGridControl1.PrimaryGrid.Rows.Clear()

        ' Cell values set during the fill must not mark the document changed. The flag is always
        ' left False on exit, whatever it was on entry.
        m_blockGridEvents = True

        For index = 0 To Patterns.Count - 1
            item = Patterns(index)
            row = SuperGridControl1.PrimaryGrid.NewRow
            row.Cells("GridColumnActive").Value = item.Active
            row.Cells("GridColumnTemplate").Value = item.Value
            SuperGridControl1.PrimaryGrid.Rows.Add(row)
        Next
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Builds a fresh collection from the grid and replaces Patterns with it, keeping row order.
    ''' Rows whose template is blank or only spaces are dropped, so a grid of three rows with one "
    ''' " row yields two items.
    ''' </summary>
    Private Sub GridToCollection()
        Dim row As GridRow
        Dim data As New TCollection(Of PatternItem)
        Dim patternItem As PatternItem
        For index = 0 To SuperGridControl1.PrimaryGrid.Rows.Count - 1
            row = SuperGridControl1.PrimaryGrid.Rows(index)
            ' Convert.ToString turns a Nothing cell value into an empty string, so an empty new
            ' row is skipped rather than throwing on Trim.
            If Convert.ToString(row.Cells("GridColumnTemplate").Value).Trim <> String.Empty Then
                patternItem = New PatternItem
                patternItem.Active = CBool(row.Cells("GridColumnActive").Value)
                patternItem.Value = CStr(row.Cells("GridColumnTemplate").Value)
                data.Add(patternItem)
            End If
        Next
        Patterns = data
    End Sub

    Private Sub PatternsEditor_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.Topic,
                                           "/Patterns_Editor.htm")
    End Sub

#Region "File Handling"
    ''' <summary>
    ''' Sets the changed flag and the Save button's enabled state together. Save is clickable
    ''' exactly when there is something to save.
    ''' </summary>
    Private Sub DocumentIsChanged(isChanged As Boolean)
        m_documentIsChanged = isChanged
        RadButtonElementSave.IsEnabled = isChanged
    End Sub

    ''' <summary>
    ''' Set some properties that can't be set in the design window.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrepareRibbonBar()

        ' Limits the ribbon to 80 pixels high and each group to 72. The zero width leaves width
        ' unconstrained.
        RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 80)
        Dim rgroup As RadRibbonBarGroup = Nothing

        For Each tab As RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    rgroup = DirectCast(item, RadRibbonBarGroup)
                    rgroup.MaxSize = New Size(0, 72)
                    rgroup.Padding = New Padding(4, 0, 4, 0)
                End If
            Next
        Next

        ' Save starts disabled because a freshly opened collection has no edits.
        RadButtonElementSave.IsEnabled = False

        RemoveRibbonGroupBorders()
        RemoveRibbonGroupCaptions()

        AddScreenTipsAndShortcuts()
    End Sub
    ''' <summary>
    ''' Cancelling every KeyTipShowing stops the ribbon's Alt-key tips from appearing.
    ''' </summary>
    Private Sub RadRibbonBar1_KeyTipShowing(sender As Object, e As CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing
        'Disable KeyTips
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Attaches screen tips to the five ribbon buttons. Only New, Open and Save also get keyboard
    ''' shortcuts, which match the captions shown.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()
        Dim screenTip As New RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "New (Ctrl+N)"
        screenTip.MainTextLabel.Text = "Create a new pattern collection."
        RadButtonElementNew.ScreenTip = screenTip
        RadButtonElementNew.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.N))

        screenTip = New RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Open (Ctrl+O)"
        screenTip.MainTextLabel.Text = "Open an existing pattern collection."
        RadButtonElementOpen.ScreenTip = screenTip
        RadButtonElementOpen.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.O))

        screenTip = New RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Save (Ctrl+S)"
        screenTip.MainTextLabel.Text = "Save the active pattern collection."
        RadButtonElementSave.ScreenTip = screenTip
        RadButtonElementSave.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.S))

        screenTip = New RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Save As"
        screenTip.MainTextLabel.Text = "Save the active pattern collection with a specified file name."
        RadButtonElementSaveAs.ScreenTip = screenTip

        screenTip = New RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Remove Row(s)"
        screenTip.MainTextLabel.Text = "Remove the selected row or rows."
        RadButtonElementRemoveRow.ScreenTip = screenTip

    End Sub
    ''' <summary>
    ''' Shows screen tips after a 400 ms hover and passes the form's font to PrepareRadScreenTip.
    ''' Items whose tip is not an Office 2007 screen tip are left alone.
    ''' </summary>
    Private Sub RadRibbonBar1_ScreenTipNeeded(sender As Object, e As ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded
        e.Delay = 400
        Dim screenTip = TryCast(e.Item.ScreenTip, RadOffice2007ScreenTipElement)
        If screenTip IsNot Nothing Then
            screenTip.PrepareRadScreenTip(Me.Font)
        End If
    End Sub

    ''' <summary>
    ''' Hides each group's bottom border by zeroing BottomWidth on the group's third child. The cast
    ''' assumes that child is a BorderPrimitive, so a different group layout would throw here.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()
        Dim rgroup As RadRibbonBarGroup

        For Each tab As RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    rgroup = DirectCast(item, RadRibbonBarGroup)
                    DirectCast(rgroup.GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Turns off the caption on each group's second child, a caption layout panel, while keeping
    ''' the panel itself visible so the group's items still show.
    ''' </summary>
    Private Sub RemoveRibbonGroupCaptions()
        Dim rgroup As RadRibbonBarGroup

        For Each tab As RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    rgroup = DirectCast(item, RadRibbonBarGroup)
                    DirectCast(rgroup.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel).ShowCaption = False
                    DirectCast(rgroup.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel).Visibility = ElementVisibility.Visible
                End If
            Next
        Next
    End Sub

#End Region
#Region "Ribbon Tab: Home Group: Edit Collection"
    Private Sub RadButtonElementNew_Click(sender As Object, e As EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub
    Private Sub RadButtonElementOpen_Click(sender As Object, e As EventArgs) Handles RadButtonElementOpen.Click
        OpenCollectionDialog()
    End Sub

    Private Sub RadButtonElementSave_Click(sender As Object, e As EventArgs) Handles RadButtonElementSave.Click
        SaveCollection()
    End Sub

    Private Sub RadButtonElementSaveAs_Click(sender As Object, e As EventArgs) Handles RadButtonElementSaveAs.Click
        SaveCollectionAs()
    End Sub
    Private Sub RadButtonElementRemoveRow_Click(sender As Object, e As EventArgs) Handles RadButtonElementRemoveRow.Click
        DeleteSelectedRows()
    End Sub
#End Region
    ''' <summary>
    ''' Asks to save pending edits, lets the user pick an XML file from the data directory, then
    ''' loads it with grid events blocked. The title, path and changed flag are updated only if
    ''' OpenCollection succeeds.
    ''' </summary>
    Private Sub OpenCollectionDialog()

        ' Returning here leaves the current collection and file untouched when the user cancels
        ' the save prompt.
        If Not OkToClose() Then Return

        Dim filePath As String = String.Empty

        Dim openFile As New OpenFileDialog
        Dim result As DialogResult

        openFile.ValidateNames = True
        openFile.InitialDirectory = FileUtilities.AcquireDataDirectory
        openFile.Filter = "Patterns Collection (*.xml)|*.xml"
        result = openFile.ShowDialog()
        ' The dialog is disposed on every path out of this block, whether the user picked a file
        ' or not.
        If result = Windows.Forms.DialogResult.OK Then
            filePath = openFile.FileName
            If filePath Is Nothing Then
                openFile.Dispose()
                Return
            End If
        Else
            openFile.Dispose()
            Return
        End If

        openFile.Dispose()

        PauseForEvents(100)

        Me.Cursor = Cursors.WaitCursor

        ' Blocking grid events keeps the reload from marking the document changed.
        ' CollectionToGrid also clears the flag, and it is cleared again below.
        m_blockGridEvents = True

        If OpenCollection(filePath) Then
            DocumentIsChanged(False)
            PatternsFilePath = filePath
            Me.Text = "Equation Patterns: " & System.IO.Path.GetFileName(PatternsFilePath)
        End If

        m_blockGridEvents = False

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Read a pattern file into the application
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenCollection(filePath As String) As Boolean
        ' Loads and checks the file before touching Patterns. A file that cannot be parsed, or
        ' that is not of type "EquationsIPatterns", leaves the collection unchanged unless the
        ' user accepts the defaults in FileCannotBeOpened.
        Dim xmlDoc As New XmlDocument
        xmlDoc = EquationsIUtilities.GetXmlDocument(filePath)
        If xmlDoc Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If
        Dim navigator As XPathNavigator = xmlDoc.CreateNavigator
        If Not DataFileTypeIsMatch(navigator, "EquationsIPatterns") Then
            FileCannotBeOpened()
            Return False
        End If
        'Fill the collection with the values
        Patterns.Clear()
        'Re-create the XPath Navigator
        navigator = xmlDoc.CreateNavigator()

        ' Finds the first Patterns element in the namespace the save routine writes, then walks
        ' its element children. Each child is read as one pattern.
        Dim patternsListInDocument As XPathNodeIterator = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)

        patternsListInDocument.MoveNext()
        patternsListInDocument = patternsListInDocument.Current.SelectChildren(XPathNodeType.Element)

        If patternsListInDocument.Count > 0 Then
            While patternsListInDocument.MoveNext
                Dim item As New PatternItem()
                ' Reading depends on attribute order: the first attribute is taken as the active
                ' flag and the next as the value, matching what the save routine writes. Children
                ' without attributes are skipped.
                If patternsListInDocument.Current.HasAttributes = True Then
                    patternsListInDocument.Current.MoveToFirstAttribute()
                    Dim active As Boolean
                    ' SaveCollection writes Booleans as "True" or "False", which TryParse reads
                    ' back. Any text that does not parse leaves Active at the PatternItem default.
                    If Boolean.TryParse(patternsListInDocument.Current.Value, active) Then
                        item.Active = active
                    End If

                    patternsListInDocument.Current.MoveToNextAttribute()
                    item.Value = patternsListInDocument.Current.Value
                    Patterns.Add(item)
                    ' Moving back to the element keeps the iterator's position valid for the next
                    ' MoveNext.
                    patternsListInDocument.Current.MoveToParent()
                End If
            End While
        End If

        CollectionToGrid()

        Return True

    End Function

    ''' <summary>
    ''' Offers the built-in default patterns when a file fails to load. Accepting replaces Patterns,
    ''' refills the grid and clears the path, so the next Save opens Save As.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim response = ShowWarningMessageYesNo("The equations patterns data file cannot be opened. It may be corrupt or is not an equations patterns file. " & Chr(13) & Chr(10) &
                                               "Do you want to load a default set of patterns?")
        If response = DialogResult.Yes Then

            Patterns = SimplifyExpressionsUtilities.GetDefaultPatterns()
            CollectionToGrid()

            Me.Text = "default patterns"
            PatternsFilePath = String.Empty
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the form may drop its current data: nothing changed, the user chose No, or
    ''' Yes led to a successful save. Cancel, or a save that fails or is cancelled, returns False.
    ''' </summary>
    Private Function OkToClose() As Boolean

        If m_documentIsChanged = False Then Return True

        Dim response As DialogResult = DialogResult.Cancel

        response = ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)

        Select Case response
            Case DialogResult.Yes
                If SaveCollection() Then
                    Return True
                Else
                    Return False
                End If
            Case DialogResult.No
                Return True
            Case DialogResult.Cancel
                Return False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Starts an empty collection by clearing the grid, the file path and the changed flag.
    ''' Patterns itself is only rebuilt from the grid on the next save.
    ''' </summary>
    Private Sub NewCollection()

        If Not OkToClose() Then Return

        Me.Cursor = Cursors.WaitCursor

        m_blockGridEvents = True

        'Clear existing data
        SuperGridControl1.PrimaryGrid.Rows.Clear()

        DocumentIsChanged(False)

        PatternsFilePath = String.Empty

        Me.Text = "Patterns"

        m_blockGridEvents = False

        Me.Cursor = Cursors.Default

    End Sub

#Region "Save Collection"

    ''' <summary>
    ''' Saves to the current file, or goes through Save As when no path is set. The changed flag is
    ''' cleared only when the write succeeds.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        ' An empty grid, or one with only blank templates, stops the save and reports it.
        ' OkToClose then keeps the form open.
        If Not CheckForData() Then Return False

        If PatternsFilePath = String.Empty Then
            If SaveCollectionAs() Then
                DocumentIsChanged(False)
                Return True
            End If
        Else
            If SaveCollection(PatternsFilePath) Then
                DocumentIsChanged(False)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Prompts for a file name (default "equations patterns.xml", with overwrite confirmation),
    ''' stores the chosen path, writes the file and shows its name in the title. It returns False if
    ''' the dialog is cancelled.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then Return False

        Dim saveFile As New SaveFileDialog
        Dim result As DialogResult

        saveFile.AddExtension = True
        saveFile.ValidateNames = True
        saveFile.OverwritePrompt = True
        saveFile.DefaultExt = ".xml"
        saveFile.FileName = "equations patterns"
        saveFile.Filter = "Patterns Collection (*.xml)|*.xml"
        saveFile.InitialDirectory = FileUtilities.AcquireDataDirectory()

        result = saveFile.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            If saveFile.FileName Is Nothing Then
                saveFile.Dispose()
                Return False
            Else
                PatternsFilePath = saveFile.FileName
            End If
        Else
            saveFile.Dispose()
            Return False
        End If

        saveFile.Dispose()

        PauseForEvents(100)

        If SaveCollection(PatternsFilePath) Then
            Me.Text = "Equation Patterns: " & System.IO.Path.GetFileName(PatternsFilePath)
            DocumentIsChanged(False)
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Writes the grid to filePath as UTF-16 XML: a PatternCollection root, the application info,
    ''' then a Patterns element with one pattern element per item. IO and access errors are reported
    ''' and give False; other exceptions propagate after cleanup.
    ''' </summary>
    Private Function SaveCollection(filePath As String) As Boolean


        Dim result As Boolean

        ' Ending any edit in progress commits the text still being typed into a cell. Otherwise
        ' GridToCollection would read the old value.
        If SuperGridControl1.ActiveCell IsNot Nothing Then SuperGridControl1.ActiveCell.EndEdit()
        GridToCollection()

        Dim fs As FileStream = Nothing
        Dim xmlWrtr As XmlWriter = Nothing

        Try
            ' A Nothing stream means the file could not be opened. Returning here still runs the
            ' Finally block.
            fs = OpenFileStreamWrite(filePath, False)
            If fs Is Nothing Then
                Return False
            End If

            SuperGridControl1.Update()

            xmlWrtr = New XmlTextWriter(fs, System.Text.Encoding.Unicode) With {.Formatting = Formatting.Indented, .Indentation = 4}
            With xmlWrtr
                .WriteStartDocument()
                .WriteComment(My.Resources.TextCompanyWebsite)
                .WriteComment(My.Resources.TextCompanyEmail)
                .WriteComment(My.Resources.MessageXMLWarning)
                .WriteStartElement("PatternCollection", "http://www.zallalor.com")
                ' The "EquationsIPatterns" type written here is the one OpenCollection checks with
                ' DataFileTypeIsMatch, so both must change together.
                WriteApplicationInfo(xmlWrtr, "EquationsIPatterns")
                .WriteStartElement("Patterns", "http://www.zallalor.com")
                For Each patt In Patterns
                    .WriteStartElement("pattern")
                    ' The Boolean is converted to "True" or "False". Its position as the first
                    ' attribute is what OpenCollection relies on.
                    .WriteAttributeString("active", patt.Active)
                    .WriteAttributeString("value", patt.Value)
                    .WriteEndElement()
                Next
                .WriteEndElement()
                .WriteEndElement() 'End PatternCollection
                .WriteEndDocument() 'Ends any unclosed tags; no need to write close tags for everything
                .Flush()
                .Close()
            End With
            result = True
        Catch ex As IOException
            ShowWarningMessage("Patterns file could not be saved. Reason: " & ex.Message)
        Catch ex As UnauthorizedAccessException
            ShowWarningMessage("Patterns file could not be saved. Reason: " & ex.Message)
        Finally
            ' The writer is disposed before the stream is closed, and both are cleaned up whether
            ' or not the write succeeded.
            If xmlWrtr IsNot Nothing Then
                xmlWrtr.Dispose()
                xmlWrtr = Nothing
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
                fs = Nothing
            End If
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Returns True only when at least one row has a non-blank template. This is the same test
    ''' GridToCollection uses to keep rows, so a save never writes an empty pattern list.
    ''' </summary>
    Private Function CheckForData() As Boolean

        If SuperGridControl1.PrimaryGrid.Rows.Count < 1 Then

            ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False

        Else

            'Check for the existence of at least one problem.
            Dim result As Boolean = False
            For Each Item In SuperGridControl1.PrimaryGrid.Rows
                Dim row As GridRow = DirectCast(Item, GridRow)
                If Convert.ToString(row.Cells("GridColumnTemplate").Value).Trim <> String.Empty Then
                    result = True
                    Exit For
                End If
            Next

            If result Then
                Return True
            Else
                ShowInfoMessage(My.Resources.MessageNoItemsToSave)
                Return False
            End If

        End If

    End Function
#End Region
    ''' <summary>
    ''' Sets the Currently used textbox to the textbox that last received the focus.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Also used for cut, copy, and paste functionality in the context menu</remarks>
    Private Sub TextBoxTemplate_GotFocus(sender As Object, e As EventArgs) Handles TextBoxPattern.GotFocus
        CurrentTextBox = TextBoxPattern
    End Sub
    ''' <summary>
    ''' Grid cells edited through a TextBox become the context menu's target while the edit is
    ''' active.
    ''' </summary>
    Private Sub SuperGridControl1_BeginEdit(sender As Object, e As GridEditEventArgs) Handles SuperGridControl1.BeginEdit
        If TypeOf e.EditControl Is System.Windows.Forms.TextBox Then
            CurrentTextBox = DirectCast(e.EditControl, TextBox)
        End If
    End Sub

    ''' <summary>
    ''' Clicking a cell in column index 1 previews that row's template text, so any stored pattern
    ''' can be checked without copying it into the text box.
    ''' </summary>
    Private Sub SuperGridControl1_CellClick(sender As Object, e As GridCellClickEventArgs) Handles SuperGridControl1.CellClick
        If e.GridCell.ColumnIndex = 1 Then
            Dim row As GridRow = DirectCast(SuperGridControl1.PrimaryGrid.Rows(e.GridCell.RowIndex), GridRow)
            Dim pattern As String = Convert.ToString(row.Cells("GridColumnTemplate").Value)
            Preview(pattern)
        End If
    End Sub

    ''' <summary>
    ''' Every user edit to a cell marks the document changed. During programmatic fills the block
    ''' flag suppresses this.
    ''' </summary>
    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        If m_blockGridEvents = True Then Return
        DocumentIsChanged(True)
    End Sub

    Private Sub SuperGridControl1_RowAdded(sender As Object, e As GridRowAddedEventArgs) Handles SuperGridControl1.RowAdded
    End Sub

    Private Sub SuperGridControl1_RowDeleted(sender As Object, e As GridRowDeletedEventArgs) Handles SuperGridControl1.RowDeleted
    End Sub



    ''' <summary>
    ''' After confirmation, removes every selected row and marks the document changed. Nothing
    ''' happens if no rows are selected.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Dim response As DialogResult = ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If response = DialogResult.Yes Then
            Dim selectedRows As SelectedElementCollection = SuperGridControl1.PrimaryGrid.GetSelectedRows
            If selectedRows.Count = 0 Then
                Exit Sub
            Else
                Dim row As GridRow = Nothing
                ' Walking from the last selected entry to the first keeps the remaining indices
                ' valid if removing a row also drops it from the selection.
                For index = selectedRows.Count - 1 To 0 Step -1
                    row = DirectCast(selectedRows(index), GridRow)
                    SuperGridControl1.PrimaryGrid.Rows.Remove(row)
                Next
                DocumentIsChanged(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters one keystroke in pattern text. Select Case on the constant True picks the first Case
    ''' whose condition is True, so any listed character passes. Allowed are control keys, the tags
    ''' v, n, d and e, the operators, the three kinds of brackets and space. Anything else, such as
    ''' '5' or 'x', is swallowed by setting Handled and reported with a warning.
    ''' </summary>
    Private Shared Sub CheckCharacter(e As KeyPressEventArgs)

        Const noNot As Boolean = True

        Select Case noNot
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case e.KeyChar = "v"
                e.Handled = False
            Case e.KeyChar = "n"
                e.Handled = False
            Case e.KeyChar = "d"
                e.Handled = False
            Case e.KeyChar = "e"
                e.Handled = False
            Case e.KeyChar = "-"
                e.Handled = False
            Case e.KeyChar = "+"
                e.Handled = False
            Case e.KeyChar = "*"
                e.Handled = False
            Case e.KeyChar = "/"
                e.Handled = False
            Case e.KeyChar = "("
                e.Handled = False
            Case e.KeyChar = ")"
                e.Handled = False
            Case e.KeyChar = "["
                e.Handled = False
            Case e.KeyChar = "]"
                e.Handled = False
            Case e.KeyChar = "{"
                e.Handled = False
            Case e.KeyChar = "}"
                e.Handled = False
            Case e.KeyChar = " "
                e.Handled = False
            Case Else
                e.Handled = True
                ShowWarningMessage(My.Resources.MessageInvalidCharacter)
        End Select

    End Sub

    ''' <summary>
    ''' Applies the same character filter as the pattern text box to a cell editor's key presses.
    ''' </summary>
    Private Sub CheckCell(sender As Object, e As KeyPressEventArgs)
        CheckCharacter(e)
    End Sub


    ''' <summary>
    ''' Only patterns that pass IsValidPattern are added. They are added as active rows, and the
    ''' text box keeps its content.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        If EquationDefinedVariableUtilities.IsValidPattern(TextBoxPattern.Text.Trim) Then
            AddToDataGridView(TextBoxPattern.Text.Trim)
            DocumentIsChanged(True)
        End If
    End Sub
    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        TextBoxPattern.Clear()
    End Sub

    Private Sub AddToDataGridView(value As String)
        Dim rowItem As GridRow
        rowItem = SuperGridControl1.PrimaryGrid.NewRow
        rowItem.Cells("GridColumnActive").Value = True
        rowItem.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(rowItem)
    End Sub

    Private Sub TextBoxPattern_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxPattern.KeyPress
        CheckCharacter(e)
    End Sub

    ''' <summary>
    ''' Enter adds the pattern exactly as the Add button does.
    ''' </summary>
    Private Sub TextBoxPattern_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxPattern.KeyDown
        If e.KeyCode = Keys.Enter Then
            If EquationDefinedVariableUtilities.IsValidPattern(TextBoxPattern.Text.Trim) Then
                AddToDataGridView(TextBoxPattern.Text.Trim)
                DocumentIsChanged(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the active flag on every row to the checkbox state. Any CellValueChanged these
    ''' assignments raise marks the document changed, since events are not blocked here.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim state As Boolean = CheckBoxSelect.Checked
        For Each item In SuperGridControl1.PrimaryGrid.Rows
            Dim row As GridRow = DirectCast(item, GridRow)
            row.Cells("GridColumnActive").Value = state
        Next
    End Sub

    ''' <summary>
    ''' Replaces the current selection with the tag plus a trailing space. Reassigning
    ''' SelectionStart to itself collapses the selection to the caret, just after the inserted text.
    ''' </summary>
    Private Sub InsertFormulaTag(tag As String)
        TextBoxPattern.SelectedText = tag & " "
        'disable selection:
        TextBoxPattern.SelectionStart = TextBoxPattern.SelectionStart
        TextBoxPattern.Focus()
    End Sub

    Private Sub ButtonVariable_Click(sender As Object, e As EventArgs) Handles ButtonVariable.Click
        InsertFormulaTag("v")
    End Sub

    Private Sub ButtonIntegerNumber_Click(sender As Object, e As EventArgs) Handles ButtonIntegerNumber.Click
        InsertFormulaTag("n")
    End Sub
    Private Sub ButtonDecimalNumber_Click(sender As Object, e As EventArgs) Handles ButtonDecimalNumber.Click
        InsertFormulaTag("d")
    End Sub

    Private Sub ButtonExponent_Click(sender As Object, e As EventArgs) Handles ButtonExponent.Click
        InsertFormulaTag("e")
    End Sub
    Private Sub ButtonAddition_Click(sender As Object, e As EventArgs) Handles ButtonAddition.Click
        InsertFormulaTag("+")
    End Sub
    Private Sub ButtonSubtraction_Click(sender As Object, e As EventArgs) Handles ButtonSubtraction.Click
        InsertFormulaTag("-")
    End Sub
    Private Sub ButtonMultiplication_Click(sender As Object, e As EventArgs) Handles ButtonMultiplication.Click
        InsertFormulaTag("*")
    End Sub
    Private Sub ButtonDivision_Click(sender As Object, e As EventArgs) Handles ButtonDivision.Click
        InsertFormulaTag("/")
    End Sub
    Private Sub ButtonParenthesisLeft_Click(sender As Object, e As EventArgs) Handles ButtonParenthesisLeft.Click
        InsertFormulaTag("(")
    End Sub
    Private Sub ButtonParenthesisRight_Click(sender As Object, e As EventArgs) Handles ButtonParenthesisRight.Click
        InsertFormulaTag(")")
    End Sub
    Private Sub ButtonBracketLeft_Click(sender As Object, e As EventArgs) Handles ButtonBracketLeft.Click
        InsertFormulaTag("[")
    End Sub
    Private Sub ButtonBracketRight_Click(sender As Object, e As EventArgs) Handles ButtonBracketRight.Click
        InsertFormulaTag("]")
    End Sub

    ''' <summary>
    ''' Inserts a fraction skeleton in one step. Its braces and slash are also characters the key
    ''' filter accepts.
    ''' </summary>
    Private Sub ButtonFractionalDivision_Click(sender As Object, e As EventArgs) Handles ButtonFractionalDivision.Click
        InsertFormulaTag("{ }/{ }")
    End Sub
    Private Sub ButtonPreview_Click(sender As Object, e As EventArgs) Handles ButtonPreview.Click
        Preview(TextBoxPattern.Text.Trim)
    End Sub
    ''' <summary>
    ''' Opens the checker dialog for a non-blank, valid pattern, configured with this form's range,
    ''' decimal, exponent, variable and symbol settings. Blank text shows a message instead, and an
    ''' invalid pattern does nothing here.
    ''' </summary>
    Private Sub Preview(pattern As String)

        If pattern.Trim = String.Empty Then
            ShowInfoMessage(Me, "There is no pattern text to check.")
            Exit Sub
        End If

        If EquationDefinedVariableUtilities.IsValidPattern(pattern) Then
            Using Checker = New SimplifyExpressionsTemplateChecker()
                Checker.TemplateText = pattern
                Checker.RangeHigh = RangeHigh
                Checker.RangeLow = RangeLow
                Checker.DecimalPlaces = DecimalPlaces
                Checker.MaxDecimalPlaces = MaxDecimalPlaces
                Checker.Exponents = Exponents
                Checker.VariableLetter = VariableLetter
                Checker.PreventConsecutiveSymbols = PreventConsecutiveSymbols
                Checker.DotForMultiplication = DotForMultiplication
                Checker.ShowDialog()
            End Using

        End If

    End Sub
#Region "Handle Cut, Copy, Paste for TextboBoxes"
    ''' <summary>
    ''' Handles cut, copy, paste for textboxes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Cut and Copy need a selection, Paste needs clipboard text and Undo needs undo history. A
        ' disposed text box, such as a finished grid editor, leaves the items as they were.
        If CurrentTextBox IsNot Nothing Then
            If CurrentTextBox.IsDisposed = False Then
                If CurrentTextBox.SelectionLength = 0 Then
                    CutToolStripMenuItem.Enabled = False
                    CopyToolStripMenuItem.Enabled = False
                Else
                    CutToolStripMenuItem.Enabled = True
                    CopyToolStripMenuItem.Enabled = True
                End If

                If ClipboardWrapper.ContainsAnyText Then
                    PasteToolStripMenuItem.Enabled = True
                Else
                    PasteToolStripMenuItem.Enabled = False
                End If

                If CurrentTextBox.CanUndo Then
                    UndoToolStripMenuItem.Enabled = True
                Else
                    UndoToolStripMenuItem.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        If CurrentTextBox.CanUndo Then
            CurrentTextBox.Undo()
        End If
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        CurrentTextBox.Cut()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        CurrentTextBox.Copy()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        PasteTextUnformatted()
    End Sub
    ''' <summary>
    ''' Pastes clipboard content as plain text into the current text box's selection. RTF is turned
    ''' into text by loading it into a temporary RichTextBox. If that RTF is rejected with an
    ''' ArgumentException, the clipboard's plain text is used instead.
    ''' </summary>
    Private Sub PasteTextUnformatted()
        If CurrentTextBox IsNot Nothing Then
            If ClipboardWrapper.ContainsAnyText Then
                Dim value As String = String.Empty
                Select Case True
                    Case ClipboardWrapper.ContainsRtf
                        Using rtb = New RichTextBox()
                            Try
                                rtb.Rtf = ClipboardWrapper.GetRtf
                                value = rtb.Text
                                CurrentTextBox.SelectedText = value
                            Catch argEx As ArgumentException
                                value = ClipboardWrapper.GetAnyText
                                CurrentTextBox.SelectedText = value
                            End Try
                        End Using
                    Case Else
                        value = ClipboardWrapper.GetAnyText
                        CurrentTextBox.SelectedText = value
                End Select
            End If
        End If
    End Sub

#End Region
End Class
End Namespace
