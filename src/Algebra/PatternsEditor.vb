' Provides a dialog for building, editing, opening and saving a list of equation patterns, each an
' active flag plus a template string. The caller passes in a pattern collection and a file path.
' Load copies the collection into the grid, and the user edits rows there. FormClosing copies the
' grid back into Patterns only when the dialog ends with OK. Files are read and written as XML,
' and a single dirty flag, mirrored by the Save button's enabled state, drives the save prompt in
' OkToClose before New, Open or close. The generation options held in the properties do not affect
' editing; Preview copies them into a checker window.
Imports System.Xml
Imports System.Xml.XPath

Namespace Algebra
Public Class PatternsEditor

#Region " Region: Fields and Properties "

    ''' <summary>
    ''' Dirty flag for the grid contents. Only DocumentIsChanged writes it, so the Save button's
    ''' enabled state always matches it.
    ''' </summary>
    Private m_documentIsChanged As Boolean
    ''' <summary>
    ''' Starts True so that cell changes raised while the form is built and first filled are not
    ''' counted as edits. Load clears it once the grid is populated. Code that fills or clears the
    ''' grid from code raises it first and lowers it afterwards.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' Set through CurrentTextBox, this is the text box that most recently took focus or became the
    ''' grid's cell editor. The cut, copy, paste and undo menu acts on it.
    ''' </summary>
    Private WithEvents _currentTextBox As TextBox

    ' options
    Private _patternsFilePath As String = String.Empty
    ''' <summary>
    ''' Working copy handed in by the caller. While the form is open the grid holds the live data,
    ''' and GridToCollection replaces this reference with a new collection instead of editing it in
    ''' place.
    ''' </summary>
    Private _patterns As New MyCollections.TCollection(Of PatternItem)
    ''' <summary>
    ''' Defaults for the equation-generation options: range 1 to 9, zero decimal places with a cap
    ''' of 3, exponent 2, variable letter y and the variable on the left side. Apart from Preview,
    ''' which copies most of them into the checker window, nothing in this form reads them.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Decimal places and exponents are kept as strings, unlike the integer cap beside them, and
    ''' Preview passes them to the checker unchanged.
    ''' </summary>
    Private _decimalPlaces As String = CStr(0)
    Private _maxDecimalPlaces As Integer = 3
    Private _exponents As String = CStr(2)
    Private _limitNegativeSolutions As Boolean
    Private _limitFractionalSolutions As Boolean
    Private _variableLetter As String = "y"
    Private _dotForMultiplication As Boolean
    Private _preventConsecutiveSymbols As Boolean
    Private _variableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide

    ''' <summary>
    ''' Setting the property also attaches the shared cut/copy/paste context menu to the new text
    ''' box, so the menu follows focus between the pattern box and the grid cell editors.
    ''' </summary>
    Public Property CurrentTextBox() As TextBox
        Get
            Return _currentTextBox
        End Get
        Set(ByVal value As TextBox)
            _currentTextBox = value
            _currentTextBox.ContextMenuStrip = ContextMenuStrip1
        End Set
    End Property

    Public Property PatternsFilePath() As String
        Get
            Return _patternsFilePath
        End Get
        Set(ByVal Value As String)
            _patternsFilePath = Value
        End Set
    End Property

    Public Property Patterns() As MyCollections.TCollection(Of PatternItem)
        Get
            Return _patterns
        End Get
        Set(ByVal Value As MyCollections.TCollection(Of PatternItem))
            _patterns = Value
        End Set
    End Property

    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    Public Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal Value As String)
            _decimalPlaces = Value
        End Set
    End Property

    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(ByVal Value As Integer)
            _maxDecimalPlaces = Value
        End Set
    End Property

    Public Property Exponents() As String
        Get
            Return _exponents
        End Get
        Set(ByVal Value As String)
            _exponents = Value
        End Set
    End Property

    Public Property LimitNegativeSolutions() As Boolean
        Get
            Return _limitNegativeSolutions
        End Get
        Set(ByVal Value As Boolean)
            _limitNegativeSolutions = Value
        End Set
    End Property

    Public Property LimitFractionalSolutions() As Boolean
        Get
            Return _limitFractionalSolutions
        End Get
        Set(ByVal Value As Boolean)
            _limitFractionalSolutions = Value
        End Set
    End Property

    Public Property VariableLetter() As String
        Get
            Return _variableLetter
        End Get
        Set(ByVal Value As String)
            _variableLetter = Value
        End Set
    End Property

    Public Property DotForMultiplication() As Boolean
        Get
            Return _dotForMultiplication
        End Get
        Set(ByVal Value As Boolean)
            _dotForMultiplication = Value
        End Set
    End Property

    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return _preventConsecutiveSymbols
        End Get
        Set(ByVal Value As Boolean)
            _preventConsecutiveSymbols = Value
        End Set
    End Property

    Public Property VariableSide() As VariableSideEnumeration
        Get
            Return _variableSide
        End Get
        Set(ByVal Value As VariableSideEnumeration)
            _variableSide = Value
        End Set
    End Property

#End Region

#Region " Region: Init and Dispose "

    ''' <summary>
    ''' Takes the caller's collection and a file path that may be empty. The collection is not shown
    ''' here; Load fills the grid after the saved window bounds are applied.
    ''' </summary>
    Public Sub New(ByVal patterns As MyCollections.TCollection(Of PatternItem), _
    ByVal patternsFilePath As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Use default font.
        Dim messageFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' The form, tooltips and ribbon all use the system message-box font face at 9 points, so
        ' text follows the user's font choice while keeping a fixed size.
        Me.Font = New Font(messageFont.Name, 9, messageFont.Style)

        ' Add any initialization after the InitializeComponent() call.
        _patterns = patterns
        _patternsFilePath = patternsFilePath
        SuperTooltip1.DefaultFont = New Font(messageFont.Name, 9, messageFont.Style)
        RadRibbonBar1.Font = New Font(messageFont.Name, 9, messageFont.Style)

        ' Perform prep
        PrepareRibbonBar()
        Me.BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter
        ' The pattern entry box uses 10.5 points and the symbol buttons use 9.75 points, which
        ' keeps the short symbol captions larger than the surrounding text.
        TextBoxPattern.Font = New Font(messageFont.Name, 10.5, messageFont.Style)
        Utilities.PrepareGrid(SuperGridControl1)

        ' set some font sizes
        Dim fontButtons As New Font(messageFont.Name, 9.75, messageFont.Style)
        ButtonIntegerNumber.Font = fontButtons
        ButtonDecimalNumber.Font = fontButtons
        ButtonExponent.Font = fontButtons
        ButtonAddition.Font = fontButtons
        ButtonSubtraction.Font = fontButtons
        ButtonMultiplication.Font = fontButtons
        ButtonDivision.Font = fontButtons
        ButtonParenthesisLeft.Font = fontButtons
        ButtonParenthesisRight.Font = fontButtons
        ButtonBracketLeft.Font = fontButtons
        ButtonBracketRight.Font = fontButtons

        ' KeyPreview makes the form receive key events before the focused control does.
        Me.KeyPreview = True

        ' Check the patterns file path
        Me.PatternsFilePath = EquationsIUtilities.VerifyFilePath(Me.PatternsFilePath)

        ' VerifyFilePath may return an empty string. An empty path means no file is bound, and the
        ' title then shows default patterns instead of a file name; for example, a path ending in
        ' set1.xml gives the title "Equation Patterns: set1.xml".
        If Not Me.PatternsFilePath = String.Empty Then
            Me.Text = "Equation Patterns: " & System.IO.Path.GetFileName(Me.PatternsFilePath)
        Else
            Me.Text = "Equation Patterns: default patterns"
        End If

        'set tab order
        Dim tom As New TabOrderManager(Me)
        ' Tab order is assigned across each row first, so Tab moves left to right before moving
        ' down.
        tom.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)

    End Sub

    ''' <summary>
    ''' Runs after the constructor. It places the window, fills the grid, clears the dirty flag and
    ''' only then unblocks grid events, so the initial load never marks the document as changed.
    ''' </summary>
    Private Sub PatternsEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set the form location.
        If FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = 0 Then
            ' A saved Left of 0 is treated as no saved position. The editor is then offset 50
            ' pixels right and down from the workspace; a workspace at 100,200 puts the editor at
            ' 150,250.
            Me.Left = CType(FormWorkspace, Form).Left + 50
            Me.Top = CType(FormWorkspace, Form).Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top
        End If
        ' Height and width always come from settings, even when the position does not.
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width

        ' Copy the data to the grid
        CollectionToGrid()

        ' Set form focus
        TextBoxPattern.Focus()

        ' Set the document status as unchanged.
        DocumentIsChanged(False)

        m_blockGridEvents = False

    End Sub

    ''' <summary>
    ''' Closing is cancelled when the user cancels the save prompt or when a requested save fails.
    ''' Only an OK result copies the grid into Patterns, which is how the caller receives the edits.
    ''' </summary>
    Private Sub PatternsEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Check to see if it is OK to close.
        If OkToClose() Then
            e.Cancel = False
            If Me.DialogResult = DialogResult.OK Then GridToCollection()
        Else
            e.Cancel = True
        End If

        ' Save the form size.
        If Me.WindowState = FormWindowState.Normal Then
            ' Bounds are stored only in the normal window state, so a maximized or minimized
            ' window does not overwrite the remembered size. This block runs even when the close
            ' was cancelled above.
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.MultipleOperationsPatternsEditorLocationSize.Top = Me.Top
        End If

    End Sub

#Region " Region: Grid handlers "

    Private Sub AddToDataGrid(ByVal value As String)

        ' Add the item to the grid.
        Dim newRow As DevComponents.DotNetBar.SuperGrid.GridRow = SuperGridControl1.PrimaryGrid.NewRow
        newRow.Cells("GridColumnActive").Value = True
        newRow.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(newRow)

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from Patterns in collection order, keeping each item's Active flag and
    ''' template text. The method always ends with grid events unblocked, whatever the flag was on
    ''' entry.
    ''' </summary>
    Private Sub CollectionToGrid()

        ' Clear the grid before adding data.
        SuperGridControl1.PrimaryGrid.Rows.Clear()

        ' Blocking starts after the clear, so it shields only the value assignments of the new
        ' rows.
        m_blockGridEvents = True

        ' Loop through the collection, adding the data.
        Dim newRow As DevComponents.DotNetBar.SuperGrid.GridRow
        Dim item As PatternItem
        For i As Integer = 0 To Patterns.Count - 1
            item = Patterns.Item(i)
            newRow = SuperGridControl1.PrimaryGrid.NewRow
            newRow.Cells("GridColumnActive").Value = item.Active
            newRow.Cells("GridColumnTemplate").Value = item.Value
            SuperGridControl1.PrimaryGrid.Rows.Add(newRow)
        Next

        m_blockGridEvents = False

    End Sub

    ''' <summary>
    ''' Builds a fresh collection from the grid and swaps it into Patterns. Rows whose template is
    ''' empty or only spaces are dropped; for example, rows "v + n", "   " and "n * v" give a
    ''' two-item collection. The template is stored untrimmed. The Active cell goes through CBool,
    ''' so a Nothing value becomes False.
    ''' </summary>
    Private Sub GridToCollection()

        ' Prepare to read the grid.
        Dim row As DevComponents.DotNetBar.SuperGrid.GridRow
        Dim newPatterns As New MyCollections.TCollection(Of PatternItem)
        Dim item As PatternItem

        ' Loop through the grid, adding the data to the collection.
        For r As Integer = 0 To SuperGridControl1.PrimaryGrid.Rows.Count - 1
            row = CType(SuperGridControl1.PrimaryGrid.Rows(r), DevComponents.DotNetBar.SuperGrid.GridRow)
            If Not Convert.ToString(row.Cells("GridColumnTemplate").Value).Trim = String.Empty Then
                item = New PatternItem
                item.Active = CBool(row.Cells("GridColumnActive").Value)
                item.Value = CStr(row.Cells("GridColumnTemplate").Value)
                newPatterns.Add(item)
            End If
        Next

        Me.Patterns = newPatterns

    End Sub

