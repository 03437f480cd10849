' Edits a list of compound-interest word-problem templates in a grid. Templates can be loaded from
' and saved to an XML file, and each one can be previewed in a checker dialog. ProblemTemplates is
' copied into the grid when the form opens and when a file is loaded. The grid is then the working
' copy until GridToCollection rebuilds the collection, which happens on save or when the form
' closes with OK. m_documentIsChanged is the shared dirty flag: grid events set it unless
' m_blockGridEvents is on, and OkToClose checks it before New, Open or closing can discard edits.
' The context-menu commands act on whichever text box last took focus or began a grid edit.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace ConsumerMath
Public Class CompoundInterestTemplateEditor
    Inherits ProblemTemplatesEditor

#Region " Variables "
    ''' <summary>
    ''' Read by OkToClose to decide whether to prompt. DocumentIsChanged is the only writer, and it
    ''' also keeps the Save button enabled exactly when this flag is True.
    ''' </summary>
    Private m_documentIsChanged As Boolean
    ''' <summary>
    ''' Raised around code-driven fills and clears of the grid. While it is on, the
    ''' CellValueChanged, RowAdded and RowDeleted handlers return early, so loading a collection is
    ''' not counted as a user edit.
    ''' </summary>
    Private m_blockGridEvents As Boolean
    Private m_myRandom As Random = New Random()
    ''' <summary>
    ''' Target of the Undo, Cut, Copy and Paste menu items. It holds either the template entry box
    ''' or a grid cell's text editor, whichever last got focus or began editing, and stays Nothing
    ''' until one of those happens.
    ''' </summary>
    Dim WithEvents _currentTextBox As TextBox
    ''' <summary>
    ''' The generator settings below are only stored here and copied into the checker dialog by
    ''' CheckTemplate. Nothing in this form assigns them, so unless a caller sets them they keep
    ''' their type defaults: zero, False, an empty string, or the enumeration's zero value.
    ''' </summary>
    Private _principalRangeHigh As Integer
    Private _principalRangeLow As Integer
    Private _rateRangeHigh As Integer
    Private _rateRangeLow As Integer
    Private _rateDecimals As String = String.Empty
    Private _timeRangeHigh As Integer
    Private _timeRangeLow As Integer
    Private _principalDistribution As DistributionEnumeration
    Private _roundPrincipal As Boolean
    Private _principalShowCents As Boolean
    Private _compoundingRates As CompoundingRatesEnumerations
#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting a text box also attaches this form's context menu to it. Every text box routed
    ''' through here therefore shows the same edit menu, which acts on that box.
    ''' </summary>
    Public Property CurrentTextBox() As TextBox
        Get
            Return _currentTextBox
        End Get
        Set(ByVal newTextBox As TextBox)
            _currentTextBox = newTextBox
            _currentTextBox.ContextMenuStrip = Me.ContextMenuStrip1
        End Set
    End Property

    Public Property PrincipalRangeHigh() As Integer
        Get
            Return _principalRangeHigh
        End Get
        Set(ByVal newPrincipalRangeHigh As Integer)
            _principalRangeHigh = newPrincipalRangeHigh
        End Set
    End Property

    Public Property PrincipalRangeLow() As Integer
        Get
            Return _principalRangeLow
        End Get
        Set(ByVal newPrincipalRangeLow As Integer)
            _principalRangeLow = newPrincipalRangeLow
        End Set
    End Property

    Public Property RateRangeHigh() As Integer
        Get
            Return _rateRangeHigh
        End Get
        Set(ByVal newRateRangeHigh As Integer)
            _rateRangeHigh = newRateRangeHigh
        End Set
    End Property

    Public Property RateRangeLow() As Integer
        Get
            Return _rateRangeLow
        End Get
        Set(ByVal newRateRangeLow As Integer)
            _rateRangeLow = newRateRangeLow
        End Set
    End Property

    Public Property RateDecimals() As String
        Get
            Return _rateDecimals
        End Get
        Set(ByVal newRateDecimals As String)
            _rateDecimals = newRateDecimals
        End Set
    End Property

    Public Property TimeRangeHigh() As Integer
        Get
            Return _timeRangeHigh
        End Get
        Set(ByVal newTimeRangeHigh As Integer)
            _timeRangeHigh = newTimeRangeHigh
        End Set
    End Property

    Public Property TimeRangeLow() As Integer
        Get
            Return _timeRangeLow
        End Get
        Set(ByVal newTimeRangeLow As Integer)
            _timeRangeLow = newTimeRangeLow
        End Set
    End Property

    Public Property PrincipalDistribution() As DistributionEnumeration
        Get
            Return _principalDistribution
        End Get
        Set(ByVal newPrincipalDistribution As DistributionEnumeration)
            _principalDistribution = newPrincipalDistribution
        End Set
    End Property

    Public Property RoundPrincipal() As Boolean
        Get
            Return _roundPrincipal
        End Get
        Set(ByVal newRoundPrincipal As Boolean)
            _roundPrincipal = newRoundPrincipal
        End Set
    End Property

    Public Property PrincipalShowCents() As Boolean
        Get
            Return _principalShowCents
        End Get
        Set(ByVal newPrincipalShowCents As Boolean)
            _principalShowCents = newPrincipalShowCents
        End Set
    End Property

    Public Property CompoundingRates() As CompoundingRatesEnumerations
        Get
            Return _compoundingRates
        End Get
        Set(ByVal newCompoundingRates As CompoundingRatesEnumerations)
            _compoundingRates = newCompoundingRates
        End Set
    End Property

#End Region

#Region " Startup and Shutdown Procedures "

    ''' <summary>
    ''' Configures fonts and the ribbon first, then copies the given templates into the grid. Only
    ''' after that fill does it mark the document unchanged, so the initial load never enables Save.
    ''' SetUpColumns runs after the fill and only adds choices to the solve-for editor; the rows
    ''' already hold their display strings.
    ''' </summary>
    Public Sub New(ByVal templates As MyCollections.TCollection(Of WordProblems.WordProblemTemplate), ByVal templatesFilePath As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Use the system message box font.
        Dim f As Font = SystemFonts.MessageBoxFont
        ' Every font here reuses the system message-box face and style at 9 points, except the
        ' template entry box below, which gets 10.5.
        Me.Font = New Font(f.Name, 9, f.Style)
        Me.RadRibbonBar1.Font = New Font(f.Name, 9, f.Style)

        PrepareRibbonBar()

        Me.SuperTooltip1.DefaultFont = New Font(f.Name, 9, f.Style)

        Utilities.PrepareGrid(SuperGridControl1)

        Me.BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter

        Me.TextBoxTemplate.Font = New Font(f.Name, 10.5F, f.Style)

        ' Fill the problem template collection with the data input.
        ProblemTemplates = templates

        ' Fill the document file path with fully verified path only.
        FilePath = FileUtilities.VerifyFilePath(templatesFilePath)

        ' If the file path is blank, then show the file name as "default templates".
        If FilePath <> String.Empty Then
            ' Only the file-name part appears in the caption. For example, a verified path ending
            ' in rates.xml gives the title suffix "rates.xml".
            Me.Text = "Compound Interest Problem Templates:  " & Path.GetFileName(FilePath)
        Else
            Me.Text = "Compound Interest Problem Templates:  default templates"
        End If

        ' Set the combo box to Interest as the default solve for.
        Me.ComboBoxSolveFor.Text = "Interest"

        ' Display the templates collection in the editor.
        CollectionToGrid()

        ' Document is not changed.
        DocumentIsChanged(False)

        ' Set up columns beyond designer abilities.
        SetUpColumns()

        ' Tab order management
        Dim order As TabOrderManager = New TabOrderManager(Me)
        ' Tab order is assigned across each row of controls before moving down. Focus then starts
        ' in the template box.
        order.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
        Me.TextBoxTemplate.Focus()

    End Sub

    ''' <summary>
    ''' A saved Left of 0 is treated as "no stored position", so the window opens 50 pixels right of
    ''' and below the workspace. For example, a workspace at 100,80 places the editor at 150,130.
    ''' The stored height and width are applied in both cases.
    ''' </summary>
    Private Sub CompoundInterestTemplateEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set window height, width, and location.
        If FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Left = 0 Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Width
    End Sub

    ''' <summary>
    ''' OkToClose may prompt, save or veto the close first. Closing with OK copies the grid back
    ''' into ProblemTemplates so the caller sees the edited list; any other result leaves the
    ''' collection as it was last loaded or saved.
    ''' </summary>
    Private Sub CompoundInterestTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If OkToClose() Then
            e.Cancel = False
            If Me.DialogResult = DialogResult.OK Then
                GridToCollection()
            End If
        Else
            e.Cancel = True
        End If

        ' Size and position are stored only while the window is in the normal state, so a
        ' maximized or minimized size is never kept. This runs even when the close was cancelled.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Top = Me.Top
        End If
    End Sub

    ''' <summary>
    ''' Fills the solve-for column's drop-down with five names. Rows store these strings, and
    ''' GridToCollection turns them back into integer codes with GetSolveForInteger. A name added
    ''' here therefore needs a mapping in that method as well.
    ''' </summary>
    Private Sub SetUpColumns()
        Dim col As DevComponents.DotNetBar.SuperGrid.GridColumn = SuperGridControl1.PrimaryGrid.Columns("GridColumnSolveFor")
        Dim combo As DevComponents.DotNetBar.SuperGrid.GridComboBoxExEditControl = Nothing
        combo = CType(col.EditControl, DevComponents.DotNetBar.SuperGrid.GridComboBoxExEditControl)

        combo.Items.Add("Interest")
        combo.Items.Add("Principal")
        combo.Items.Add("Time")
        combo.Items.Add("Rate")
        combo.Items.Add("Balance")

    End Sub

    ''' <summary>
    ''' Shrinks the ribbon to 80 pixels and each group to 72, with 4-pixel side padding. It then
    ''' hides group borders and captions and attaches tips and shortcuts. Save starts disabled until
    ''' an edit enables it through DocumentIsChanged.
    ''' </summary>
    Private Sub PrepareRibbonBar()

        ' make the RibbonBarElement shorter
        Me.RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 80)

        ' Make group heights shorter and set group padding
        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs
            ' Only ribbon groups are resized; any other item on a tab is skipped.
            For Each itm As RadItem In tab.Items
                If (TypeOf itm Is RadRibbonBarGroup) Then
                    Dim group As RadRibbonBarGroup = CType(itm, RadRibbonBarGroup)
                    group.MaxSize = New Size(0, 72)
                    group.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
                End If
            Next
        Next

        ' Disable save at startup
        Me.RadButtonElementSave.IsEnabled = False

        ' Eliminate borders and captions
        RemoveRibbonGroupBorders()
        RemoveRibbonGroupCaptions()

        ' Add screentips and shortcuts
        AddScreenTipsAndShortcuts()

    End Sub

    ''' <summary>
    ''' Cancelling every request keeps the ribbon's key tips from ever being shown.
    ''' </summary>
    Private Sub RadRibbonBar1_KeyTipShowing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing
        e.Cancel = True
    End Sub

