' Lets the user build and maintain a list of equation patterns in a grid, load and save that list
' as an XML file, and preview any pattern with the current generation settings. The constructor
' takes the starting collection and file path, Load copies the collection into the grid, and the
' grid stays the working copy from then on. GridToCollection turns the grid back into Patterns on
' every save and on an OK close. The m_documentIsChanged flag and the Save button move together
' through DocumentIsChanged, and OkToClose reads that flag before New, Open or close discard the
' grid. m_blockGridEvents stops grid writes made by the code from counting as user edits.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml

Imports DevComponents.DotNetBar.SuperGrid
Imports Telerik.WinControls
Imports ZallaLor.MathResourceStudio7.Dialogs
Imports Telerik.WinControls.UI

Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml.XPath

Namespace Algebra

Public Class EquationsIPatternsEditor

#Region "Class Level Variable Declarations"

    ''' <summary>
    ''' True while the grid holds edits that are not saved. OkToClose asks about saving only when
    ''' this is set, and it is changed only through DocumentIsChanged, so it always matches the
    ''' enabled state of the Save button.
    ''' </summary>
    Private m_documentIsChanged As Boolean
    ''' <summary>
    ''' Starts True so that cell values written during construction and by the CollectionToGrid call
    ''' in Load are not taken as edits. Load clears it as its last step, and CellValueChanged
    ''' ignores every change while it is True.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True

#End Region

#Region "Properties for Synchronizing SuperTooltips"

    ''' <summary>
    ''' The text box that the Undo, Cut, Copy and Paste menu items act on. It is either the pattern
    ''' entry box or whichever text box the grid is using as its cell editor at the moment.
    ''' </summary>
    Private WithEvents _currentTextBox As TextBox
    Public Property CurrentTextBox() As TextBox
        Get
            Return _currentTextBox
        End Get
        Set(value As TextBox)
            _currentTextBox = value
            ' Each text box given to this setter gets ContextMenuStrip1, so the menu follows
            ' whichever box was last focused or edited. The value must not be Nothing, because
            ' this line reads a member of it.
            _currentTextBox.ContextMenuStrip = ContextMenuStrip1
        End Set
    End Property

#End Region

    ''' <summary>
    ''' An empty path means the collection has no file yet, and SaveCollection then sends the user
    ''' through Save As to pick a name.
    ''' </summary>
    Private _patternsFilePath As String = String.Empty
    Public Property PatternsFilePath() As String
        Get
            Return _patternsFilePath
        End Get
        Set(value As String)
            _patternsFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the list that Load shows in the grid. GridToCollection replaces it with a new
    ''' collection on each save, and OpenCollection clears it in place before it reads a file.
    ''' </summary>
    Private _patterns As New TCollection(Of PatternItem)
    Public Property Patterns() As TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
        Set(value As TCollection(Of PatternItem))
            _patterns = value
        End Set
    End Property

    ''' <summary>
    ''' RangeHigh and the settings after it have no part in editing. Preview copies them onto the
    ''' pattern checker, so they only change how a pattern is tried out.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' DecimalPlaces and Exponents are kept as strings ("0" and "2" by default) and are handed to
    ''' the checker unchanged as strings.
    ''' </summary>
    Private _decimalPlaces As String = CStr(0)
    Public Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set(value As String)
            _decimalPlaces = value
        End Set
    End Property

    Private _maxDecimalPlaces As Integer = 3
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property

    Private _exponents As String = CStr(2)
    Public Property Exponents() As String
        Get
            Return _exponents
        End Get
        Set(value As String)
            _exponents = value
        End Set
    End Property

    Private _limitNegativeSolutions As Boolean
    Public Property LimitNegativeSolutions() As Boolean
        Get
            Return _limitNegativeSolutions
        End Get
        Set(value As Boolean)
            _limitNegativeSolutions = value
        End Set
    End Property

    Private _limitFractionalSolutions As Boolean
    Public Property LimitFractionalSolutions() As Boolean
        Get
            Return _limitFractionalSolutions
        End Get
        Set(value As Boolean)
            _limitFractionalSolutions = value
        End Set
    End Property

    Private _variableLetter As String = "y"
    Public Property VariableLetter() As String
        Get
            Return _variableLetter
        End Get
        Set(value As String)
            _variableLetter = value
        End Set
    End Property

    Private _dotForMultiplication As Boolean
    Public Property DotForMultiplication() As Boolean
        Get
            Return _dotForMultiplication
        End Get
        Set(value As Boolean)
            _dotForMultiplication = value
        End Set
    End Property

    Private _preventConsecutiveSymbols As Boolean
    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return _preventConsecutiveSymbols
        End Get
        Set(value As Boolean)
            _preventConsecutiveSymbols = value
        End Set
    End Property

    Private _variableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide
    Public Property VariableSide() As VariableSideEnumeration
        Get
            Return _variableSide
        End Get
        Set(value As VariableSideEnumeration)
            _variableSide = value
        End Set
    End Property

