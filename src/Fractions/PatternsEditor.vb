' Provides a form for editing a list of fraction multiple-operation patterns. Each pattern is a
' string of tokens such as f1, f2, n, operators and parentheses, plus an active flag. Patterns
' arrive through the constructor and are copied into the grid on load. They are read back from the
' grid into the Patterns property when the form closes with an OK result or when a file is saved.
' Files are XML documents written and parsed here, and a dirty flag controls the Save button and
' triggers the save prompt before New, Open and closing. A shared context menu follows whichever
' text box last took focus or began a grid edit, and a preview dialog checks a pattern against the
' fraction settings and number range the form holds.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports DevComponents.DotNetBar.SuperGrid
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Fractions
Public Class PatternsEditor

    ' Patterns are referred to as Templates in this form
    Private m_documentIsChanged As Boolean
    ''' <summary>
    ''' Starts True so cell changes made while the form is built and first filled are not counted as
    ''' edits; the Load handler clears it once the grid holds the starting patterns, and bulk grid
    ''' rewrites set it again around their work.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' The text box that the context menu's Undo, Cut, Copy and Paste act on: the pattern box when
    ''' it gets focus, or a grid cell's text editor when editing begins.
    ''' </summary>
    Private WithEvents _currentTextBox As TextBox
    Public Property CurrentTextBox As TextBox
        Get
            Return _currentTextBox
        End Get
        Set(value As TextBox)
            _currentTextBox = value
            ' Attaching the one shared menu to each new target gives the pattern box and the
            ' grid's text editors the same menu, and every menu command reads this property to
            ' find its target.
            _currentTextBox.ContextMenuStrip = ContextMenuStrip1
        End Set
    End Property
    ''' <summary>
    ''' The collection the caller passes in and later reads back; GridToCollection replaces the
    ''' reference rather than editing it, while OpenCollection clears and refills whatever it
    ''' currently holds.
    ''' </summary>
    Private _patterns As New TCollection(Of PatternItem)
    Public Property Patterns() As TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
        Set(ByVal value As TCollection(Of PatternItem))
            _patterns = value
        End Set
    End Property
    Private _patternsFilePath As String = String.Empty
    ''' <summary>
    ''' Empty means no file backs the list, which sends Save through Save As and makes the
    ''' constructor title the form as using default patterns.
    ''' </summary>
    Public Property PatternsFilePath() As String
        Get
            Return _patternsFilePath
        End Get
        Set(ByVal value As String)
            _patternsFilePath = value
        End Set
    End Property
    ''' <summary>
    ''' This and FractionProperties2 are only handed to the preview dialog along with the number
    ''' range; the editor itself never reads their contents.
    ''' </summary>
    Private _fractionProperties1 As New MultipleOpsFraction
    Public Property FractionProperties1() As MultipleOpsFraction
        Get
            Return _fractionProperties1
        End Get
        Set(value As MultipleOpsFraction)
            _fractionProperties1 = value
        End Set
    End Property
    Private _fractionProperties2 As New MultipleOpsFraction
    Public Property FractionProperties2() As MultipleOpsFraction
        Get
            Return _fractionProperties2
        End Get
        Set(value As MultipleOpsFraction)
            _fractionProperties2 = value
        End Set
    End Property
    ''' <summary>
    ''' Upper and lower bounds, defaulting to 9 and 1, are forwarded unchanged to the preview
    ''' dialog.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    ''' <summary>
    ''' Fonts take the family and style of the system message-box font at fixed point sizes so the
    ''' form matches the theme. The file path passes through VerifyFilePath before the title is
    ''' chosen, so a path that comes back empty makes the title report default patterns.
    ''' </summary>
    Public Sub New(ByVal patterns As TCollection(Of PatternItem), ByVal patternsFilePath As String)
        InitializeComponent()
        ' Set the form fonts for themes
        Dim messageFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(messageFont.Name, 9, messageFont.Style)
        SuperTooltip1.DefaultFont = New Font(messageFont.Name, 9, messageFont.Style)
        ' Set the patterns list and the pattern file path
        Me.Patterns = patterns
        Me.PatternsFilePath = patternsFilePath
        ' Set the form fonts for themes
        RadRibbonBar1.Font = New Font(messageFont.Name, 9, messageFont.Style)
        PrepareRibbonBar()
        Me.BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter
        TextBoxPattern.Font = New Font(messageFont.Name, 10.5!, messageFont.Style)
        ' Set the grid view for themes
        Utilities.PrepareGrid(SuperGridControl1)
        Dim buttonsFont As New Font(messageFont.Name, 9.75!, messageFont.Style)
        ButtonFraction1.Font = buttonsFont
        ButtonIntegerNumber.Font = buttonsFont
        ButtonFraction2.Font = buttonsFont
        ButtonAddition.Font = buttonsFont
        ButtonSubtraction.Font = buttonsFont
        ButtonMultiplication.Font = buttonsFont
        ButtonDivision.Font = buttonsFont
        ButtonParenthesisLeft.Font = buttonsFont
        ButtonParenthesisRight.Font = buttonsFont
        KeyPreview = True
        Me.PatternsFilePath = MultipleOperationsUtilities.VerifyFilePath(Me.PatternsFilePath)
        If Me.PatternsFilePath <> String.Empty Then
            Me.Text = "Fraction Multiple Operation Patterns: " & System.IO.Path.GetFileName(Me.PatternsFilePath)
        Else
            Me.Text = "Fraction Multiple Operation Patterns: default patterns"
        End If
        ' Tab order is rebuilt by the manager using its across-first scheme instead of the
        ' designer's order.
        Dim tabs As New TabOrderManager(Me)
        tabs.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
    End Sub
    Private Sub PatternsEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A stored Left of zero is treated as no saved position, so the form opens 50 pixels right
        ' of and below the workspace window; the size is taken from settings in both cases.
        If FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = 0 Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width
        ' The grid is filled before the flag is cleared and events unblocked, so loading the
        ' starting patterns does not count as an edit.
        CollectionToGrid()
        DocumentIsChanged(False)
        m_blockGridEvents = False
    End Sub
    Private Sub PatternsEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' OkToClose may prompt and save; a Cancel answer or a failed save keeps the form open.
        If OkToClose() = True Then
            e.Cancel = False
            ' Only an OK result copies the grid back into Patterns, so after any other close the
            ' caller sees the list as it was when last loaded or saved.
            If Me.DialogResult = DialogResult.OK Then GridToCollection()
        Else
            e.Cancel = True
        End If
        ' Bounds are stored only from the Normal state so a maximized or minimized size never
        ' becomes the saved one; they are recorded even when closing was cancelled.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top = Me.Top
        End If
    End Sub
    ''' <summary>
    ''' Adds an active row without touching the dirty flag; AddToDataGridView does the same but also
    ''' marks the document changed.
    ''' </summary>
    Private Sub AddToDataGrid(ByVal value As String)
        Dim newRow As GridRow = SuperGridControl1.PrimaryGrid.NewRow
        newRow.Cells("GridColumnActive").Value = True
        newRow.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(newRow)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from Patterns in collection order. Events are unblocked on exit whatever
    ''' the caller set before, so callers that block events themselves reset the flag again
    ''' afterwards.
    ''' </summary>
    Private Sub CollectionToGrid()
        SuperGridControl1.PrimaryGrid.Rows.Clear()
        m_blockGridEvents = True
        For i As Integer = 0 To Patterns.Count - 1
            Dim p As PatternItem = Patterns(i)
            Dim newRow As GridRow = SuperGridControl1.PrimaryGrid.NewRow
            newRow.Cells("GridColumnActive").Value = p.Active
            newRow.Cells("GridColumnTemplate").Value = p.Value
            SuperGridControl1.PrimaryGrid.Rows.Add(newRow)
        Next
        m_blockGridEvents = False
    End Sub
    ''' <summary>
    ''' Rows whose template text is blank or only spaces are dropped; Convert.ToString turns an
    ''' empty cell into an empty string, so null cells are dropped too. Kept text is stored
    ''' untrimmed and the Active cell goes through CBool. For example, rows "f1 + f2", "   " and "n
    ''' * f1" give a two-item collection.
    ''' </summary>
    Private Sub GridToCollection()
        Dim myCollection As New TCollection(Of PatternItem)
        For i As Integer = 0 To SuperGridControl1.PrimaryGrid.Rows.Count - 1
            Dim r As GridRow = CType(SuperGridControl1.PrimaryGrid.Rows(i), GridRow)
            If Convert.ToString(r.Cells("GridColumnTemplate").Value).Trim <> String.Empty Then
                Dim p As New PatternItem
                p.Active = CBool(r.Cells("GridColumnActive").Value)
                p.Value = CStr(r.Cells("GridColumnTemplate").Value)
                myCollection.Add(p)
            End If
        Next
        ' Replaces the reference, so anything still holding the previous collection keeps the old
        ' items.
        Patterns = myCollection
    End Sub
    Private Sub PatternsEditor_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.HelpButtonClicked
        ' Opens a topic inside the help file found under the application's startup folder.
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.Topic, "/Patterns_Editor.htm")
    End Sub