#End Region

    ''' <summary>
    ''' Only New, Open and Save receive keyboard shortcuts (Ctrl+N, Ctrl+O, Ctrl+S). Save As and
    ''' Remove Row(s) get screen tips alone.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()

        Dim tip As New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        tip.CaptionLabel.Text = "New (Ctrl+N)"
        tip.MainTextLabel.Text = "Create a new compound interest problem template collection."
        Me.RadButtonElementNew.ScreenTip = tip
        Me.RadButtonElementNew.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.N))

        tip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        tip.CaptionLabel.Text = "Open (Ctrl+O)"
        tip.MainTextLabel.Text = "Open an existing compound interest problem template collection."
        Me.RadButtonElementOpen.ScreenTip = tip
        Me.RadButtonElementOpen.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.O))

        tip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        tip.CaptionLabel.Text = "Save (Ctrl+S)"
        tip.MainTextLabel.Text = "Save the active compound interest problem template collection."
        Me.RadButtonElementSave.ScreenTip = tip
        Me.RadButtonElementSave.Shortcuts.Add(New RadShortcut(Keys.Control, Keys.S))

        tip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        tip.CaptionLabel.Text = "Save As"
        tip.MainTextLabel.Text = "Save the active compound interest problem template collection with a specified file name."
        Me.RadButtonElementSaveAs.ScreenTip = tip

        tip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        tip.CaptionLabel.Text = "Remove Row(s)"
        tip.MainTextLabel.Text = "Remove the selected row or rows."
        Me.RadButtonElementRemoveRow.ScreenTip = tip

    End Sub

    ''' <summary>
    ''' Each tip appears after a 400 ms delay and is laid out with the form's font. Items whose tip
    ''' is not the Office 2007 kind skip the preparation and keep the default handling.
    ''' </summary>
    Private Sub RadRibbonBar1_ScreenTipNeeded(ByVal sender As Object, ByVal e As Telerik.WinControls.ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded
        e.Delay = 400
        Dim tip As Telerik.WinControls.UI.RadOffice2007ScreenTipElement = TryCast(e.Item.ScreenTip, Telerik.WinControls.UI.RadOffice2007ScreenTipElement)
        If tip IsNot Nothing Then
            tip.PrepareRadScreenTip(Me.Font)
        End If
    End Sub

    ''' <summary>
    ''' Relies on a group's child at index 2 being its border primitive; if the element tree
    ''' differs, the CType cast throws. Setting only the bottom width to zero removes the line drawn
    ''' under each group.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()

        Dim group As RadRibbonBarGroup = Nothing
        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs
            For Each itm As RadItem In tab.Items
                If (TypeOf itm Is RadRibbonBarGroup) Then
                    group = CType(itm, RadRibbonBarGroup)
                    ' remove the group border
                    CType(group.GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0F
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Treats child index 1 of each group as its caption layout panel. The caption is switched off
    ''' while the panel itself is kept visible.
    ''' </summary>
    Private Sub RemoveRibbonGroupCaptions()

        Dim group As RadRibbonBarGroup = Nothing
        For Each tab As RibbonTab In Me.RadRibbonBar1.CommandTabs
            For Each itm As RadItem In tab.Items
                If (TypeOf itm Is RadRibbonBarGroup) Then
                    group = CType(itm, RadRibbonBarGroup)
                    CType(group.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel).ShowCaption = False
                    CType(group.GetChildAt(1), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
                End If
            Next
        Next

    End Sub

    Private Sub RadButtonElementNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub

    Private Sub RadButtonElementOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementOpen.Click
        Open()
    End Sub

    Private Sub RadButtonElementSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementSave.Click
        Save()
    End Sub

    Private Sub RadButtonElementSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementSaveAs.Click
        SaveAs()
    End Sub

    Private Sub RadButtonElementRemoveRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonElementRemoveRow.Click
        DeleteSelectedRows()
    End Sub

    ''' <summary>
    ''' Writing each row's Active cell raises CellValueChanged. No block is set here, so toggling
    ''' the box marks the document changed.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim flag As Boolean = CheckBoxSelect.Checked
        For Each g As DevComponents.DotNetBar.SuperGrid.GridRow In SuperGridControl1.PrimaryGrid.Rows
            g.Cells("GridColumnActive").Value = flag
        Next
    End Sub

    Private Sub ButtonCheckTemplate_Click(sender As Object, e As EventArgs) Handles ButtonCheckTemplate.Click
        ' Check the template for errors and display a preview of the results.
        ' Get user input
        Dim template As String = Me.TextBoxTemplate.Text.Trim
        ' The combo box position is passed directly as the solve-for code. Grid rows instead
        ' convert their solve-for text with GetSolveForInteger.
        CheckTemplate(template, Me.ComboBoxSolveFor.SelectedIndex)
    End Sub

    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        ' The trimmed text is added even when blank. A blank row stays in the grid, but
        ' GridToCollection drops it when the collection is rebuilt.
        AddToDataGrid(Me.TextBoxTemplate.Text.Trim(), Me.ComboBoxSolveFor.Text)
        DocumentIsChanged(True)
    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        Me.TextBoxTemplate.Clear()
    End Sub

    Private Sub ButtonInterest_Click(sender As Object, e As EventArgs) Handles ButtonInterest.Click
        InsertTemplateTag("<i>")
    End Sub

    Private Sub ButtonPrincipal_Click(sender As Object, e As EventArgs) Handles ButtonPrincipal.Click
        InsertTemplateTag("<p>")
    End Sub

    Private Sub ButtonTime_Click(sender As Object, e As EventArgs) Handles ButtonTime.Click
        InsertTemplateTag("<t>")
    End Sub

    Private Sub ButtonRate_Click(sender As Object, e As EventArgs) Handles ButtonRate.Click
        InsertTemplateTag("<r>")
    End Sub

    Private Sub ButtonBalance_Click(sender As Object, e As EventArgs) Handles ButtonBalance.Click
        InsertTemplateTag("<b>")
    End Sub

    Private Sub ButtonCompoundPeriod_Click(sender As Object, e As EventArgs) Handles ButtonCompoundPeriod.Click
        InsertTemplateTag("<cp>")
    End Sub

    ''' <summary>
    ''' Replaces the current selection with the tag plus a trailing space, or inserts it at the
    ''' caret when nothing is selected. Consecutive clicks on the principal and rate buttons
    ''' therefore give "&lt;p&gt; &lt;r&gt; ". Focus returns to the box so typing can continue.
    ''' </summary>
    Private Sub InsertTemplateTag(tag As String)
        ' Insert the appropriate template tag at the current cursor position
        Me.TextBoxTemplate.SelectedText = tag & " "
        Me.TextBoxTemplate.SelectionStart = Me.TextBoxTemplate.SelectionStart
        Me.TextBoxTemplate.Focus()
    End Sub

#Region " Methods "

    ''' <summary>
    ''' New rows always start active, whatever the entry box held.
    ''' </summary>
    Private Sub AddToDataGrid(value As String, solveFor As String)
        Dim row As DevComponents.DotNetBar.SuperGrid.GridRow
        row = Me.SuperGridControl1.PrimaryGrid.NewRow
        row.Cells("GridColumnActive").Value = True
        row.Cells("GridColumnSolveFor").Value = solveFor
        row.Cells("GridColumnTemplate").Value = value
        Me.SuperGridControl1.PrimaryGrid.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Rebuilds every grid row from ProblemTemplates, in collection order, with grid events blocked
    ''' during the adds.
    ''' </summary>
    Private Sub CollectionToGrid()

        Me.SuperGridControl1.PrimaryGrid.Rows.Clear()

        m_blockGridEvents = True

        Dim row As DevComponents.DotNetBar.SuperGrid.GridRow
        Dim template As WordProblems.WordProblemTemplate
        For counter = 0 To ProblemTemplates.Count - 1
            template = ProblemTemplates(counter)
            row = Me.SuperGridControl1.PrimaryGrid.NewRow
            row.Cells("GridColumnActive").Value = template.Active
            ' Integer solve-for codes are shown as the names that the solve-for combo editor
            ' lists.
            row.Cells("GridColumnSolveFor").Value = CompoundInterestUtilities.GetSolveForString(template.SolveFor)
            row.Cells("GridColumnTemplate").Value = template.Text
            Me.SuperGridControl1.PrimaryGrid.Rows.Add(row)
        Next

        m_blockGridEvents = False

    End Sub

    ''' <summary>
    ''' Builds a fresh collection and assigns it to ProblemTemplates instead of editing the existing
    ''' one. Rows whose template text trims to empty are skipped, so grid rows "A", "" and "B" give
    ''' a two-template collection. Kept text is stored untrimmed.
    ''' </summary>
    Private Sub GridToCollection()
        Dim row As DevComponents.DotNetBar.SuperGrid.GridRow
        Dim col As New MyCollections.TCollection(Of WordProblems.WordProblemTemplate)
        Dim template As WordProblems.WordProblemTemplate
        For counter = 0 To Me.SuperGridControl1.PrimaryGrid.Rows.Count - 1
            row = CType(Me.SuperGridControl1.PrimaryGrid.Rows(counter), DevComponents.DotNetBar.SuperGrid.GridRow)
            If Convert.ToString(row.Cells("GridColumnTemplate").Value).Trim <> String.Empty Then
                template = New WordProblems.WordProblemTemplate
                template.Active = CBool(row.Cells("GridColumnActive").Value)
                template.SolveFor = CompoundInterestUtilities.GetSolveForInteger(CStr(row.Cells("GridColumnSolveFor").Value))
                template.Text = CStr(row.Cells("GridColumnTemplate").Value)
                col.Add(template)
            End If
        Next
        ProblemTemplates = col
    End Sub

    ''' <summary>
    ''' Makes the entry box the target of the context-menu commands whenever it gets focus.
    ''' </summary>
    Private Sub TextBoxTemplate_GotFocus(sender As Object, e As EventArgs) Handles TextBoxTemplate.GotFocus
        Me.CurrentTextBox = Me.TextBoxTemplate
    End Sub

    ''' <summary>
    ''' Only text-box editors are tracked. Editing a check or combo cell leaves CurrentTextBox
    ''' pointing at the last text box used.
    ''' </summary>
    Private Sub SuperGridControl1_BeginEdit(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridEditEventArgs) Handles SuperGridControl1.BeginEdit
        If TypeOf e.EditControl Is TextBox Then
            Me.CurrentTextBox = CType(e.EditControl, TextBox)
        End If
    End Sub

    ''' <summary>
    ''' Clicking any cell in column index 1 runs the checker on that row's current template and
    ''' solve-for values. The row does not need to have been saved first.
    ''' </summary>
    Private Sub SuperGridControl1_CellClick(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridCellClickEventArgs) Handles SuperGridControl1.CellClick
        ' check data when the preview cell is clicked
        If e.GridCell.ColumnIndex = 1 Then
            Dim row As DevComponents.DotNetBar.SuperGrid.GridRow
            row = CType(Me.SuperGridControl1.PrimaryGrid.Rows(e.GridCell.RowIndex), DevComponents.DotNetBar.SuperGrid.GridRow)
            Dim template As String = Convert.ToString(row.Cells("GridColumnTemplate").Value)
            Dim solveFor As Integer = CompoundInterestUtilities.GetSolveForInteger(CStr(row.Cells("GridColumnSolveFor").Value))
            CheckTemplate(template, solveFor)
        End If
    End Sub

    ''' <summary>
    ''' This handler and the RowAdded and RowDeleted handlers below mark every user edit, added row
    ''' or removed row as a change. The exception is while m_blockGridEvents is set during
    ''' code-driven fills.
    ''' </summary>
    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        If m_blockGridEvents = True Then
            Exit Sub
        End If
        DocumentIsChanged(True)
    End Sub

    Private Sub SuperGridControl1_RowAdded(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridRowAddedEventArgs) Handles SuperGridControl1.RowAdded
        If m_blockGridEvents = True Then
            Exit Sub
        End If
        DocumentIsChanged(True)
    End Sub


    Private Sub SuperGridControl1_RowDeleted(sender As Object, e As DevComponents.DotNetBar.SuperGrid.GridRowDeletedEventArgs) Handles SuperGridControl1.RowDeleted
        If m_blockGridEvents = True Then
            Exit Sub
        End If
        DocumentIsChanged(True)
    End Sub

    ''' <summary>
    ''' The confirmation is asked before the selection is inspected. Answering Yes with nothing
    ''' selected returns without changing anything.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Dim choice As DialogResult = Utilities.ShowQuestionMessageYesNo(Me, "Are you sure you want to delete the selected rows?")
        If choice = Windows.Forms.DialogResult.Yes Then
            Dim selectedRows = Me.SuperGridControl1.PrimaryGrid.GetSelectedRows
            If selectedRows.Count = 0 Then
                Exit Sub
            End If
            Dim row As DevComponents.DotNetBar.SuperGrid.GridRow = Nothing
            ' Rows are removed from the last selected one toward the first. This keeps the
            ' positions of earlier selected rows unchanged while later ones are taken out.
            For counter = selectedRows.Count - 1 To 0 Step -1
                row = CType(selectedRows.Item(counter), DevComponents.DotNetBar.SuperGrid.GridRow)
                Me.SuperGridControl1.PrimaryGrid.Rows.Remove(row)
            Next
            DocumentIsChanged(True)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the dirty flag and the Save button's enabled state in step. Every change of either
    ''' goes through here.
    ''' </summary>
    Private Sub DocumentIsChanged(isChanged As Boolean)
        m_documentIsChanged = isChanged
        Me.RadButtonElementSave.IsEnabled = isChanged
    End Sub

    ''' <summary>
    ''' Only the grid is cleared; ProblemTemplates keeps its old items until GridToCollection next
    ''' rebuilds it from the now-empty grid. OkToClose runs first, so unsaved edits can be saved or
    ''' the action cancelled.
    ''' </summary>
    Private Sub NewCollection()
        If OkToClose() = False Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        m_blockGridEvents = True

        Me.SuperGridControl1.PrimaryGrid.Rows.Clear()

        DocumentIsChanged(False)
        ' A blank path makes the next Save go through SaveAs to ask for a file name.
        FilePath = String.Empty

        ' Unlike a loaded or default collection, a new one gets a title with no file-name suffix.
        Me.Text = "Compound Interest Problem Templates"

        m_blockGridEvents = False

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Asks to keep or discard unsaved edits, then lets the user pick an XML file and loads it. The
    ''' path, title and clean state are updated only when the load succeeds.
    ''' </summary>
    Private Sub Open()
        If OkToClose() = False Then
            Exit Sub
        End If

        Dim selectedPath As String = String.Empty

        Using dialog As New OpenFileDialog
        dialog.ValidateNames = True
        dialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        dialog.Filter = "Compound Interest Template Collection (*.xml)|*.xml"
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            selectedPath = dialog.FileName
            If selectedPath Is Nothing Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        End Using


        ' The short pause lets events left over from the closing dialog run before the grid is
        ' refilled.
        Utilities.PauseForEvents(100)
        Me.Cursor = Cursors.WaitCursor

        ' The block covers OpenCollection and any default set that FileCannotBeOpened loads, so
        ' neither one marks the document changed.
        m_blockGridEvents = True

        ' On failure the current path and changed state stay as they were, unless
        ' FileCannotBeOpened replaced them with defaults.
        If OpenCollection(selectedPath) Then
            DocumentIsChanged(False)
            FilePath = selectedPath
            Me.Text = "Compound Interest Problem Templates: " & Path.GetFileName(selectedPath)
        End If

        m_blockGridEvents = False

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns False for a file that cannot be read or whose type marker differs. In both cases
    ''' FileCannotBeOpened has already offered defaults. Otherwise it replaces ProblemTemplates with
    ''' the file's templates and refills the grid.
    ''' </summary>
    Private Function OpenCollection(filePath As String) As Boolean

        Dim xmlDoc As New XmlDocument
        xmlDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
        If xmlDoc Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If

        Dim xNavDoc As XPath.XPathNavigator
        xNavDoc = xmlDoc.CreateNavigator

        ' Checks the application-info marker that SaveCollection writes with WriteApplicationInfo.
        ' An unreadable or foreign file leaves the function before the current templates are
        ' cleared.
        If XmlUtilities.DataFileTypeIsMatch(xNavDoc, "CompoundInterestProblemTemplates") = False Then
            FileCannotBeOpened()
            Return False
        End If

        ' Empty the present template collection so we can add the ones from
        ' the file.
        ProblemTemplates.Clear()

        Dim nodeIter As XPath.XPathNodeIterator
        xNavDoc = xmlDoc.CreateNavigator
        ' The True argument lets the starting node itself match. The element name and namespace
        ' must be the same ones SaveCollection writes.
        nodeIter = xNavDoc.SelectDescendants("Templates", "http://www.zallalor.com", True)

        ' There's only one 'Templates' node.
        nodeIter.MoveNext()

        ' Now get an iterator for all of its child elements.
        nodeIter = nodeIter.Current.SelectChildren(XPath.XPathNodeType.Element)

        ' Every child element of Templates that has attributes becomes one template. Elements
        ' without attributes are skipped.
        If nodeIter.Count > 0 Then
            Do While nodeIter.MoveNext()
                Dim template As New WordProblems.WordProblemTemplate

                ' Add the data if the element has attributes.
                If nodeIter.Current.HasAttributes = True Then

                    ' The current node pointer is on the Template element now.
                    nodeIter.Current.MoveToFirstAttribute()
                    Dim active As Boolean
                    ' Attributes are read by position, not by name, in the order SaveCollection
                    ' writes them: active, solveFor, text. For example, active="True" solveFor="2"
                    ' gives Active True and SolveFor 2. A value that fails to parse leaves that
                    ' property at the new template's default.
                    If Boolean.TryParse(nodeIter.Current.Value, active) Then
                        template.Active = active
                    End If
                    nodeIter.Current.MoveToNextAttribute()

                    Dim solveFor As Integer
                    If Integer.TryParse(nodeIter.Current.Value, solveFor) Then
                        template.SolveFor = solveFor
                    End If
                    nodeIter.Current.MoveToNextAttribute()

                    template.Text = nodeIter.Current.Value
                    ProblemTemplates.Add(template)

                    ' The current node iterator (nodeIter) will bomb when
                    ' moving to the next element unless this is done.
                    nodeIter.Current.MoveToParent()
                End If
            Loop
        End If

        ' Events are already blocked by Open, so this refill does not mark the document changed.
        CollectionToGrid()

        Return True
    End Function

    ''' <summary>
    ''' Yes swaps in the default templates and clears the path, so the next Save asks for a name. No
    ''' leaves the current templates and grid untouched.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim choices As DialogResult = Utilities.ShowWarningMessageYesNo("The problem templates file cannot be opened. The file may be damaged or is not a problem templates file. " & vbCrLf & vbCrLf & "Do you want to load a default set of templates?")
        If choices = Windows.Forms.DialogResult.Yes Then
            ProblemTemplates = CompoundInterestUtilities.GetDefaultTemplates
            FilePath = String.Empty
            Me.Text = "Compound Interest Problem Templates: default templates"
            CollectionToGrid()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when nothing is unsaved, when the user declines to save, or when a requested
    ''' save succeeds. Cancel, or a save that fails or is cancelled, returns False so the caller
    ''' keeps the current data.
    ''' </summary>
    Private Function OkToClose() As Boolean
        ' This method is called when the form is closed so we can verify close 
        ' with the user.
        Dim choice As DialogResult

        If m_documentIsChanged = False Then
            Return True
        End If

        choice = Utilities.ShowQuestionMessageYesNoCancel(FormWorkspace, My.Resources.MessageSaveChangesToCollection)
        If choice = Windows.Forms.DialogResult.Yes Then
            If Save() Then
                Return True
            Else
                Return False
            End If
        ElseIf choice = Windows.Forms.DialogResult.No Then
            Return True
        ElseIf choice = Windows.Forms.DialogResult.Cancel Then
            Return False
        End If
        ' Any dialog result other than Yes, No or Cancel is treated as permission to continue.
        Return True
        
    End Function

    ''' <summary>
    ''' Refuses when no row holds template text. With no known path it defers to SaveAs; otherwise
    ''' it rewrites the known file. Any path that ends without a Return yields the Boolean default,
    ''' False.
    ''' </summary>
    Private Function Save() As Boolean

        If CheckForData() = False Then
            Return False
        End If

        If FilePath = String.Empty Then

            ' The file path is blank. See if file is saved from SaveAs
            If SaveAs() Then
                DocumentIsChanged(False)
                Return True
            End If

        Else
            ' document has been saved before, save the file
            If SaveCollection(FilePath) Then
                DocumentIsChanged(False)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks for a file name and then writes the grid to it. It returns False when there is no data,
    ''' when the dialog is cancelled, or when the write fails.
    ''' </summary>
    Private Function SaveAs() As Boolean

        If CheckForData() = False Then
            Return False
        End If

        ' grab the file name
        Using dialog As New SaveFileDialog
        dialog.AddExtension = True
        dialog.ValidateNames = True
        dialog.OverwritePrompt = True
        dialog.DefaultExt = ".xml"
        ' A default name is suggested. AddExtension and DefaultExt add .xml when the user types a
        ' name without an extension.
        dialog.FileName = "compound interest problem templates"
        dialog.Filter() = "Compound Interest Templates Collection (*.xml)|*.xml"
        dialog.InitialDirectory = FileUtilities.AcquireDataDirectory
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If dialog.FileName Is Nothing Then
                Return False
            End If
            ' FilePath takes the chosen name before the write is attempted.
            FilePath = dialog.FileName
        Else
            Return False
        End If
        End Using

        ' Let pending events finish.
        Utilities.PauseForEvents(100)

        If SaveCollection(FilePath) Then
            DocumentIsChanged(False)
            Me.Text = "Compound Interest Problem Templates: " & Path.GetFileName(FilePath)
            Return True
        End If


    End Function

    ''' <summary>
    ''' Commits any open cell edit, rebuilds ProblemTemplates from the grid, then writes that
    ''' collection as XML to the given path. Returns False when the stream cannot be opened or an
    ''' I/O or access error occurs.
    ''' </summary>
    Private Function SaveCollection(filePath As String) As Boolean
        ' write the data to the collection XML file
        If Me.SuperGridControl1.ActiveCell IsNot Nothing Then Me.SuperGridControl1.ActiveCell.EndEdit()
        GridToCollection()

        Dim fileStrm As FileStream = Nothing
        Try
            Dim xmlSettings As New XmlWriterSettings
            ' Each attribute is written on its own indented line.
            xmlSettings.NewLineOnAttributes = True
            xmlSettings.Indent = True
            fileStrm = FileUtilities.OpenFileStreamWrite(filePath, False)

            If fileStrm Is Nothing Then
                Return False
            End If

            Me.SuperGridControl1.Update()

            ' The layout is: a root TemplateCollection element, the application info, then a
            ' Templates element with one template element per entry. OpenCollection expects
            ' exactly this.
            Using writer = XmlWriter.Create(fileStrm, xmlSettings)
                writer.WriteStartDocument()

                XmlUtilities.WriteComments(writer)

                ' Start the first element. This is the top of the document hierarchy
                ' and the root of the tree.
                writer.WriteStartElement("TemplateCollection", "http://www.zallalor.com")

                ' Write the application information to signify the file type.
                XmlUtilities.WriteApplicationInfo(writer, "CompoundInterestProblemTemplates")

                ' Start the templates section of the file. This contains the individual templates.
                writer.WriteStartElement("Templates", "http://www.zallalor.com")

                ' Write out each template.
                For Each template In Me.ProblemTemplates
                    writer.WriteStartElement("template")
                    ' CStr on a Boolean gives "True" or "False", which Boolean.TryParse in
                    ' OpenCollection reads back.
                    writer.WriteAttributeString("active", CStr(template.Active))
                    writer.WriteAttributeString("solveFor", CStr(template.SolveFor))
                    writer.WriteAttributeString("text", template.Text)
                    writer.WriteEndElement()
                Next

                ' Close the templates section of the file.
                writer.WriteEndElement()

                ' Close the root of the tree (last element with xmlns tag).
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()

            End Using

            Return True

        Catch ex As IOException
            Utilities.ShowWarningMessage("Templates file could not be saved. Reason: " & ex.Message)
            Return False
        Catch ex As UnauthorizedAccessException
            Utilities.ShowWarningMessage("Templates file could not be saved. Reason: " & ex.Message)
            Return False

        Finally
            Try
                ' An IOException while disposing the stream is swallowed, so it cannot replace the
                ' method's result.
                If fileStrm IsNot Nothing Then fileStrm.Dispose()
            Catch ex As IOException
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Save needs at least one row whose template text is non-blank after trimming. An empty grid
    ''' or all-blank rows show the no-items message and return False.
    ''' </summary>
    Private Function CheckForData() As Boolean
        ' Check if there is any data to save
        If Me.SuperGridControl1.PrimaryGrid.Rows.Count < 1 Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
        Dim blnHasData As Boolean
        For Each row As DevComponents.DotNetBar.SuperGrid.GridRow In Me.SuperGridControl1.PrimaryGrid.Rows()
            If Trim(CStr(row.Cells("GridColumnTemplate").Value)) <> String.Empty Then
                blnHasData = True
                Exit For
            End If
        Next
        If blnHasData = False Then
            Utilities.ShowInfoMessage(My.Resources.MessageNoItemsToSave)
            Return False
        End If
        Return True
    End Function

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Verify the state of the toolstrip items before showing the context menu

        If Me.CurrentTextBox Is Nothing Then
            Exit Sub
        End If
        If Me.CurrentTextBox.IsDisposed Then
            Exit Sub
        End If
        ' Cut and Copy need a selection, Paste needs text on the clipboard, and Undo needs the
        ' text box's undo buffer. When there is no live target box, the items keep their previous
        ' states.
        If Me.CurrentTextBox.SelectionLength = 0 Then
            Me.CutToolStripMenuItem.Enabled = False
            Me.CopyToolStripMenuItem.Enabled = False
        Else
            Me.CutToolStripMenuItem.Enabled = True
            Me.CopyToolStripMenuItem.Enabled = True
        End If

        If ClipboardWrapper.ContainsAnyText Then
            Me.PasteToolStripMenuItem.Enabled = True
        Else
            Me.PasteToolStripMenuItem.Enabled = False
        End If

        If Me.CurrentTextBox.CanUndo Then
            Me.UndoToolStripMenuItem.Enabled = True
        Else
            Me.UndoToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        If Me.CurrentTextBox.CanUndo Then
            Me.CurrentTextBox.Undo()
        End If
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        Me.CurrentTextBox.Cut()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Me.CurrentTextBox.Copy()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        PasteTextUnformatted()
    End Sub

    ''' <summary>
    ''' Inserts clipboard text as plain text, replacing the current selection in CurrentTextBox.
    ''' </summary>
    Private Sub PasteTextUnformatted()

        If CurrentTextBox Is Nothing Then Exit Sub
        If ClipboardWrapper.ContainsAnyText = False Then Exit Sub

        Dim textToPaste As String = String.Empty
        ' If the clipboard contains an Rtf then convert the Rtf to plain text before 
        ' inserting into the text buffer. If it does not contain an Rtf, get all the Text
        ' you can find on the clipboard (the backup plan).

        Dim shouldConvert As Boolean = True

        ' The comparison with a True local makes this branch run exactly when the clipboard holds
        ' RTF.
        If shouldConvert = ClipboardWrapper.ContainsRtf Then

            Using rtb = New RichTextBox

                Try

                    ' Loading the RTF into a throwaway RichTextBox and reading its Text strips all
                    ' formatting.
                    rtb.Rtf = ClipboardWrapper.GetRtf
                    textToPaste = rtb.Text
                    Me.CurrentTextBox.SelectedText = textToPaste

                Catch ex As ArgumentException
                    'unable to convert, just drop back and paste unformatted text
                    textToPaste = ClipboardWrapper.GetAnyText
                    Me.CurrentTextBox.SelectedText = textToPaste

                End Try

            End Using

        Else

            ' paste non-Rtf text
            textToPaste = ClipboardWrapper.GetAnyText
            Me.CurrentTextBox.SelectedText = textToPaste

        End If

    End Sub

    ''' <summary>
    ''' Blank or whitespace-only text shows a message instead of opening the dialog. Otherwise the
    ''' checker receives the template, this form's generator settings and the solve-for code, and it
    ''' is shown modally and disposed when it closes.
    ''' </summary>
    Private Sub CheckTemplate(template As String, solveFor As Integer)
        If template.Trim = String.Empty Then
            Utilities.ShowInfoMessage(Me, "There is no template text to check.")
            Exit Sub
        End If

        Using p As New WordProblems.CompoundInterestTemplateChecker
            p.TemplateText = template
            p.PrincipalRangeHigh = Me.PrincipalRangeHigh
            p.PrincipalRangeLow = Me.PrincipalRangeLow
            p.RateRangeHigh = Me.RateRangeHigh
            p.RateRangeLow = Me.RateRangeLow
            p.RateDecimals = Me.RateDecimals
            p.TimeRangeHigh = Me.TimeRangeHigh
            p.TimeRangeLow = Me.TimeRangeLow
            p.PrincipalDistribution = Me.PrincipalDistribution
            p.RoundPrincipal = Me.RoundPrincipal
            p.PrincipalShowCents = Me.PrincipalShowCents
            p.CompoundingRates = Me.CompoundingRates
            p.SolveFor = solveFor
            p.ShowDialog()
        End Using

    End Sub

#End Region


End Class
End Namespace