#Region "Constructor"

    ''' <summary>
    ''' Sets up fonts, ribbon, grid and title around the given collection and path. The grid itself
    ''' is filled later, in Load.
    ''' </summary>
    Public Sub New(patterns As TCollection(Of PatternItem), patternsFilePath As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Every font built here keeps the system message box face and style and changes only the
        ' size: 9 pt for the form, tooltips and ribbon, 10.5 pt for the pattern box and 9.75 pt
        ' for the symbol buttons.
        Dim stockFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(stockFont.Name, 9.0F, stockFont.Style)

        ' Add any initialization after the InitializeComponent() call.
        Me.Patterns = patterns
        Me.PatternsFilePath = patternsFilePath
        SuperTooltip1.DefaultFont = New Font(stockFont.Name, 9.0F, stockFont.Style)
        Me.RadRibbonBar1.Font = New Font(stockFont.Name, 9.0F, stockFont.Style)
        PrepareRibbonBar()
        Me.BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter
        Me.TextBoxPattern.Font = New Font(stockFont.Name, 10.5F, stockFont.Style)
        Utilities.PrepareGrid(SuperGridControl1)
        Dim buttonFont As New Font(stockFont.Name, 9.75F, stockFont.Style)
        Me.ButtonIntegerNumber.Font = buttonFont
        Me.ButtonDecimalNumber.Font = buttonFont
        Me.ButtonExponent.Font = buttonFont
        Me.ButtonAddition.Font = buttonFont
        Me.ButtonSubtraction.Font = buttonFont
        Me.ButtonMultiplication.Font = buttonFont
        Me.ButtonDivision.Font = buttonFont
        Me.ButtonParenthesisLeft.Font = buttonFont
        Me.ButtonParenthesisRight.Font = buttonFont
        Me.ButtonBracketLeft.Font = buttonFont
        Me.ButtonBracketRight.Font = buttonFont
        ' With KeyPreview on, the form receives key events before the control that has focus.
        Me.KeyPreview = True
        ' The title is chosen after the path is checked, so an empty result gives the "default
        ' patterns" title and the first Save will ask for a file name.
        Me.PatternsFilePath = EquationsIUtilities.VerifyFilePath(Me. _
            PatternsFilePath)
        If Me.PatternsFilePath <> String.Empty Then
            Me.Text = "Equation Patterns: " & Path.GetFileName(Me. _
                PatternsFilePath)
        Else
            Me.Text = "Equation Patterns: default patterns"
        End If
        ' Tab order is set after all controls exist, using the across-first scheme.
        Dim tabManager = New TabOrderManager(Me)
        tabManager.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)

    End Sub