#End Region

#End Region

#Region " Region: Application Integration "

    ''' <summary>
    ''' Opens the Patterns_Editor topic in the help file, whose name is appended to the
    ''' application's startup folder.
    ''' </summary>
    Private Sub PatternsEditor_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

        ' Show the Help file.
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.Topic, "/Patterns_Editor.htm")

    End Sub

    ''' <summary>
    ''' The only place that changes the dirty flag. Enabling Save only when something changed is how
    ''' the ribbon shows that there is unsaved work.
    ''' </summary>
    Private Sub DocumentIsChanged(ByVal isChanged As Boolean)

        ' Set the document changed boolean and enable the save button.
        m_documentIsChanged = isChanged
        RadButtonElementSave.IsEnabled = isChanged

    End Sub

#End Region

#Region " Region: Ribbon Bar Methods "

    ''' <summary>
    ''' Caps the ribbon height at 80 and each group at 72 with 4-pixel side padding, then removes
    ''' group borders and captions and attaches tips and shortcuts. Save starts disabled until
    ''' DocumentIsChanged enables it.
    ''' </summary>
    Private Sub PrepareRibbonBar()

        ' Manually set the max size of the bar using a Size property.
        RadRibbonBar1.RibbonBarElement.MaxSize = New System.Drawing.Size(0, 80)

        ' Loop through the groups, setting max sizes and ridding Metro borders.
        Dim rbg As Telerik.WinControls.UI.RadRibbonBarGroup = Nothing
        For Each rpvi As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs()
            For Each rbi As Telerik.WinControls.RadItem In rpvi.Items
                If TypeOf rbi Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    rbg = CType(rbi, Telerik.WinControls.UI.RadRibbonBarGroup)
                    rbg.MaxSize = New System.Drawing.Size(0, 72)
                    rbg.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
                End If
            Next
        Next

        ' Disable save until data needs saving.
        RadButtonElementSave.IsEnabled = False

        ' Remove the borders.
        RemoveRibbonGroupBorders()
        RemoveRibbonGroupCaptions()

        ' Add the screen tips and shortcuts
        AddScreenTipsAndShortcuts()

    End Sub

    ''' <summary>
    ''' Cancelling every request means ribbon key tips are never shown.
    ''' </summary>
    Private Sub RadRibbonBar1_KeyTipShowing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing

        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Only New, Open and Save get keyboard shortcuts (Ctrl+N, Ctrl+O and Ctrl+S). Save As and
    ''' Remove Row(s) get screen tips only.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()

        ' New
        Dim screenTip As New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "New (Ctrl+N)"
        screenTip.MainTextLabel.Text = "Create a new pattern collection."
        RadButtonElementNew.ScreenTip = screenTip
        RadButtonElementNew.Shortcuts.Add(New Telerik.WinControls.RadShortcut(Keys.Control, Keys.N))

        ' Open
        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Open (Ctrl+O)"
        screenTip.MainTextLabel.Text = "Open an existing pattern collection."
        RadButtonElementOpen.ScreenTip = screenTip
        RadButtonElementOpen.Shortcuts.Add(New Telerik.WinControls.RadShortcut(Keys.Control, Keys.O))

        ' Save
        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Save (Ctrl+S)"
        screenTip.MainTextLabel.Text = "Save the active pattern collection."
        RadButtonElementSave.ScreenTip = screenTip
        RadButtonElementSave.Shortcuts.Add(New Telerik.WinControls.RadShortcut(Keys.Control, Keys.S))

        ' Save As
        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Save As"
        screenTip.MainTextLabel.Text = "Save the active pattern collection with a specified file name."
        RadButtonElementSaveAs.ScreenTip = screenTip

        ' Remove Row(s)
        screenTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        screenTip.CaptionLabel.Text = "Remove Row(s)"
        screenTip.MainTextLabel.Text = "Remove the selected row or rows."
        RadButtonElementRemoveRow.ScreenTip = screenTip

    End Sub

    ''' <summary>
    ''' Sets the tip delay to 400 and prepares each tip with the form's font, so tips match the
    ''' 9-point message font set in the constructor.
    ''' </summary>
    Private Sub RadRibbonBar1_ScreenTipNeeded(ByVal sender As Object, ByVal e As Telerik.WinControls.ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded

        ' Extend the display of the ScreenTip.
        e.Delay = 400

        ' Prepare the ScreenTip's font.
        Dim screenTip As Telerik.WinControls.UI.RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, Telerik.WinControls.UI.RadOffice2007ScreenTipElement)
        If screenTip IsNot Nothing Then
            screenTip.PrepareRadScreenTip(Font)
        End If

    End Sub

    ''' <summary>
    ''' Relies on each ribbon group keeping its border primitive at child index 2; setting that
    ''' border's bottom width to 0 hides the line under the group. If the child layout differs, the
    ''' cast throws.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()

        ' Remove borders for ribbon bar groups in each tab.
        Dim group As Telerik.WinControls.UI.RadRibbonBarGroup
        For Each rpvi As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs()
            For Each rbi As Telerik.WinControls.RadItem In rpvi.Items
                If TypeOf rbi Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    group = CType(rbi, Telerik.WinControls.UI.RadRibbonBarGroup)
                    CType(group.GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Expects child index 1 of each group to be the caption layout panel. The caption is switched
    ''' off while the panel itself stays visible.
    ''' </summary>
    Private Sub RemoveRibbonGroupCaptions()

        ' Remove captions for ribbon bar groups in each tab.
        Dim group As Telerik.WinControls.UI.RadRibbonBarGroup
        For Each rpvi As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs()
            For Each rbi As Telerik.WinControls.RadItem In rpvi.Items
                If TypeOf rbi Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    group = CType(rbi, Telerik.WinControls.UI.RadRibbonBarGroup)
                    CType(group.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel).ShowCaption = False
                    group.GetChildAt(1).Visibility = Telerik.WinControls.ElementVisibility.Visible
                End If
            Next
        Next

    End Sub

#End Region

#Region " Region: Ribbon Bar Event Handlers "

    ''' <summary>
    ''' The ribbon buttons only forward to the file and row methods below, which keeps click and
    ''' shortcut behaviour in one place.
    ''' </summary>
    Private Sub RadButtonElementNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub

    Private Sub RadButtonElementOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementOpen.Click
        OpenCollectionDialog()
    End Sub

    Private Sub RadButtonElementSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementSave.Click
        SaveCollection()
    End Sub

    Private Sub RadButtonElementSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementSaveAs.Click
        SaveCollectionAs()
    End Sub

    Private Sub RadButtonElementRemoveRow_Click(sender As Object, e As EventArgs) Handles RadButtonElementRemoveRow.Click
        DeleteSelectedRows()
    End Sub

#End Region

#Region " Region: File Methods "

    ''' <summary>
    ''' Checks for unsaved changes first, so cancelling that prompt leaves the current collection
    ''' untouched. The path and title change only when OpenCollection returns True; a file that is
    ''' rejected in favour of the defaults keeps the title set by FileCannotBeOpened.
    ''' </summary>
    Private Sub OpenCollectionDialog()

        If Not OkToClose() Then Exit Sub

        ' Create the OpenFileDialog to request a file name. Default to the data folder.
        Dim fileName As String = String.Empty
        Dim openDialog As New OpenFileDialog
        openDialog.ValidateNames = True
        openDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        openDialog.Filter = "Patterns Collection (*.xml)|*.xml"
        If openDialog.ShowDialog = DialogResult.OK Then
            fileName = openDialog.FileName
            If fileName Is Nothing Then Exit Sub
        Else
            Exit Sub
        End If
        openDialog.Dispose()

        ' Pause for events.
        Utilities.PauseForEvents(100)

        ' Display the hourglass cursor.
        Cursor = Cursors.WaitCursor

        ' Do the open.
        m_blockGridEvents = True
        ' Events stay blocked across the load. Afterwards, DocumentIsChanged(False) clears any
        ' change flag raised while the grid was refilled.
        If OpenCollection(fileName) Then

            ' Data was loaded, so this act as a save.
            DocumentIsChanged(False)
            PatternsFilePath = fileName
            Me.Text = "Equation Patterns: " & System.IO.Path.GetFileName(PatternsFilePath)

        End If
        m_blockGridEvents = False

        ' Restore the cursor.
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Expects a document whose file-type marker matches EquationsIPatterns and whose Patterns
    ''' element holds one child per pattern, in the layout SaveCollection writes. It returns False,
    ''' after FileCannotBeOpened, when the file cannot be loaded or is of another type. Existing
    ''' Patterns are cleared only after both checks pass, so a rejected file leaves them as they
    ''' were.
    ''' </summary>
    Private Function OpenCollection(ByVal filePath As String) As Boolean

        ' Get the XML doc.
        Dim XMLDoc As New XmlDocument
        XMLDoc = EquationsIUtilities.GetXmlDocument(filePath)
        If XMLDoc Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If

        ' Check the document type.
        Dim nav As XPathNavigator = XMLDoc.CreateNavigator
        If Not XmlUtilities.DataFileTypeIsMatch(nav, "EquationsIPatterns") Then
            FileCannotBeOpened()
            Return False
        End If

        ' Get the data.
        ' Clear the patterns collection
        Patterns.Clear()

        ' Set the XPathNavigator and process the XML.
        nav = XMLDoc.CreateNavigator
        Dim iterator1 As XPathNodeIterator
        ' The search includes the starting node and uses the same namespace the writer puts on the
        ' Patterns element. The first match is taken, and its element children are read in
        ' document order.
        iterator1 = nav.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator1.Count > 0 Then
            Dim pattern As PatternItem
            Dim active As Boolean
            Do While iterator1.MoveNext
                pattern = New PatternItem
                ' Elements without attributes are skipped. Attributes are read by position, not by
                ' name: the first is parsed with Boolean.TryParse, which accepts True or False in
                ' any letter case and otherwise leaves Active unchanged, and the second becomes
                ' the template.
                If iterator1.Current.HasAttributes Then
                    iterator1.Current.MoveToFirstAttribute()
                    'read the active attribute - convert from true/false string to boolean to native boolean
                    If Boolean.TryParse(iterator1.Current.Value, active) Then
                        pattern.Active = active
                    End If
                    iterator1.Current.MoveToNextAttribute()
                    pattern.Value = iterator1.Current.Value
                    Patterns.Add(pattern)
                    ' Moving back to the element puts the iterator where its next MoveNext can
                    ' advance to the following sibling.
                    iterator1.Current.MoveToParent()
                End If
            Loop
        End If

        ' Refills the grid from the freshly read collection; the caller clears the dirty flag
        ' afterwards.
        CollectionToGrid()

        Return True

    End Function

    ''' <summary>
    ''' Offers to replace the collection with the default patterns. On Yes the grid is refilled and
    ''' the path is cleared, so a later Save goes through SaveCollectionAs to ask for a file name.
    ''' On No nothing changes and the grid keeps what it showed before.
    ''' </summary>
    Private Sub FileCannotBeOpened()

        Dim result As DialogResult = Utilities.ShowWarningMessageYesNo("The equations patterns data file cannot be opened. It may be corrupt or is not an equations patterns file. " & vbCrLf & _
                                                                       "Do you want to load a default set of patterns?")

        If result = Windows.Forms.DialogResult.Yes Then

            Patterns = EquationsIUtilities.GetDefaultPatterns()
            CollectionToGrid()
            Me.Text = "default patterns"
            Me.PatternsFilePath = String.Empty

        End If

    End Sub

    ''' <summary>
    ''' Returns True when nothing is unsaved or the user chooses to discard the changes. Yes saves
    ''' first and allows the action only if the save succeeds, so cancelling the Save As dialog
    ''' keeps the current document. The final Return True covers any result outside the three cases.
    ''' </summary>
    Private Function OkToClose() As Boolean

        ' Check to see if we need to save.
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

    ''' <summary>
    ''' Clears only the grid rows and the bound path; Patterns is not touched here and is rebuilt
    ''' from the grid on the next save or OK close. Because the path is now empty, the next Save
    ''' asks for a file name.
    ''' </summary>
    Private Sub NewCollection()

        If Not OkToClose() Then Exit Sub

        Cursor = Cursors.WaitCursor
        m_blockGridEvents = True

        ' Clear the grid.
        SuperGridControl1.PrimaryGrid.Rows.Clear()
        DocumentIsChanged(False)
        PatternsFilePath = String.Empty
        Me.Text = "Patterns"

        m_blockGridEvents = False
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes to the bound file, or asks for one through SaveCollectionAs when no path is set. It
    ''' returns True only after a successful write; otherwise the function ends without a Return and
    ''' yields the Boolean default, False.
    ''' </summary>
    Private Function SaveCollection() As Boolean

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

    End Function

    ''' <summary>
    ''' The chosen path is stored in PatternsFilePath before writing, so it stays bound even if the
    ''' write then fails. The dialog proposes the name "defined variable equation patterns", adds
    ''' the .xml extension and asks before overwriting an existing file.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then Return False

        ' Ask the user for a file name for the file to save.
        Dim saveDialog As New SaveFileDialog
        saveDialog.AddExtension = True
        saveDialog.ValidateNames = True
        saveDialog.OverwritePrompt = True
        saveDialog.DefaultExt = ".xml"
        saveDialog.FileName = "defined variable equation patterns"
        saveDialog.Filter = "Patterns Collection (*.xml)|*.xml"
        saveDialog.InitialDirectory = FileUtilities.AcquireDataDirectory()
        If saveDialog.ShowDialog = DialogResult.OK Then
            If saveDialog.FileName Is Nothing Then Return False
            PatternsFilePath = saveDialog.FileName
        Else
            Return False
        End If
        saveDialog.Dispose()

        ' Pause for events.
        Utilities.PauseForEvents(100)

        ' Save the file. 
        If SaveCollection(PatternsFilePath) Then
            Me.Text = "Equation Defined Variable Patterns: " & System.IO.Path.GetFileName(PatternsFilePath)
            DocumentIsChanged(False)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Commits any open cell edit, then rebuilds Patterns from the grid, so text still in the
    ''' editor is included and blank rows are dropped from the file. The output is indented UTF-16
    ''' XML: three header comments, a PatternCollection root carrying the application info, then a
    ''' Patterns element with one pattern element per item. IO and access errors show a warning and
    ''' return False. The Finally block releases the writer and the stream on every path.
    ''' </summary>
    Private Function SaveCollection(ByVal filePath As String) As Boolean

        If SuperGridControl1.ActiveCell IsNot Nothing Then SuperGridControl1.ActiveCell.EndEdit()
        GridToCollection()

        Dim fs As System.IO.FileStream = Nothing
        Dim writer As XmlWriter = Nothing

        Try
            ' Attempt to open the data file.
            fs = FileUtilities.OpenFileStreamWrite(filePath, False)
            ' OpenFileStreamWrite reports failure by returning Nothing, which ends the save as
            ' failed; the Finally block still runs.
            If fs Is Nothing Then
                Return False
            End If

            ' Create the XML.
            ' Be sure the most current edits are added to the grid and then to the collection.
            SuperGridControl1.Update()
            writer = New XmlTextWriter(fs, System.Text.Encoding.Unicode)
            With CType(writer, XmlTextWriter)
                .Formatting = Formatting.Indented
                .Indentation = 4
            End With
            writer.WriteStartDocument()
            writer.WriteComment(My.Resources.TextCompanyWebsite)
            writer.WriteComment(My.Resources.TextCompanyEmail)
            writer.WriteComment(My.Resources.MessageXMLWarning)
            writer.WriteStartElement("PatternCollection", "http://www.zallalor.com")
            XmlUtilities.WriteApplicationInfo(writer, "EquationsIPatterns")
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each pattern As PatternItem In Patterns
                writer.WriteStartElement("pattern")
                ' CStr writes True or False, which OpenCollection reads back with
                ' Boolean.TryParse; for example, an active item "v + n" is written as pattern
                ' active="True" value="v + n".
                writer.WriteAttributeString("active", CStr(pattern.Active))
                writer.WriteAttributeString("value", pattern.Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Flush()
            writer.Close()

            Return True

        Catch ex As System.IO.IOException
            Utilities.ShowWarningMessage("Patterns file could not be saved. Reason: " & ex.Message)
        Catch ex As UnauthorizedAccessException
            Utilities.ShowWarningMessage("Patterns file could not be saved. Reason: " & ex.Message)
        Finally
            If writer IsNot Nothing Then
                writer.Dispose()
                writer = Nothing
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
                fs = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Refuses the save with a message when the grid has no rows or when every template cell is
    ''' blank or only spaces. One non-blank template is enough: rows "  " and "v * n" pass, while
    ''' rows "" and "   " do not.
    ''' </summary>
    Private Function CheckForData() As Boolean

        ' Check for data.
        Dim hasData As Boolean
        If SuperGridControl1.PrimaryGrid.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        Else

            ' Check for a value in the template column.
            For Each row As DevComponents.DotNetBar.SuperGrid.GridRow In SuperGridControl1.PrimaryGrid.Rows
                If Convert.ToString(row.Cells("GridColumnTemplate").Value).Trim <> String.Empty Then
                    hasData = True
                    Exit For
                End If
            Next

            If Not hasData Then
                Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
                Return False
            End If

        End If

        Return True

    End Function

#End Region

#Region " Region: Grid Events - Active "

    ''' <summary>
    ''' Focusing the pattern box makes it the target of the context menu.
    ''' </summary>
    Private Sub TextBoxTemplate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles TextBoxPattern.GotFocus

        CurrentTextBox = TextBoxPattern

    End Sub

    ''' <summary>
    ''' When a grid cell starts editing with a text box editor, that editor becomes the context menu
    ''' target. Other editor types leave the previous target in place.
    ''' </summary>
    Private Sub SuperGridControl1_BeginEdit(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridEditEventArgs) Handles SuperGridControl1.BeginEdit

        ' Set the CurrentTextBox variable.
        If TypeOf e.EditControl Is TextBox Then
            CurrentTextBox = CType(e.EditControl, TextBox)
        End If

    End Sub

    ''' <summary>
    ''' Column index 1 holds the template, so a click there previews that row's text. Preview itself
    ''' handles a blank template.
    ''' </summary>
    Private Sub SuperGridControl1_CellClick(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridCellClickEventArgs) _
        Handles SuperGridControl1.CellClick

        ' Determine the clicked column.
        If e.GridCell.ColumnIndex = 1 Then
            Dim row As DevComponents.DotNetBar.SuperGrid.GridRow = CType(SuperGridControl1.PrimaryGrid.Rows(e.GridCell.RowIndex), DevComponents.DotNetBar.SuperGrid.GridRow)
            Dim pattern As String = Convert.ToString(row.Cells("GridColumnTemplate").Value)
            Preview(pattern)
        End If

    End Sub

    ''' <summary>
    ''' Any edit to a cell marks the document as changed, unless m_blockGridEvents is set during a
    ''' fill from code.
    ''' </summary>
    Private Sub SuperGridControl1_CellValueChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged

        ' Set the document status as changed.
        If m_blockGridEvents Then Exit Sub
        DocumentIsChanged(True)

    End Sub

    Private Sub SuperGridControl1_RowAdded(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridRowAddedEventArgs) _
        Handles SuperGridControl1.RowAdded

    End Sub

    Private Sub SuperGridControl1_RowDeleted(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperGrid.GridRowDeletedEventArgs) _
        Handles SuperGridControl1.RowDeleted

    End Sub

    ''' <summary>
    ''' Confirmation is asked before the selection is checked. Rows are removed starting from the
    ''' last selected entry, so entries not yet visited keep their positions if the selection
    ''' shrinks as rows go.
    ''' </summary>
    Private Sub DeleteSelectedRows()

        Dim result As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")

        If result = Windows.Forms.DialogResult.Yes Then

            Dim selectedRows As DevComponents.DotNetBar.SuperGrid.SelectedElementCollection = SuperGridControl1.PrimaryGrid.GetSelectedRows()

            If selectedRows.Count = 0 Then
                Exit Sub
            End If

            Dim row As DevComponents.DotNetBar.SuperGrid.GridRow = Nothing

            For x As Integer = selectedRows.Count - 1 To 0 Step -1

                row = CType(selectedRows(x), DevComponents.DotNetBar.SuperGrid.GridRow)
                SuperGridControl1.PrimaryGrid.Rows.Remove(row)

            Next

            ' Row removal sets the dirty flag directly; CellValueChanged does not report it.
            DocumentIsChanged(True)

        End If

    End Sub

    ''' <summary>
    ''' Select Case True runs the first Case whose condition is True, which makes this an
    ''' allow-list. Control keys such as Backspace, the letters v, n, d and e, the operators - + *
    ''' /, the three bracket pairs and the space pass through. Any other key, such as the digit 3 or
    ''' the letter y, is marked handled so it never reaches the text box, and a warning is shown.
    ''' </summary>
    Private Shared Sub CheckCharacter(ByVal e As KeyPressEventArgs)

        ' Allow only equation pattern characters.
        Select Case CBool(True)
            Case CBool(Char.IsControl(e.KeyChar))
                e.Handled = False
            Case CBool(e.KeyChar = "v")
                e.Handled = False
            Case CBool(e.KeyChar = "n")
                e.Handled = False
            Case CBool(e.KeyChar = "d")
                e.Handled = False
            Case CBool(e.KeyChar = "e")
                e.Handled = False
            Case CBool(e.KeyChar = "-")
                e.Handled = False
            Case CBool(e.KeyChar = "+")
                e.Handled = False
            Case CBool(e.KeyChar = "*")
                e.Handled = False
            Case CBool(e.KeyChar = "/")
                e.Handled = False
            Case CBool(e.KeyChar = "(")
                e.Handled = False
            Case CBool(e.KeyChar = ")")
                e.Handled = False
            Case CBool(e.KeyChar = "[")
                e.Handled = False
            Case CBool(e.KeyChar = "]")
                e.Handled = False
            Case CBool(e.KeyChar = "{")
                e.Handled = False
            Case CBool(e.KeyChar = "}")
                e.Handled = False
            Case CBool(e.KeyChar = " ")
                e.Handled = False
            Case Else
                e.Handled = True
                Utilities.ShowWarningMessage(My.Resources.MessageInvalidCharacter)
        End Select

    End Sub

    Private Sub CheckCell(ByVal sender As System.Object,
              ByVal e As System.Windows.Forms.KeyPressEventArgs)

        CheckCharacter(e)

    End Sub

#End Region

#Region " Region: Grid Events - Parameter Values "

    ''' <summary>
    ''' The trimmed text is added only if IsValidPattern accepts it. The text box keeps its content
    ''' after adding, so similar patterns can be built from it.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

        Dim template As String = TextBoxPattern.Text.Trim

        If EquationDefinedVariableUtilities.IsValidPattern(template) Then

            AddToDataGridView(template)

            DocumentIsChanged(True)

        End If

    End Sub

    Private Sub ButtonClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClear.Click

        ' Clear the pattern text box.
        TextBoxPattern.Clear()

    End Sub

    ''' <summary>
    ''' Each pattern added here starts active. The method does not set the dirty flag, so its
    ''' callers call DocumentIsChanged(True) afterwards.
    ''' </summary>
    Private Sub AddToDataGridView(ByVal value As String)

        ' Add the item to the grid.
        Dim newRow As DevComponents.DotNetBar.SuperGrid.GridRow = SuperGridControl1.PrimaryGrid.NewRow
        newRow.Cells("GridColumnActive").Value = True
        newRow.Cells("GridColumnTemplate").Value = value
        SuperGridControl1.PrimaryGrid.Rows.Add(newRow)

    End Sub

#End Region

#Region " Region: TextBox Events "

    Private Sub TextBoxPattern_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxPattern.KeyPress

        ' Prevent non-template characters from entering in the template text box.
        CheckCharacter(e)

    End Sub

    ''' <summary>
    ''' Enter follows the same logic as the Add button, so a pattern can be added without leaving
    ''' the keyboard.
    ''' </summary>
    Private Sub TextBoxPattern_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
 Handles TextBoxPattern.KeyDown

        If e.KeyCode = Keys.Enter Then
            'Interpret the enter key as the desire to add the pattern to the grid
            Dim template As String = TextBoxPattern.Text.Trim
            If EquationDefinedVariableUtilities.IsValidPattern(template) Then
                AddToDataGridView(template)
                DocumentIsChanged(True)
            End If
        End If

    End Sub

#End Region

#Region " Region: Template Checkbox (Activate Items) "

    ''' <summary>
    ''' Applies the check box state to the active cell of every row currently in the grid. Rows
    ''' added later still start active.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged

        'dim state of the checkbox
        Dim checkedState As Boolean = CheckBoxSelect.Checked

        ' Set the check box value for each item based on the checkbox.
        For Each row As DevComponents.DotNetBar.SuperGrid.GridRow In SuperGridControl1.PrimaryGrid.Rows
            row.Cells("GridColumnActive").Value = checkedState
        Next

    End Sub

#End Region

#Region " Region: Add Formula Tags to TextBox - Events "

    ''' <summary>
    ''' Replaces the current selection, or inserts at the caret, with the tag followed by a space,
    ''' then returns focus to the box so typing can continue. For example, with "v " and the caret
    ''' at the end, the + button gives "v + ".
    ''' </summary>
    Private Sub InsertFormulaTag(ByVal formulaTag As String)

        TextBoxPattern.SelectedText = formulaTag & " "
        TextBoxPattern.SelectionStart = TextBoxPattern.SelectionStart
        TextBoxPattern.Focus()

    End Sub

    Private Sub ButtonVariable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonVariable.Click
        InsertFormulaTag("v")
    End Sub

    Private Sub ButtonIntegerNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIntegerNumber.Click
        InsertFormulaTag("n")
    End Sub

    Private Sub ButtonDecimalNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDecimalNumber.Click
        InsertFormulaTag("d")
    End Sub

    Private Sub ButtonExponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExponent.Click
        InsertFormulaTag("e")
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

    Private Sub ButtonBracketLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBracketLeft.Click
        InsertFormulaTag("[")
    End Sub

    Private Sub ButtonBracketRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBracketRight.Click
        InsertFormulaTag("]")
    End Sub

    Private Sub ButtonFractionalDivision_Click(ByVal sender As Object, ByVal e As EventArgs) _
Handles ButtonFractionalDivision.Click
        ' Inserts the whole fraction skeleton "{ }/{ } " in one step; CheckCharacter also allows
        ' braces, so the user can type them by hand.
        InsertFormulaTag("{ }/{ }")
    End Sub

#End Region

#Region " Region: Preview - Events "

    Private Sub ButtonPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPreview.Click

        Preview(TextBoxPattern.Text.Trim)

    End Sub

    ''' <summary>
    ''' Blank text gets an info message instead of a preview. A valid pattern opens the checker
    ''' modally with this form's range, decimal, exponent, letter and symbol options. The Using
    ''' block disposes the window once ShowDialog returns.
    ''' </summary>
    Private Sub Preview(ByVal pattern As String)

        If pattern.Trim = String.Empty Then
            Utilities.ShowInfoMessage(Me, "There is no pattern text to check.")
            Exit Sub
        End If

        If EquationDefinedVariableUtilities.IsValidPattern(pattern) Then

            ' Create the window.
            Using window As New EquationsDefinedVariableTemplateChecker

                'get current properties for checking (profile)
                window.TemplateText = pattern
                window.RangeHigh = Me.RangeHigh
                window.RangeLow = Me.RangeLow
                window.DecimalPlaces = Me.DecimalPlaces
                window.MaxDecimalPlaces = Me.MaxDecimalPlaces
                window.Exponents = Me.Exponents
                window.LimitFractionalSolutions = Me.LimitFractionalSolutions
                window.LimitNegativeSolutions = Me.LimitNegativeSolutions
                window.VariableLetter = Me.VariableLetter
                window.PreventConsecutiveSymbols = Me.PreventConsecutiveSymbols
                window.DotForMultiplication = Me.DotForMultiplication

                'preview/test it
                window.ShowDialog()
            End Using

        End If

    End Sub

#End Region

#Region " Region: Context Menu for Cut, Copy, Paste - Events "

    ''' <summary>
    ''' Menu items are enabled to match the target box: Cut and Copy need a selection, Paste needs
    ''' text on the clipboard, and Undo needs something to undo. With no target, or a disposed one,
    ''' the items keep their previous state.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        If Not CurrentTextBox Is Nothing Then
            If Not CurrentTextBox.IsDisposed Then

                ' Cut and copy.
                If CurrentTextBox.SelectionLength = 0 Then
                    CutToolStripMenuItem.Enabled = False
                    CopyToolStripMenuItem.Enabled = False
                Else
                    CutToolStripMenuItem.Enabled = True
                    CopyToolStripMenuItem.Enabled = True
                End If

                ' Paste.
                If ClipboardWrapper.ContainsAnyText() Then
                    PasteToolStripMenuItem.Enabled = True
                Else
                    PasteToolStripMenuItem.Enabled = False
                End If

                'Undo
                If CurrentTextBox.CanUndo Then
                    UndoToolStripMenuItem.Enabled = True
                Else
                    UndoToolStripMenuItem.Enabled = False
                End If

            End If
        End If

    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click

        If CurrentTextBox.CanUndo Then
            CurrentTextBox.Undo()
        End If

    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CutToolStripMenuItem.Click

        CurrentTextBox.Cut()

    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyToolStripMenuItem.Click

        CurrentTextBox.Copy()

    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteToolStripMenuItem.Click

        PasteTextUnformatted()

    End Sub

    ''' <summary>
    ''' Pastes as plain text into the target box, replacing its selection. RTF content is loaded
    ''' into a temporary RichTextBox and its Text is taken, which drops the formatting. If the RTF
    ''' is rejected with an ArgumentException, the clipboard's plain text is used instead. The
    ''' temporary box is disposed on both paths.
    ''' </summary>
    Private Sub PasteTextUnformatted()

        If CurrentTextBox Is Nothing Then
            Exit Sub
        End If

        If ClipboardWrapper.ContainsAnyText Then

            Dim pasteText As String = String.Empty

            Select Case CBool(True)

                ' The clipboard has RTF.
                Case CBool(ClipboardWrapper.ContainsRtf)

                    Dim rtb As New RichTextBox
                    Try
                        rtb.Rtf = ClipboardWrapper.GetRtf
                        pasteText = rtb.Text
                        CurrentTextBox.SelectedText = pasteText
                    Catch ex As System.ArgumentException
                        pasteText = ClipboardWrapper.GetAnyText()
                        CurrentTextBox.SelectedText = pasteText
                    Finally
                        rtb.Dispose()
                    End Try

                    ' The clipboard does not have RTF.
                Case Else
                    pasteText = ClipboardWrapper.GetAnyText()
                    CurrentTextBox.SelectedText = pasteText

            End Select

        End If

    End Sub

#End Region

End Class
End Namespace