#Region "Document Changes"
    ''' <summary>
    ''' Keeps the dirty flag and the Save button's enabled state together; edits, successful saves,
    ''' loads and New all go through here.
    ''' </summary>
    Private Sub DocumentIsChanged(ByVal isChanged As Boolean)
        m_documentIsChanged = isChanged
        RadButtonElementSave.IsEnabled = isChanged
    End Sub
#End Region

#Region "RibbonBar Setup"
    ' Prepare RibbonBar appearance
    Private Sub PrepareRibbonBar()
        ' Caps the ribbon height at 80 pixels and each group at 72, with small side padding on
        ' every group.
        RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 80)
        Dim radRibbonBarGroup As Telerik.WinControls.UI.RadRibbonBarGroup = Nothing
        For Each tab As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As Telerik.WinControls.RadItem In tab.Items
                If TypeOf item Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    radRibbonBarGroup = CType(item, Telerik.WinControls.UI.RadRibbonBarGroup)
                    radRibbonBarGroup.MaxSize = New Size(0, 72)
                    radRibbonBarGroup.Padding = New Padding(4, 0, 4, 0)
                End If
            Next
        Next
        ' Save starts disabled because nothing has changed yet; DocumentIsChanged enables it
        ' later.
        RadButtonElementSave.IsEnabled = False
        RemoveRibbonGroupBorders()
        RemoveRibbonGroupCaptions()
        AddScreenTipsAndShortcuts()
    End Sub
    Private Sub RadRibbonBar1_KeyTipShowing(sender As Object, e As CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing
        ' Cancelling stops the ribbon's key tips from appearing.
        e.Cancel = True
    End Sub
    ' Add screentips to RibbonBarButtonElements
    Private Sub AddScreenTipsAndShortcuts()
        ' Each button gets its own tip element. New, Open and Save also get Ctrl key shortcuts,
        ' while Save As and Remove Row have tips only.
        Dim screenTipElement As New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "New (Ctrl+N)"
        screenTipElement.MainTextLabel.Text = "Create a new problem template collection."
        RadButtonElementNew.ScreenTip = screenTipElement
        RadButtonElementNew.Shortcuts.Add(New Telerik.WinControls.RadShortcut(Keys.Control, Keys.N))
        screenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Open (Ctrl+O)"
        screenTipElement.MainTextLabel.Text = "Open an existing problem template collection."
        RadButtonElementOpen.ScreenTip = screenTipElement
        RadButtonElementOpen.Shortcuts.Add(New Telerik.WinControls.RadShortcut(Keys.Control, Keys.O))
        screenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Save (Ctrl+S)"
        screenTipElement.MainTextLabel.Text = "Save the active problem template collection."
        RadButtonElementSave.ScreenTip = screenTipElement
        RadButtonElementSave.Shortcuts.Add(New Telerik.WinControls.RadShortcut(Keys.Control, Keys.S))
        screenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Save As"
        screenTipElement.MainTextLabel.Text = "Save the active problem collection with a specified file name."
        RadButtonElementSaveAs.ScreenTip = screenTipElement
        screenTipElement = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTipElement.CaptionLabel.Text = "Remove Row(s)"
        screenTipElement.MainTextLabel.Text = "Remove the selected row or rows."
        RadButtonElementRemoveRow.ScreenTip = screenTipElement
    End Sub
    Private Sub RadRibbonBar1_ScreenTipNeeded(sender As Object, e As Telerik.WinControls.ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded
        ' Tips appear after a 400 ms delay and are formatted with the form font set in the
        ' constructor; items whose tip is some other element type are left alone.
        e.Delay = 400
        Dim screenTip As Telerik.WinControls.UI.RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, Telerik.WinControls.UI.RadOffice2007ScreenTipElement)
        If screenTip IsNot Nothing Then
            screenTip.PrepareRadScreenTip(Me.Font)
        End If
    End Sub

    ''' <summary>
    ''' Relies on each group's child at index 2 being its border primitive; zeroing only the bottom
    ''' width hides the line under each group.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()
        For Each tab As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As Telerik.WinControls.RadItem In tab.Items
                If TypeOf item Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    Dim radRibbonBarGroup As Telerik.WinControls.UI.RadRibbonBarGroup = CType(item, Telerik.WinControls.UI.RadRibbonBarGroup)
                    CType(radRibbonBarGroup.GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0
                End If
            Next
        Next
    End Sub
    Private Sub RemoveRibbonGroupCaptions()
        For Each tab As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs
            For Each item As Telerik.WinControls.RadItem In tab.Items
                If TypeOf item Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    Dim radRibbonBarGroup As Telerik.WinControls.UI.RadRibbonBarGroup = CType(item, Telerik.WinControls.UI.RadRibbonBarGroup)
                    ' Child index 1 is taken to be the caption layout panel; the caption is hidden
                    ' while the panel itself stays visible, so the group's contents still lay out.
                    CType(radRibbonBarGroup.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel).ShowCaption = False
                    CType(radRibbonBarGroup.GetChildAt(1), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
                End If
            Next
        Next
    End Sub
#End Region

#Region "New Button"
    Private Sub RadButtonElementNew_Click(sender As Object, e As EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub
#End Region

#Region "OpenButton"
    Private Sub RadButtonElementOpen_Click(sender As Object, e As EventArgs) Handles RadButtonElementOpen.Click
        OpenCollectionDialog()
    End Sub
#End Region

#Region "SaveButton"
    Private Sub RadButtonElementSave_Click(sender As Object, e As EventArgs) Handles RadButtonElementSave.Click
        SaveCollection()
    End Sub
#End Region

#Region "SaveAsButton"
    Private Sub RadButtonElementSaveAs_Click(sender As Object, e As EventArgs) Handles RadButtonElementSaveAs.Click
        SaveCollectionAs()
    End Sub
#End Region

#Region "RemoveRowButton"
    Private Sub RadButtonElementRemoveRow_Click(sender As Object, e As EventArgs) Handles RadButtonElementRemoveRow.Click
        DeleteSelectedRows()
    End Sub
#End Region

#Region "PreviewButton"
    Private Sub ButtonPreview_Click(sender As Object, e As EventArgs) Handles ButtonPreview.Click
        ' The text is trimmed before preview; Preview rejects blank text with a message.
        Preview(TextBoxPattern.Text.Trim)
    End Sub
#End Region

#Region "ClearButton"
    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        TextBoxPattern.Clear()
    End Sub
#End Region

#Region "AddButton"
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        ' Only text that passes the pattern check is added, trimmed, as an active row that marks
        ' the document changed; invalid text leaves the grid unchanged.
        If FractionUtilities.IsValidPattern(TextBoxPattern.Text.Trim) = True Then
            AddToDataGridView(TextBoxPattern.Text.Trim)
        End If
    End Sub
#End Region

#Region "Open Collection Dialog"
    Private Sub OpenCollectionDialog()
        ' Unsaved edits are offered for saving first, and a Cancel there aborts the open.
        If Not OkToClose() Then Return
        Dim templateDataFile As String = String.Empty
        Dim fileDialog As New OpenFileDialog
        fileDialog.ValidateNames = True
        fileDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        fileDialog.Filter = "Patterns Collection (*.xml)|*.xml"
        If fileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            templateDataFile = fileDialog.FileName
            If templateDataFile Is Nothing Then Return
        Else
            fileDialog.Dispose()
            Return
        End If
        fileDialog.Dispose()
        Utilities.PauseForEvents(100) ' Just making sure Telerik has time to make their big splash!
        Me.Cursor = Cursors.WaitCursor
        ' Grid events stay blocked while the file's rows are loaded so they do not mark the
        ' document changed.
        m_blockGridEvents = True
        ' Path, title and clean state change only when loading succeeds; on failure
        ' FileCannotBeOpened may already have put default patterns in the grid.
        If OpenCollection(templateDataFile) = True Then
            DocumentIsChanged(False)
            PatternsFilePath = templateDataFile
            Me.Text = "Fraction Multiple Operation Patterns: " & System.IO.Path.GetFileName(PatternsFilePath)
        End If
        ' CollectionToGrid has already unblocked events when it ran; this also covers the path
        ' where the user declined the defaults and no rebuild happened.
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Open Collection File"
    ''' <summary>
    ''' Returns False and offers defaults when the file cannot be read as XML or is not tagged with
    ''' the expected data-file type. Otherwise Patterns is emptied and refilled from the element
    ''' children of the first Patterns element in the document's namespace, and the grid is rebuilt
    ''' from it.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean
        '  This is where you would modify to check for and convert
        '  older data formats to the current version.
        Dim doc As New Xml.XmlDocument
        doc = MultipleOperationsUtilities.GetXmlDocument(filePath)
        If doc Is Nothing Then
            FileCannotBeOpened()
            Return False
        Else
            Dim nav As Xml.XPath.XPathNavigator = doc.CreateNavigator
            If Not XmlUtilities.DataFileTypeIsMatch(nav, "FractionsMultipleOpsPatterns") Then
                FileCannotBeOpened()
                Return False
            Else
                Patterns.Clear()
                nav = doc.CreateNavigator
                ' Only the first matching Patterns element is used; its element children are the
                ' pattern entries.
                Dim it As Xml.XPath.XPathNodeIterator = nav.SelectDescendants("Patterns", "http://www.zallalor.com", True)
                it.MoveNext()
                it = it.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                If it.Count > 0 Then
                    Do While it.MoveNext
                        Dim ptrn As New PatternItem
                        ' Attributes are read by position, not by name: the first sets Active and
                        ' the second sets Value, matching the order SaveCollection writes them. An
                        ' element with no attributes is skipped.
                        If it.Current.HasAttributes = True Then
                            it.Current.MoveToFirstAttribute()
                            Dim result As Boolean
                            ' A first attribute that does not parse as a Boolean leaves Active as
                            ' the new PatternItem had it; TryParse accepts the True and False text
                            ' that CStr writes, in any letter case.
                            If Boolean.TryParse(it.Current.Value, result) = True Then
                                ptrn.Active = result
                            End If
                            it.Current.MoveToNextAttribute()
                            ptrn.Value = it.Current.Value
                            Patterns.Add(ptrn)
                            ' Moving back to the element lets the iterator's next MoveNext step on
                            ' to the following sibling.
                            it.Current.MoveToParent()
                        End If
                    Loop
                End If
                CollectionToGrid()
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' On Yes the default patterns replace the backing field directly and fill the grid; the file
    ''' path, title and dirty flag are left as they were.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim result As DialogResult = Utilities.ShowWarningMessageYesNo("The fractions multiple operations patterns data file cannot be opened. It may be corrupt or is not an fractions multiple operations patterns file. " & vbNewLine &
                                                                         "Do you want to load a default set of patterns?")
        If result = Windows.Forms.DialogResult.Yes Then
            _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
            CollectionToGrid()
        End If
    End Sub
#End Region

#Region "OK To Close?"
    ''' <summary>
    ''' True means the caller may discard the current list: nothing is unsaved, the user chose No,
    ''' or the save chosen with Yes succeeded. Cancel or a failed save gives False, and any other
    ''' dialog result falls through to True.
    ''' </summary>
    Private Function OkToClose() As Boolean
        If Not m_documentIsChanged Then Return True
        Select Case Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
            Case Windows.Forms.DialogResult.Yes
                If SaveCollection() Then
                    Return True
                Else
                    Return False
                End If
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
        End Select
        Return True
    End Function
#End Region

#Region "New Collection"
    ''' <summary>
    ''' Only the grid is cleared; Patterns keeps its items until GridToCollection next runs. With
    ''' the path emptied, the next Save goes through Save As.
    ''' </summary>
    Private Sub NewCollection()
        If Not OkToClose() Then Return
        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        SuperGridControl1.PrimaryGrid.Rows.Clear()
        DocumentIsChanged(False)
        PatternsFilePath = String.Empty
        Me.Text = "Patterns"
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Save Collection"
    ''' <summary>
    ''' Refuses to save when the grid has no non-blank template. Without a file path it defers to
    ''' Save As so the user picks a location; in both branches the dirty flag clears only on
    ''' success.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        If CheckForData() = False Then Return False
        If PatternsFilePath = String.Empty Then
            If SaveCollectionAs() = True Then
                DocumentIsChanged(False)
                Return True
            End If
        Else
            If SaveCollection(PatternsFilePath) = True Then
                DocumentIsChanged(False)
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "Save Collection As"
    ''' <summary>
    ''' The dialog suggests an .xml file in the data directory and asks before overwriting. The
    ''' chosen name becomes PatternsFilePath before writing, while the title and dirty flag change
    ''' only after the write succeeds.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If CheckForData() = False Then Return False
        Dim fileDialog As New SaveFileDialog
        fileDialog.AddExtension = True
        fileDialog.ValidateNames = True
        fileDialog.OverwritePrompt = True
        fileDialog.DefaultExt = ".xml"
        fileDialog.FileName = "fractions multiple operations patterns"
        fileDialog.Filter = "Patterns Collection (*.xml)|*.xml"
        fileDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        If fileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If fileDialog.FileName Is Nothing Then Return False
            PatternsFilePath = fileDialog.FileName
        Else
            Return False
        End If
        fileDialog.Dispose()
        Utilities.PauseForEvents(100) ' Just making sure Telerik has time to make their big splash!
        If SaveCollection(PatternsFilePath) = True Then
            Me.Text = "Fraction Multiple Operation Patterns: " & System.IO.Path.GetFileName(PatternsFilePath)
            DocumentIsChanged(False)
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Save Collection To File"
    ''' <summary>
    ''' Commits any open cell edit first so typed but uncommitted text is included, then rebuilds
    ''' Patterns from the grid without blank rows. The file is UTF-16 XML indented four spaces:
    ''' three header comments, a PatternCollection root with application info, and a Patterns
    ''' element with one pattern element per item carrying active and value attributes in that
    ''' order.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean
        ' Put items from grid into Patterns collection
        If SuperGridControl1.ActiveCell IsNot Nothing Then SuperGridControl1.ActiveCell.EndEdit()
        GridToCollection()
        Dim datafile As FileStream = Nothing
        Dim writer As XmlWriter = Nothing
        Dim success As Boolean
        Try
            datafile = FileUtilities.OpenFileStreamWrite(filePath, False)
            ' Returning here still runs the Finally block, and the result is False.
            If datafile Is Nothing Then Return False
            SuperGridControl1.Update()
            writer = New XmlTextWriter(datafile, System.Text.Encoding.Unicode) With {.Formatting = Formatting.Indented, .Indentation = 4}
            writer.WriteStartDocument()
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)
            writer.WriteStartElement("PatternCollection", "http://www.zallalor.com")
            XmlUtilities.WriteApplicationInfo(writer, "FractionsMultipleOpsPatterns")
            ' Write the Templates
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each pattern As PatternItem In Patterns
                writer.WriteStartElement("pattern")
                writer.WriteAttributeString("active", CStr(pattern.Active))
                writer.WriteAttributeString("value", pattern.Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Flush()
            writer.Close()
            ' Set only after the writer closes without error; IO and access failures show a
            ' warning and return False, while any other exception reaches the caller after
            ' cleanup.
            success = True
        Catch ioex As IOException
            Utilities.ShowWarningMessage("Patterns file could not be saved. Reason: " & ioex.Message)
        Catch uaex As UnauthorizedAccessException
            Utilities.ShowWarningMessage("Patterns file could not be saved. Reason: " & uaex.Message)
        Finally
            If writer IsNot Nothing Then
                writer.Dispose()
                writer = Nothing
            End If
            If datafile IsNot Nothing Then
                datafile.Close()
                datafile.Dispose()
                datafile = Nothing
            End If
        End Try
        Return success
    End Function
#End Region

#Region "Check For Data"
    Private Function CheckForData() As Boolean
        ' Fails with an info message when the grid is empty or every row's template is blank, for
        ' example three rows holding only spaces; one non-blank row is enough to pass.
        If SuperGridControl1.PrimaryGrid.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
        Dim dataPresent As Boolean
        For Each row As GridRow In SuperGridControl1.PrimaryGrid.Rows
            If Convert.ToString(row.Cells("GridColumnTemplate").Value).Trim <> String.Empty Then
                dataPresent = True
                Exit For
            End If
        Next
        If dataPresent = False Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
        Return True
    End Function
#End Region

    Private Sub TextBoxTemplate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPattern.GotFocus
        ' Makes the pattern box the context menu's target whenever it gains focus.
        CurrentTextBox = TextBoxPattern
    End Sub
    Private Sub SuperGridControl1_BeginEdit(ByVal sender As Object, ByVal e As GridEditEventArgs) Handles SuperGridControl1.BeginEdit
        ' Only text editors are tracked; editing a cell whose editor is not a TextBox leaves the
        ' previous target in place.
        If TypeOf e.EditControl Is TextBox Then
            CurrentTextBox = CType(e.EditControl, TextBox)
        End If
    End Sub

    Private Sub SuperGridControl1_CellClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles SuperGridControl1.CellClick
        ' A click in the column at index 1 previews that row's template; clicks in other columns
        ' do nothing here.
        If e.GridCell.ColumnIndex = 1 Then
            Dim row As GridRow = CType(SuperGridControl1.PrimaryGrid.Rows(e.GridCell.RowIndex), GridRow)
            Dim templateText As String = Convert.ToString(row.Cells("GridColumnTemplate").Value)
            Preview(templateText)
        End If
    End Sub
    Private Sub SuperGridControl1_CellValueChanged(ByVal sender As Object, ByVal e As GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        ' Changes made while events are blocked, such as grid rebuilds, are not counted as edits.
        If m_blockGridEvents Then Return
        DocumentIsChanged(True)
    End Sub
    Private Sub SuperGridControl1_RowAdded(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridRowAddedEventArgs) Handles SuperGridControl1.RowAdded
        ' This event doesn't fire when code adds a row to the grid. It only fires when a user clicks on the NewRow newsprite and
        ' enters text in a cell and the edited cell is committed.
    End Sub
    Private Sub SuperGridControl1_RowDeleted(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridRowDeletedEventArgs) Handles SuperGridControl1.RowDeleted
    End Sub
    Private Sub DeleteSelectedRows()
        ' Asks first; with no selected rows nothing changes, otherwise each selected row is
        ' removed and the document marked changed.
        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If result = Windows.Forms.DialogResult.Yes Then
            Dim selectedRows As SelectedElementCollection = SuperGridControl1.PrimaryGrid.GetSelectedRows()
            If selectedRows.Count = 0 Then Return
            Dim row As GridRow = Nothing
            ' Removal runs from the last selected row to the first, so indices not yet visited are
            ' not shifted by earlier removals.
            For i As Integer = selectedRows.Count - 1 To 0 Step -1
                row = CType(selectedRows(i), GridRow)
                SuperGridControl1.PrimaryGrid.Rows.Remove(row)
            Next
            DocumentIsChanged(True)
        End If
    End Sub

#Region "Check to ensure that valid characters are used."
    ''' <summary>
    ''' Each case compares allow, which stays True, with a test, so the first test that holds lets
    ''' the key through. Control keys, the letters f and n, the digits 1 and 2, the four operators,
    ''' parentheses and space pass, which covers the tokens f1, f2 and n. Any other key, such as 3,
    ''' is marked handled so it never reaches the box, and a warning is shown.
    ''' </summary>
    Private Sub CheckCharacter(e As System.Windows.Forms.KeyPressEventArgs)
        Dim allow = True

        Select Case True
            Case allow = Char.IsControl(e.KeyChar)
                ' Allow the control characters ( e.g. backspace).
                e.Handled = False
            Case allow = (e.KeyChar = "f"c)
                e.Handled = False
            Case allow = (e.KeyChar = "1"c OrElse e.KeyChar = "2"c)
                e.Handled = False
            Case allow = (e.KeyChar = "n")
                e.Handled = False
            Case allow = (e.KeyChar = "-")
                e.Handled = False
            Case allow = (e.KeyChar = "+")
                e.Handled = False
            Case allow = (e.KeyChar = "*")
                e.Handled = False
            Case allow = (e.KeyChar = "/")
                e.Handled = False
            Case allow = (e.KeyChar = "(")
                e.Handled = False
            Case allow = (e.KeyChar = ")")
                e.Handled = False
            Case allow = (e.KeyChar = " ")
                e.Handled = False
            Case Else
                e.Handled = True
                Utilities.ShowWarningMessage(Me, My.Resources.MessageInvalidCharacter)
        End Select
    End Sub
    ''' <summary>
    ''' Same character filter, with the sender and event-args signature of a KeyPress handler.
    ''' </summary>
    Private Sub CheckCell(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        CheckCharacter(e)
    End Sub
#End Region

    ''' <summary>
    ''' Unlike AddToDataGrid, this marks the document changed, which enables the Save button.
    ''' </summary>
    Private Sub AddToDataGridView(ByVal value As String)
        Dim newRow As GridRow = SuperGridControl1.PrimaryGrid.NewRow
        newRow.Cells("GridColumnActive").Value = True
        newRow.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(newRow)
        DocumentIsChanged(True)
    End Sub
    Private Sub TextBoxPattern_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBoxPattern.KeyPress
        CheckCharacter(e)
    End Sub
    Private Sub TextBoxPattern_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxPattern.KeyDown
        ' Only Enter is tested; a valid trimmed pattern is added as a new active row and the text
        ' box keeps its text.
        If e.KeyCode = Keys.Enter Then
            ' Use enter and tab keys to insert the text in the grid
            If FractionUtilities.IsValidPattern(TextBoxPattern.Text.Trim) = True Then
                AddToDataGridView(TextBoxPattern.Text.Trim)
            End If
        End If
    End Sub
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        ' Writes the check box state into every row's Active cell, switching all patterns on or
        ' off at once.
        Dim newValue As Boolean = CheckBoxSelect.Checked
        For Each row As GridRow In SuperGridControl1.PrimaryGrid.Rows
            row.Cells("GridColumnActive").Value = newValue
        Next
    End Sub
    ''' <summary>
    ''' Replaces any selection with the tag and a trailing space, so clicking Fraction 1 then
    ''' Addition gives "f1 + ", and returns focus so typing can continue.
    ''' </summary>
    Private Sub InsertFormulaTag(ByVal tag As String)
        TextBoxPattern.SelectedText = tag & " "
        TextBoxPattern.SelectionStart = TextBoxPattern.SelectionStart
        TextBoxPattern.Focus()
    End Sub
    Private Sub ButtonFraction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFraction1.Click
        InsertFormulaTag("f1")
    End Sub
    Private Sub ButtonFraction1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFraction2.Click
        InsertFormulaTag("f2")
    End Sub
    Private Sub ButtonIntegerNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIntegerNumber.Click
        InsertFormulaTag("n")
    End Sub
    Private Sub ButtonAddition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddition.Click
        InsertFormulaTag("+")
    End Sub
    Private Sub ButtonSubtraction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSubtraction.Click
        InsertFormulaTag("-")
    End Sub
    Private Sub ButtonMultiplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMultiplication.Click
        InsertFormulaTag("*")
    End Sub
    Private Sub ButtonDivision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDivision.Click
        InsertFormulaTag("/")
    End Sub
    Private Sub ButtonParenthesisLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParenthesisLeft.Click
        InsertFormulaTag("(")
    End Sub
    Private Sub ButtonParenthesisRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParenthesisRight.Click
        InsertFormulaTag(")")
    End Sub
    Private Sub Preview(ByVal pattern As String)
        ' Blank text gets a message and text that fails the pattern check opens nothing. A valid
        ' pattern opens the checker modally with this form's fraction settings and number range,
        ' and the checker is disposed when it closes.
        If pattern.Trim = String.Empty Then
            Utilities.ShowInfoMessage(Me, "There is no template text to check.")
            Exit Sub
        End If
        If FractionUtilities.IsValidPattern(pattern) Then
            Using templateChecker As New MultipleOperationsTemplateChecker
                templateChecker.TemplateText = pattern
                templateChecker.FractionProperties1 = FractionProperties1
                templateChecker.FractionProperties2 = FractionProperties2
                templateChecker.RangeHigh = RangeHigh
                templateChecker.RangeLow = RangeLow
                templateChecker.ShowDialog()
            End Using
        End If
    End Sub
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' With no live target the items keep their previous states.
        If CurrentTextBox Is Nothing Then Return
        If CurrentTextBox.IsDisposed Then Return
        ' Cut and Copy need a selection, Paste needs text on the clipboard and Undo needs undo
        ' history.
        If CurrentTextBox.SelectionLength = 0 Then
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
        Else
            CutToolStripMenuItem.Enabled = True
            CopyToolStripMenuItem.Enabled = True
        End If
        If ClipboardWrapper.ContainsAnyText.Equals(True) Then
            PasteToolStripMenuItem.Enabled = True
        Else
            PasteToolStripMenuItem.Enabled = False
        End If
        If CurrentTextBox.CanUndo = True Then
            UndoToolStripMenuItem.Enabled = True
        Else
            UndoToolStripMenuItem.Enabled = False
        End If
    End Sub

#Region "Common Editing"
    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        ' Each menu command acts on whatever CurrentTextBox last pointed to.
        If CurrentTextBox.CanUndo Then CurrentTextBox.Undo()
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

#Region "Paste Text"
    ''' <summary>
    ''' Inserts plain text in place of the selection. Clipboard RTF is converted by loading it into
    ''' a throwaway RichTextBox and taking its Text, so formatting never reaches the target box.
    ''' </summary>
    Private Sub PasteTextUnformatted()
        If CurrentTextBox Is Nothing Then Return
        'Return if the Clipboard does not contain text data.
        If ClipboardWrapper.ContainsAnyText.Equals(False) Then Return
        Dim sText As String = String.Empty
        Dim isRTF As Boolean = True
        ' isRTF is fixed at True, so this branch runs exactly when the clipboard holds RTF.
        If isRTF = ClipboardWrapper.ContainsRtf Then
            Using rtBox As New RichTextBox
                Try
                    rtBox.Rtf = ClipboardWrapper.GetRtf()
                    sText = rtBox.Text
                    CurrentTextBox.SelectedText = sText
                Catch argex As ArgumentException
                    ' Not all apps that copy rtf also put a text version in the Clipboard.
                    ' If a text version is not available, paste whatever is available.
                    sText = ClipboardWrapper.GetAnyText()
                    CurrentTextBox.SelectedText = sText
                End Try
            End Using
        Else
            ' Without RTF, whatever text the clipboard wrapper offers is inserted.
            sText = ClipboardWrapper.GetAnyText()
            CurrentTextBox.SelectedText = sText
        End If
    End Sub
#End Region
#End Region
End Class
End Namespace