#End Region

    Private Sub PatternsEditor_Load(sender As Object, e As EventArgs) _
    Handles MyBase.Load

        ' A saved Left of 0 is taken to mean no position was stored, so the form opens 50 pixels
        ' right of and below the workspace. For example, a workspace at (100, 80) gives (150,
        ' 130). Height and Width come from the settings in both cases.
        If FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = 0 Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width

        ' The order matters: fill the grid, focus the entry box, mark the document unchanged, and
        ' only then unblock grid events, so loading never sets the changed flag.
        CollectionToGrid()
        Me.TextBoxPattern.Focus()
        DocumentIsChanged(False)
        m_blockGridEvents = False

    End Sub

    Private Sub PatternsEditor_FormClosing(sender As Object, e As FormClosingEventArgs) _
    Handles MyBase.FormClosing

        ' OkToClose may prompt and save. If the user cancels or the save fails, the close is
        ' cancelled.
        If OkToClose() = True Then
            e.Cancel = False
            ' Only an OK close copies the grid into Patterns. If the user answered Yes at the save
            ' prompt, SaveCollection has already rebuilt Patterns.
            If Me.DialogResult = DialogResult.OK Then GridToCollection()
        Else
            e.Cancel = True
        End If

        ' The bounds are stored only when the form is neither minimized nor maximized, and they
        ' are stored even when the close was cancelled.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top = Me.Top
        End If

    End Sub

    Private Sub AddToDataGrid(value As String)
        Dim row As GridRow = SuperGridControl1.PrimaryGrid.NewRow
        row.Cells("GridColumnActive").Value = True
        row.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Replaces all grid rows with one row per item in Patterns, in the same order, copying Active
    ''' and Value.
    ''' </summary>
    Private Sub CollectionToGrid()

        Me.SuperGridControl1.PrimaryGrid.Rows.Clear()
        m_blockGridEvents = True
        For index = 0 To Me.Patterns.Count - 1
            Dim pi As PatternItem = Me.Patterns(index)
            Dim row As GridRow = SuperGridControl1.PrimaryGrid.NewRow
            row.Cells("GridColumnActive").Value = pi.Active
            row.Cells("GridColumnTemplate").Value = pi.Value
            SuperGridControl1.PrimaryGrid.Rows.Add(row)
        Next
        ' The flag is left False whatever it was before the call, so callers that had set it True
        ' find it cleared.
        m_blockGridEvents = False

    End Sub

    ''' <summary>
    ''' Rebuilds Patterns from the grid on every save. Rows whose template is empty, whitespace or
    ''' Nothing are dropped, because Trim(Nothing) gives "". Kept text is stored untrimmed, and a
    ''' Nothing active cell becomes False.
    ''' </summary>
    Private Sub GridToCollection()
        Dim returnData As New TCollection(Of PatternItem)
        For counter = 0 To SuperGridControl1.PrimaryGrid.Rows.Count - 1
            Dim row As GridRow = _
                CType(SuperGridControl1.PrimaryGrid.Rows(counter), GridRow)
            If Trim(CStr(row.Cells("GridColumnTemplate").Value)) <> _
            String.Empty Then
                Dim item = New PatternItem
                item.Active = CBool(row.Cells("GridColumnActive").Value)
                item.Value = CStr(row.Cells("GridColumnTemplate").Value)
                returnData.Add(item)
            End If
        Next
        ' Patterns now refers to a new collection. The collection it held before, such as the one
        ' passed to the constructor, is not changed by this method.
        Me.Patterns = returnData
    End Sub

    Private Sub PatternsEditor_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles MyBase.HelpButtonClicked
        ' The help path is StartupPath joined directly to HelpFile, so HelpFile has to carry its
        ' own leading separator.
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.Topic, "/Patterns_Editor.htm")
    End Sub

#Region "Public and Private Methods"

#Region "Ribbon Bar Maipulation"

    ''' <summary>
    ''' The one place that sets the unsaved flag, and it keeps the Save button enabled exactly when
    ''' there is something to save.
    ''' </summary>
    Private Sub DocumentIsChanged(isChanged As Boolean)
        m_documentIsChanged = isChanged
        RadButtonElementSave.IsEnabled = isChanged
    End Sub

    ''' <summary>
    ''' Limits the ribbon to 80 pixels and each group to 72 with 4-pixel side padding. It then
    ''' disables Save, strips group borders and captions, and adds tips and shortcuts.
    ''' </summary>
    Private Sub PrepareRibbonBar()
        ' set the maximum size for the ribbonBar
        Me.RadRibbonBar1.RibbonBarElement.MaxSize = New System.Drawing.Size(0, 80)

        Dim currentGroup As RadRibbonBarGroup = Nothing

        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    currentGroup = CType(item, RadRibbonBarGroup)
                    currentGroup.MaxSize = New System.Drawing.Size(0, 72)
                    currentGroup.Padding = New Padding(4, 0, 4, 0)
                End If
            Next

        Next

        Me.RadButtonElementSave.IsEnabled = False

        RemoveRibbonGroupBorders()

        RemoveRibbonGroupCaptions()

        AddScreenTipsAndShortcuts()

    End Sub

    ''' <summary>
    ''' Cancelling here stops the ribbon from showing its key tips.
    ''' </summary>
    Private Sub RadRibbonBar1_KeyTipShowing(sender As Object, e As CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing

        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Gives each ribbon button a screen tip. Only New, Open and Save get keyboard shortcuts
    ''' (Ctrl+N, Ctrl+O, Ctrl+S); Save As and Remove Row(s) have tips only.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()

        Dim screenTip As New Telerik.WinControls.UI.RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "New (Ctrl+N)"
        screenTip.MainTextLabel.Text = "Create a new pattern collection."
        RadButtonElementNew.ScreenTip = screenTip
        RadButtonElementNew.Shortcuts.Add(New RadShortcut(System.Windows.Forms.Keys.Control, New System.Windows.Forms.Keys() {Keys.N}))

        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Open (Ctrl+O)"
        screenTip.MainTextLabel.Text = "Open an existing pattern collection."
        RadButtonElementOpen.ScreenTip = screenTip
        RadButtonElementOpen.Shortcuts.Add(New RadShortcut(System.Windows.Forms.Keys.Control, New System.Windows.Forms.Keys() {Keys.O}))


        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Save (Ctrl+S)"
        screenTip.MainTextLabel.Text = "Save the active pattern collection."
        RadButtonElementSave.ScreenTip = screenTip
        RadButtonElementSave.Shortcuts.Add(New RadShortcut(System.Windows.Forms.Keys.Control, New System.Windows.Forms.Keys() {Keys.S}))

        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Save As"
        screenTip.MainTextLabel.Text = "Save the active pattern collection with a specified file name."
        RadButtonElementSaveAs.ScreenTip = screenTip

        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Remove Row(s)"
        screenTip.MainTextLabel.Text = "Remove the selected row or rows."
        RadButtonElementRemoveRow.ScreenTip = screenTip

    End Sub

    Private Sub RadRibbonBar1_ScreenTipNeeded(sender As Object, e As ScreenTipNeededEventArgs) _
    Handles RadRibbonBar1.ScreenTipNeeded
        ' Tips appear after 400 ms and use the form's font. Items whose tip is not an Office 2007
        ' screen tip are left as they are.
        e.Delay = 400
        Dim screenTip As Telerik.WinControls.UI.RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, Telerik.WinControls.UI.RadOffice2007ScreenTipElement)
        If screenTip IsNot Nothing Then
            screenTip.PrepareRadScreenTip(Me.Font)
        End If
    End Sub

    Private Sub RemoveRibbonGroupBorders()

        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    Dim reportToHtmlGroup As RadRibbonBarGroup = CType(item, RadRibbonBarGroup)
                    ' Relies on child index 2 of each group being a BorderPrimitive. If the
                    ' group's element tree is laid out differently, CType throws
                    ' InvalidCastException.
                    Dim b = CType(reportToHtmlGroup.GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive)
                    b.BottomWidth = 0

                End If
            Next

        Next

    End Sub

    Private Sub RemoveRibbonGroupCaptions()

        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs
            For Each item As RadItem In tab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    Dim ribbonBarGroup As RadRibbonBarGroup = CType(item, RadRibbonBarGroup)
                    ' Relies on child index 1 being the caption layout panel. The caption text is
                    ' hidden while the panel itself stays visible.
                    Dim captionPanel = CType(ribbonBarGroup.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel)
                    captionPanel.ShowCaption = False
                    ribbonBarGroup.GetChildAt(1).Visibility = ElementVisibility.Visible
                End If
            Next

        Next

    End Sub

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

#Region "File Menu Item Code"

    ''' <summary>
    ''' Asks about unsaved work first, then shows the open dialog in the data directory, filtered to
    ''' .xml files. Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub OpenCollectionDialog()

        If Not OkToClose() Then
            Exit Sub
        End If

        Dim filePath As String = String.Empty
        Dim dialog As New OpenFileDialog()
        dialog.ValidateNames = True
        dialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        dialog.Filter = "Patterns Collection (*.xml)|*.xml"
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            filePath = dialog.FileName
            If filePath Is Nothing Then Exit Sub
        Else
            dialog.Dispose()
            Exit Sub
        End If
        dialog.Dispose()
        dialog = Nothing
        ' Waits briefly after the dialog closes, then shows the wait cursor and blocks grid events
        ' while the file is read.
        Utilities.PauseForEvents(100)
        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        ' The path and title change only on success. On failure, FileCannotBeOpened may already
        ' have loaded defaults and cleared the path.
        If OpenCollection(filePath) Then
            DocumentIsChanged(False)
            PatternsFilePath = filePath
            Text = "Equation Patterns: " & Path.GetFileName(PatternsFilePath)
        End If
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Parses a patterns XML file into Patterns and refreshes the grid. Returns False, with
    ''' Patterns untouched, if the file cannot be read or is not marked as an equations patterns
    ''' file.
    ''' </summary>
    Private Function OpenCollection(filePath As String) As Boolean

        Dim xmlDocument As New XmlDocument
        xmlDocument = EquationsIUtilities.GetXmlDocument(filePath)
        If xmlDocument Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If
        Dim myXPathNavigator As XPathNavigator = xmlDocument.CreateNavigator()
        ' The type check uses the same "EquationsIPatterns" marker that SaveCollection writes
        ' through WriteApplicationInfo.
        If XmlUtilities.DataFileTypeIsMatch(myXPathNavigator, "EquationsIPatterns") = False Then
            FileCannotBeOpened()
            Return False
        End If
        ' Patterns is emptied only once the file has passed both checks, so a rejected file leaves
        ' the previous list intact.
        Patterns.Clear()
        myXPathNavigator = xmlDocument.CreateNavigator()
        Dim patternNodes As XPathNodeIterator = myXPathNavigator.SelectDescendants _
            ("Patterns", "http://www.zallalor.com", True)
        ' Moves to the first Patterns element in the namespace. Each element child of it is read
        ' as one pattern, whatever its name.
        patternNodes.MoveNext()
        patternNodes = patternNodes.Current.SelectChildren(XPathNodeType.Element)
        If patternNodes.Count > 0 Then
            Do While patternNodes.MoveNext
                Dim pi As New PatternItem
                If Not patternNodes.Current.HasAttributes Then Continue Do
                ' Attributes are read by position, not by name: the first is Active and the second
                ' is Value, which matches the order SaveCollection writes. For example, <pattern
                ' active="True" value="v + n"/> gives Active True and Value "v + n".
                patternNodes.Current.MoveToFirstAttribute()

                Dim tempNodeValue As String = patternNodes.Current.Value
                Dim itemActive As Boolean
                ' If the first attribute does not parse as a Boolean, Active keeps the default it
                ' got from the PatternItem constructor.
                If Boolean.TryParse(tempNodeValue, itemActive) Then
                    pi.Active = itemActive
                End If
                patternNodes.Current.MoveToNextAttribute()
                pi.Value = patternNodes.Current.Value
                Patterns.Add(pi)
                ' Returning to the element is needed so that the next MoveNext steps to the next
                ' sibling pattern rather than moving from an attribute.
                patternNodes.Current.MoveToParent()
            Loop
        End If
        CollectionToGrid()
        Return True

    End Function

    ''' <summary>
    ''' Used when a file fails to load. Answering No leaves the grid and Patterns as they were.
    ''' Answering Yes loads the default patterns and clears the path, so the next Save asks for a
    ''' file name.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim continueOpen As DialogResult = Utilities.ShowWarningMessageYesNo( _
            "The equations patterns data file cannot be opened. It may be corrupt or is not an equations patterns file. " & vbCrLf & "Do you want to load a default set of patterns?")
        If continueOpen <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If
        Patterns = EquationsIUtilities.GetDefaultPatterns
        CollectionToGrid()
        Text = "default patterns"
        PatternsFilePath = String.Empty
    End Sub

    ''' <summary>
    ''' Returns True when there are no unsaved edits, or when the user answers No. Answering Yes
    ''' returns the result of the save, and Cancel returns False.
    ''' </summary>
    Private Function OkToClose() As Boolean

        If m_documentIsChanged = False Then Return True
        Select Case Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, _
        My.Resources.MessageSaveChangesToCollection)
            Case Windows.Forms.DialogResult.Yes
                If SaveCollection() = True Then
                    Return True
                Else
                    Return False
                End If
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
        End Select
        ' Any other dialog result is treated as permission to continue.
        Return True

    End Function

    ''' <summary>
    ''' Clears only the grid. Patterns keeps its old items until the next GridToCollection rebuilds
    ''' it from the now-empty grid.
    ''' </summary>
    Private Sub NewCollection()

        If Not OkToClose() Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        Me.SuperGridControl1.PrimaryGrid.Rows.Clear()
        DocumentIsChanged(False)
        PatternsFilePath = String.Empty
        Me.Text = "Patterns"
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Saves to the current path, or goes through Save As when there is none. If CheckForData fails
    ''' or either save fails, the function ends without a Return and so yields False, the default
    ''' for Boolean.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        If Not CheckForData() Then Return False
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
    End Function

    ''' <summary>
    ''' PatternsFilePath takes the chosen name before the write is tried, so after a failed write it
    ''' holds the new path while the title still shows the old one.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean

        If Not CheckForData() Then Return False
        Dim filePath As String = String.Empty
        Dim dialog As New SaveFileDialog()
        dialog.AddExtension = True
        dialog.ValidateNames = True
        dialog.OverwritePrompt = True
        dialog.DefaultExt = ".xml"
        dialog.FileName = "equations patterns"
        dialog.Filter = "Patterns Collection (*.xml)|*.xml"
        dialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If dialog.FileName Is Nothing Then Exit Function
            PatternsFilePath = dialog.FileName
        Else
            dialog.Dispose()
            Exit Function
        End If
        dialog.Dispose()
        dialog = Nothing
        Utilities.PauseForEvents(100)
        If SaveCollection(PatternsFilePath) = True Then
            Me.Text = "Equation Patterns: " & Path.GetFileName(PatternsFilePath)
            DocumentIsChanged(False)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Copies the grid into Patterns and writes it as indented XML. Returns True on success, and
    ''' False if the stream cannot be opened or an I/O or access error occurs.
    ''' </summary>
    Private Function SaveCollection(filePath As String) As Boolean

        ' add the grid data to the objects collection
        If SuperGridControl1.ActiveCell IsNot Nothing Then SuperGridControl1.ActiveCell.EndEdit()
        ' Ending the active cell's edit first commits text that is still being typed, so
        ' GridToCollection sees it.
        Call GridToCollection()

        Dim stream As FileStream = Nothing
        Dim writer As XmlTextWriter = Nothing
        Try
            stream = FileUtilities.OpenFileStreamWrite(filePath, False)
            ' A Nothing stream ends the save with False. The Finally block still runs, with
            ' nothing to dispose.
            If stream Is Nothing Then Return False
            SuperGridControl1.Update()
            ' Encoding.Unicode writes the file as UTF-16, and OpenCollection reads the result back
            ' through GetXmlDocument.
            writer = New XmlTextWriter(stream, Encoding.Unicode)
            With writer
                Dim currentItem As PatternItem

                .Formatting = Xml.Formatting.Indented
                .Indentation = 4
                .WriteStartDocument()
                .WriteComment(My.Resources.TextCompanyWebsite)
                .WriteComment(My.Resources.TextCompanyEmail)
                .WriteComment(My.Resources.MessageXMLWarning)
                .WriteStartElement("PatternCollection", _
                    "http://www.zallalor.com")
                ' The application-info block written here carries the "EquationsIPatterns" marker
                ' that DataFileTypeIsMatch looks for when opening.
                XmlUtilities.WriteApplicationInfo(writer, "EquationsIPatterns")
                .WriteStartElement("Patterns", _
                    "http://www.zallalor.com")
                For Each currentItem In Patterns
                    .WriteStartElement("pattern")
                    ' CStr on a Boolean gives "True" or "False", which Boolean.TryParse reads back
                    ' on open. The active attribute must come before value, because the reader
                    ' goes by position.
                    .WriteAttributeString("active", _
                        CStr(currentItem.Active))
                    .WriteAttributeString("value", _
                        currentItem.Value)
                    .WriteEndElement()
                Next currentItem

                ' Closes Patterns and then PatternCollection, so the document has one root.
                .WriteEndElement()
                .WriteEndElement()
                .WriteEndDocument()
                .Flush()
                .Close()
            End With
            Return True
        Catch ex As System.IO.IOException
            Utilities.ShowWarningMessage("Patterns file could not be saved. " & _
                "Reason: " & ex.Message)
        Catch ex As System.UnauthorizedAccessException
            Utilities.ShowWarningMessage("Patterns file could not be saved. " & _
                "Reason: " & ex.Message)
        Finally
            ' Runs on every path. The writer is disposed before the stream under it, and the
            ' stream is then closed and disposed as well.
            If Not (writer Is Nothing) Then
                writer.Dispose()
                writer = Nothing
            End If
            If Not (stream Is Nothing) Then
                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Passes only when at least one grid row has a template that is not blank. An empty grid, or
    ''' one with only blank templates, shows the same message and returns False.
    ''' </summary>
    Private Function CheckForData() As Boolean

        If Me.SuperGridControl1.PrimaryGrid.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        Else
            Dim hasData As Boolean
            For Each row As GridRow In SuperGridControl1.PrimaryGrid.Rows
                If Trim(CStr(row.Cells("GridColumnTemplate").Value)) <> String.Empty Then
                    hasData = True
                    Exit For
                End If
            Next
            If hasData Then
                Return True
            Else
                Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
                Return False
            End If
        End If
    End Function

#End Region

    Private Sub TextBoxTemplate_GotFocus(sender As Object, e As EventArgs) Handles TextBoxPattern.GotFocus
        Me.CurrentTextBox = Me.TextBoxPattern
    End Sub

    ''' <summary>
    ''' When the grid opens a TextBox as its cell editor, that box becomes the target of the context
    ''' menu. Other editor types leave the current target unchanged.
    ''' </summary>
    Private Sub SuperGridControl1_BeginEdit(sender As Object, e As GridEditEventArgs) Handles SuperGridControl1.BeginEdit

        Dim tb As TextBox = TryCast(e.EditControl, TextBox)
        If Not (tb Is Nothing) Then
            CurrentTextBox = tb
        End If

    End Sub

    Private Sub SuperGridControl1_CellClick(sender As Object, e As GridCellClickEventArgs) Handles SuperGridControl1.CellClick
        ' A click in the column at index 1 previews that row's template. Convert.ToString turns a
        ' Nothing cell into an empty string, which Preview reports as having no text.
        If e.GridCell.ColumnIndex = 1 Then
            Dim row As GridRow = CType(Me.SuperGridControl1.PrimaryGrid.Rows(e.GridCell.RowIndex), GridRow)
            Dim pattern As String = Convert.ToString(row.Cells("GridColumnTemplate").Value)
            Call Preview(pattern)
            Exit Sub
        End If
    End Sub

    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        ' Only changes made while events are not blocked mark the document as changed.
        If m_blockGridEvents = True Then Exit Sub
        DocumentIsChanged(True)
    End Sub

    Private Sub SuperGridControl1_RowAdded(sender As Object, e As GridRowAddedEventArgs) Handles SuperGridControl1.RowAdded
    End Sub

    Private Sub SuperGridControl1_RowDeleted(sender As Object, e As GridRowDeletedEventArgs) Handles SuperGridControl1.RowDeleted
    End Sub

    ''' <summary>
    ''' Asks before deleting anything. If no rows are selected, it exits without touching the
    ''' changed flag.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Dim answer = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If answer <> Windows.Forms.DialogResult.Yes Then Exit Sub
        Dim selectedRows As SelectedElementCollection = SuperGridControl1.PrimaryGrid.GetSelectedRows
        If selectedRows.Count = 0 Then Exit Sub
        Dim tempRow As GridRow = Nothing
        ' Rows are removed from the last selected row to the first.
        For i As Integer = selectedRows.Count - 1 To 0 Step -1
            tempRow = DirectCast(selectedRows(i), GridRow)
            SuperGridControl1.PrimaryGrid.Rows.Remove(tempRow)
        Next
        DocumentIsChanged(True)
    End Sub

#Region "Keystroke Filters"

    ''' <summary>
    ''' Allows control characters plus only the pattern symbols v, n, d, e, + - * /, the three kinds
    ''' of brackets, and space. Any other key, digits included, is swallowed and a warning is shown.
    ''' For example, typing "3" is rejected while "n" goes through.
    ''' </summary>
    Private Shared Sub CheckCharacter(e As KeyPressEventArgs)
        Select Case True
            ' Control characters such as Backspace and the Ctrl+C and Ctrl+V characters must pass,
            ' or editing keys would stop working in the box.
            Case Char.IsControl(e.KeyChar)
                'do nothing but allow characters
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
                'filter all other input and prevent noise
                e.Handled = True
                Utilities.ShowWarningMessage(My.Resources.MessageInvalidCharacter)
        End Select
    End Sub

    Private Sub CheckCell(sender As Object, e As KeyPressEventArgs)
        'refine the data being entered into the grid and apply filters as required
        CheckCharacter(e)
    End Sub

#End Region

    ''' <summary>
    ''' The trimmed text is added as a new active row only if IsValidPattern accepts it. The entry
    ''' box keeps its text, so several similar patterns can be added in a row.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        If EquationDefinedVariableUtilities.IsValidPattern(TextBoxPattern.Text.Trim) Then
            AddToDataGridView(TextBoxPattern.Text.Trim)
            Call DocumentIsChanged(True)
        End If
    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        TextBoxPattern.Clear()
    End Sub

    ''' <summary>
    ''' Appends one row with Active set to True. It does not mark the document changed itself; its
    ''' callers call DocumentIsChanged.
    ''' </summary>
    Private Sub AddToDataGridView(value As String)
        Dim row As GridRow = SuperGridControl1.PrimaryGrid.NewRow
        row.Cells("GridColumnActive").Value = True
        row.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(row)
    End Sub

    Private Sub TextBoxPattern_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxPattern.KeyPress

        CheckCharacter(e)

    End Sub

    ''' <summary>
    ''' Enter does the same as the Add button: validate the trimmed text, append it, and mark the
    ''' document changed.
    ''' </summary>
    Private Sub TextBoxPattern_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxPattern.KeyDown
        If e.KeyCode = Keys.Enter Then
            If EquationDefinedVariableUtilities.IsValidPattern(TextBoxPattern.Text.Trim) Then
                Call AddToDataGridView(TextBoxPattern.Text.Trim)
                Call DocumentIsChanged(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the Active cell of every row to the check box state, covering all rows and not just the
    ''' selected ones.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim value As Boolean = CheckBoxSelect.Checked
        For Each row As GridRow In SuperGridControl1.PrimaryGrid.Rows
            row.Cells("GridColumnActive").Value = value
        Next
    End Sub

#Region "Transfer Text to found using buttons"

    ''' <summary>
    ''' Replaces the current selection in the pattern box with the tag followed by one space. For
    ''' example, "n" becomes "n " and the fraction button inserts "{ }/{ } ". Focus then returns to
    ''' the box.
    ''' </summary>
    Private Sub InsertFormulaTag(tag As String)
        Me.TextBoxPattern.SelectedText = tag & " "
        Me.TextBoxPattern.SelectionStart = Me.TextBoxPattern. _
            SelectionStart
        Me.TextBoxPattern.Focus()
    End Sub

    Private Sub ButtonVariable_Click(sender As Object, _
    e As EventArgs) Handles ButtonVariable.Click
        InsertFormulaTag("v")
    End Sub

    Private Sub ButtonIntegerNumber_Click(sender As Object, _
   e As EventArgs) Handles ButtonIntegerNumber.Click
        InsertFormulaTag("n")
    End Sub

    Private Sub ButtonDecimalNumber_Click(sender As Object, _
    e As EventArgs) Handles ButtonDecimalNumber.Click
        InsertFormulaTag("d")
    End Sub

    Private Sub ButtonExponent_Click(sender As Object, _
    e As EventArgs) Handles ButtonExponent.Click
        InsertFormulaTag("e")
    End Sub

    Private Sub ButtonAddition_Click(sender As Object, _
    e As EventArgs) Handles ButtonAddition.Click
        InsertFormulaTag("+")
    End Sub

    Private Sub ButtonSubtraction_Click(sender As Object, _
    e As EventArgs) Handles ButtonSubtraction.Click
        InsertFormulaTag("-")
    End Sub

    Private Sub ButtonMultiplication_Click(sender As Object, _
    e As EventArgs) Handles ButtonMultiplication.Click
        InsertFormulaTag("*")
    End Sub

    Private Sub ButtonDivision_Click(sender As Object, _
    e As EventArgs) Handles ButtonDivision.Click
        InsertFormulaTag("/")
    End Sub

    Private Sub ButtonParenthesisLeft_Click(sender As Object, _
    e As EventArgs) Handles ButtonParenthesisLeft.Click
        InsertFormulaTag("(")
    End Sub

    Private Sub ButtonParenthesisRight_Click(sender As Object, _
   e As EventArgs) Handles ButtonParenthesisRight.Click
        InsertFormulaTag(")")
    End Sub

    Private Sub ButtonBracketLeft_Click(sender As Object, _
    e As EventArgs) Handles ButtonBracketLeft.Click
        InsertFormulaTag("[")
    End Sub

    Private Sub ButtonBracketRight_Click(sender As Object, _
    e As EventArgs) Handles ButtonBracketRight.Click
        InsertFormulaTag("]")
    End Sub

    Private Sub ButtonFractionalDivision_Click(sender As Object, e As EventArgs) Handles ButtonFractionalDivision.Click
        InsertFormulaTag("{ }/{ }")
    End Sub

#End Region

    Private Sub ButtonPreview_Click(sender As Object, e As EventArgs) Handles ButtonPreview.Click
        Preview(TextBoxPattern.Text.Trim)
    End Sub

    ''' <summary>
    ''' A blank pattern gives an information message, and a pattern that IsValidPattern rejects ends
    ''' here. Otherwise the pattern and every generation setting are copied onto a checker dialog,
    ''' which is shown modally.
    ''' </summary>
    Private Sub Preview(pattern As String)
        If pattern.Trim = String.Empty Then
            Utilities.ShowInfoMessage(Me, "There is no pattern text to check.")
            Exit Sub
        End If
        If EquationDefinedVariableUtilities.IsValidPattern(pattern) = False Then
            Exit Sub
        End If

        ' Using disposes the checker once its modal dialog closes.
        Using questionPreview = New EquationsIPatternChecker()
            questionPreview.TemplateText = pattern
            questionPreview.RangeHigh = Me.RangeHigh
            questionPreview.RangeLow = Me.RangeLow
            questionPreview.DecimalPlaces = Me.DecimalPlaces
            questionPreview.MaxDecimalPlaces = Me.MaxDecimalPlaces
            questionPreview.Exponents = Me.Exponents
            questionPreview.LimitFractionalSolutions = Me.LimitFractionalSolutions
            questionPreview.LimitNegativeSolutions = Me.LimitNegativeSolutions
            questionPreview.VariableLetter = Me.VariableLetter
            questionPreview.PreventConsecutiveSymbols = Me.PreventConsecutiveSymbols
            questionPreview.DotForMultiplication = Me.DotForMultiplication
            Call questionPreview.ShowDialog()
        End Using

    End Sub

#Region "Context Menu Manipulation"

    ''' <summary>
    ''' Enables Cut and Copy only when text is selected, Paste only when the clipboard holds text,
    ''' and Undo only when the box can undo. With no target box, or a disposed one, the items keep
    ''' their previous state.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening

        If CurrentTextBox Is Nothing Then Exit Sub
        If CurrentTextBox.IsDisposed Then Exit Sub

        If CurrentTextBox.SelectionLength = 0 Then
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
        Else
            CutToolStripMenuItem.Enabled = True
            CopyToolStripMenuItem.Enabled = True
        End If

        If ClipboardWrapper.ContainsAnyText() Then
            PasteToolStripMenuItem.Enabled = True
        Else
            PasteToolStripMenuItem.Enabled = False
        End If

        If CurrentTextBox.CanUndo Then
            UndoToolStripMenuItem.Enabled = True
        Else
            UndoToolStripMenuItem.Enabled = False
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
    ''' Pastes into the target box as plain text, so formatting copied from other programs is
    ''' dropped.
    ''' </summary>
    Private Sub PasteTextUnformatted()

        ' strip format from text from the win clipboard

        If CurrentTextBox Is Nothing Then Exit Sub
        If Not ClipboardWrapper.ContainsAnyText() Then Exit Sub

        Dim pasteThis As String = String.Empty

        Select Case ClipboardWrapper.ContainsRtf
            Case True
                ' got rtf text
                Using rtb = New RichTextBox()
                    Try
                        ' RTF is turned into plain text by loading it into a RichTextBox that is
                        ' never shown. If the RTF is rejected with ArgumentException, the
                        ' clipboard's plain text is pasted instead.
                        rtb.Rtf = ClipboardWrapper.GetRtf()
                        pasteThis = rtb.Text
                        CurrentTextBox.SelectedText = pasteThis
                    Catch ex As ArgumentException
                        ' got some text that isn't rtf
                        pasteThis = ClipboardWrapper.GetAnyText()
                        CurrentTextBox.SelectedText = pasteThis

                    End Try
                End Using
            Case False
                ' didn't get rtf; get plain text
                pasteThis = ClipboardWrapper.GetAnyText()
                CurrentTextBox.SelectedText = pasteThis

        End Select
    End Sub


#End Region
    ' end of context menu manipulation
#End Region

End Class
End Namespace
