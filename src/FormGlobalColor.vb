' Provides a dialog for reviewing and recoloring 21 kinds of document elements, listed as rows of
' a grid that holds a Change checkbox, an element label and a color. The caller must assign
' MyDocumentColors before the form loads, because Load fills the grid from it. The user picks a
' color in RadColorBox1, which is mirrored into LabelPreview.ForeColor, and the two apply buttons
' copy that preview color into all rows or only the selected rows. Colors and Change flags go back
' to MyDocumentColors and MyGlobalColorApplies only when the form closes with DialogResult.OK. The
' window bounds are restored from and saved to the application settings.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Themes.ColorDialog
Imports Telerik.WinControls.Enumerations

Public Class FormGlobalColor
    ''' <summary>
    ''' Declared WithEvents so m_myColorDialog_Load stays wired to this dialog form once the
    ''' constructor assigns it.
    ''' </summary>
    Private WithEvents m_myColorDialogForm As RadColorDialogForm
    ''' <summary>
    ''' Reassigned in RadGridView1_CellEditorInitialized each time a color cell's editor is set up;
    ''' because it is WithEvents, the Load handler moves to whichever dialog form was assigned last.
    ''' </summary>
    Private WithEvents m_myGridColorDialogForm As RadColorDialogForm
    Private m_myGridCellFont As Font
    Private m_myGridHeaderFont As Font
    Private m_gridRowHighlightColor As Color = FormWorkspace.MetroBaseColorLight1
    ''' <summary>
    ''' Stays Nothing until AddRadGrid creates the grid, and the Handles clauses on the grid
    ''' handlers only take effect once this assignment happens.
    ''' </summary>
    Public WithEvents MyRadGridView1 As Telerik.WinControls.UI.RadGridView = Nothing


    Private _myDocumentColors As DocumentColors
    ''' <summary>
    ''' Created up front so the Change flags can be written on OK even when the caller never assigns
    ''' its own instance.
    ''' </summary>
    Private _myGlobalColorApplies As GlobalColorApplies = New GlobalColorApplies()
    Private _colorNumbering As Color

    Public Sub New()

        InitializeComponent()

        ' The message box font supplies the face and style for every font on the form, and each
        ' use keeps that face while setting its own size.
        Dim tgtFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(tgtFont.Name, 9.0!, tgtFont.Style)
        SuperTooltip1.DefaultFont = New Font(tgtFont.Name, 9.75!, tgtFont.Style)
        Me.BackColor = Color.White

        Me.LabelPreview.Font = New System.Drawing.Font(tgtFont.Name, 24, tgtFont.Style)
        ' Makes sure a shared default editor font exists so that other code can rely on it.
        If FormWorkspace.AppSettings.MyDocumentFonts.DefaultEditorFont Is Nothing Then
            FormWorkspace.AppSettings.MyDocumentFonts.DefaultEditorFont = FontUtilities.GetSafeFont("Segoe UI", 9.75, FontStyle.Regular)
        End If

        ' Order matters: AddRadGrid creates MyRadGridView1, and PrepareRadGrid and AddGridColumns
        ' dereference it, so swapping these calls would throw a null reference.
        AddRadGrid()
        PrepareRadGrid()
        PrepareButtonsAndLabels()

        ' These two fonts are read only inside RadGridView1_ViewCellFormatting, which runs when
        ' the grid paints after the constructor returns, so building them here is early enough.
        m_myGridCellFont = New System.Drawing.Font(tgtFont.Name, 9.0!, tgtFont.Style)
        m_myGridHeaderFont = New System.Drawing.Font(tgtFont.Name, 9.75, tgtFont.Style)

        Dim p As New Padding(0, 0, 4, 0)
        Me.RadColorBox1.ColorBoxElement.ColorBox.Margin = p

        ' The color box's dialog form is configured once here; the grid's color editor gets the
        ' same settings separately in RadGridView1_CellEditorInitialized.
        m_myColorDialogForm = TryCast(Me.RadColorBox1.ColorBoxElement.ColorDialog.ColorDialogForm, RadColorDialogForm)
        If m_myColorDialogForm IsNot Nothing Then
            Dim colorSelector As RadColorSelector = TryCast(m_myColorDialogForm.RadColorSelector, RadColorSelector)
            If colorSelector IsNot Nothing Then
                ' Both this selector and the grid editor's selector point at the same config
                ' location, so custom colors saved in one dialog appear in the other.
                AddHandler colorSelector.CustomColorsConfigLocationNeeded, AddressOf colorSelector_CustomColorsConfigLocationNeeded
            End If
            m_myColorDialogForm.Text = "Colors"
            m_myColorDialogForm.ShowIcon = False
            m_myColorDialogForm.ShowWebColors = True
            m_myColorDialogForm.ShowProfessionalColors = False
            m_myColorDialogForm.ShowBasicColors = True
            m_myColorDialogForm.ShowSystemColors = False
            m_myColorDialogForm.ShowHEXColorValue = False
            m_myColorDialogForm.AllowColorPickFromScreen = False
            m_myColorDialogForm.ShowCustomColors = True
            m_myColorDialogForm.ActiveMode = ColorPickerActiveMode.Basic
        End If
    End Sub
    Private Sub FormFontColorFormat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting the value raises RadColorBox1_ValueChanged, which sets LabelPreview to black as
        ' well, so the apply buttons have a defined color from the start.
        Me.RadColorBox1.Value = Color.Black
        ' Restores the bounds saved by FormGlobalColor_FormClosing from the last time the form
        ' closed in the normal window state.
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Width
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Height
        Me.Left = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Left
        Me.Top = FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Top
        ' Rows are built in Load and not in the constructor, so a caller can create the form,
        ' assign MyDocumentColors, and then show it; a Nothing value at this point throws.
        CreateElementColorRows()
        ' Puts the caret at the end of the color text, with no selection.
        Me.RadColorBox1.ColorBoxElement.TextBoxItem.Select(Me.RadColorBox1.ColorBoxElement.TextBoxItem.TextLength, 0)
        ' Takes the first child control of the color box to be its hosted text box; the empty
        ' ContextMenu replaces that text box's default right-click menu.
        Dim hosted As HostedTextBoxBase = CType(Me.RadColorBox1.Controls(0), HostedTextBoxBase)
        hosted.ContextMenu = New ContextMenu()
    End Sub
    Private Sub FormGlobalColor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Bounds are stored only in the normal state, so a maximized or minimized window does not
        ' overwrite the saved size and position.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.GlobalColorEditorLocationSize.Top = Me.Top
        End If
        ' Grid edits stay local to the grid; a Cancel or any other result leaves MyDocumentColors
        ' and MyGlobalColorApplies as they were.
        If Me.DialogResult = DialogResult.OK Then
            GetElementColorsFromGrid()
        End If
    End Sub
    ''' <summary>
    ''' Builds the grid in code and docks it to fill MyRadPanelGrid; it must run before
    ''' PrepareRadGrid.
    ''' </summary>
    Private Sub AddRadGrid()

        Me.MyRadGridView1 = New Telerik.WinControls.UI.RadGridView()
        Me.MyRadGridView1.Name = "RadGridView1"
        Me.MyRadPanelGrid.Controls.Add(Me.MyRadGridView1)
        Me.MyRadGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Dim tableViewDefinition4 As Telerik.WinControls.UI.TableViewDefinition = New Telerik.WinControls.UI.TableViewDefinition()
        Me.MyRadGridView1.ViewDefinition = tableViewDefinition4
    End Sub
    ''' <summary>
    ''' Locks the grid down to editing the existing rows: no adding, deleting, grouping, filtering,
    ''' clipboard or context menus. MultiSelect stays on so that Apply Selected can act on several
    ''' rows at once.
    ''' </summary>
    Private Sub PrepareRadGrid()
        Me.MyRadGridView1.AutoSizeRows = False
        Me.MyRadGridView1.AllowAddNewRow = False
        Me.MyRadGridView1.AllowDeleteRow = False
        Me.MyRadGridView1.AllowSearchRow = False
        Me.MyRadGridView1.ShowItemToolTips = False
        Me.MyRadGridView1.AllowDragToGroup = False
        Me.MyRadGridView1.EnableGrouping = False
        Me.MyRadGridView1.MultiSelect = True
        Me.MyRadGridView1.EnableFiltering = False
        Me.MyRadGridView1.ShowFilteringRow = False
        Me.MyRadGridView1.ShowHeaderCellButtons = False
        Me.MyRadGridView1.AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill 'Keep the grid fit to width, no need to scroll.
        Me.MyRadGridView1.TableElement.RowHeaderColumnWidth = 32
        CType(Me.MyRadGridView1.GridViewElement, LightVisualElement).DrawBorder = False
        Me.MyRadGridView1.ClipboardCopyMode = Telerik.WinControls.UI.GridViewClipboardCopyMode.Disable
        Me.MyRadGridView1.ClipboardCutMode = Telerik.WinControls.UI.GridViewClipboardCutMode.Disable
        Me.MyRadGridView1.ClipboardPasteMode = Telerik.WinControls.UI.GridViewClipboardPasteMode.Disable
        Me.MyRadGridView1.MasterTemplate.EnableCustomSorting = False
        Me.MyRadGridView1.MasterTemplate.AllowCellContextMenu = False
        Me.MyRadGridView1.MasterTemplate.AllowColumnHeaderContextMenu = False
        Me.MyRadGridView1.MasterTemplate.AllowRowHeaderContextMenu = False

        AddGridColumns()
    End Sub
    Private Sub AddGridColumns()
        ' The Change column has min, max and width all set to 110, so Fill autosizing never
        ' resizes it. Its header checkbox toggles every row's flag, and the flags are read back in
        ' GetElementColorsFromGrid.
        Dim columnChangeCheckbox As New Telerik.WinControls.UI.GridViewCheckBoxColumn()
        columnChangeCheckbox.AllowSort = False
        columnChangeCheckbox.EnableHeaderCheckBox = True
        columnChangeCheckbox.HeaderText = "Change"
        columnChangeCheckbox.MaxWidth = 110
        columnChangeCheckbox.MinWidth = 110
        columnChangeCheckbox.Name = "columnChange"
        columnChangeCheckbox.Width = 110
        Me.MyRadGridView1.Columns.Add(columnChangeCheckbox)

        ' Element labels are read-only because GetElementColorsFromGrid matches on this text to
        ' decide which color property to update.
        Dim columnElement As New Telerik.WinControls.UI.GridViewTextBoxColumn()
        columnElement.AllowSort = True
        columnElement.AllowFiltering = False
        columnElement.HeaderText = "Element"
        columnElement.MinWidth = 80
        columnElement.Name = "columnElement"
        columnElement.ReadOnly = True
        columnElement.Width = 100
        Me.MyRadGridView1.Columns.Add(columnElement)

        ' Cells in this column hold Color values, and editing one opens the color picker editor
        ' configured in RadGridView1_CellEditorInitialized.
        Dim columnColor As New Telerik.WinControls.UI.GridViewColorColumn()
        columnColor.AllowSort = True
        columnColor.AllowFiltering = False
        columnColor.HeaderText = "Color"
        columnColor.MinWidth = 100
        columnColor.Name = "columnColor"
        columnColor.Width = 92
        Me.MyRadGridView1.Columns.Add(columnColor)

        Me.MyRadGridView1.Update()
        Me.MyRadGridView1.Refresh()
    End Sub
    Private Sub PrepareButtonsAndLabels()
        AddScreenTipsAndShortcuts()
    End Sub
    ''' <summary>
    ''' Hooks up the help screen tip shown over RadLabelHelp.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()
        Dim scrTip As Telerik.WinControls.UI.RadOffice2007ScreenTipElement = Nothing

        scrTip = New Telerik.WinControls.UI.RadOffice2007ScreenTipElement
        scrTip.CaptionLabel.Text = "Change Colors Globally"
        scrTip.MainTextLabel.Text = "Here you can change the color for existing elements across the entire document. " & _
            "You can use the color selector to select the desired color and then apply it to all or selected elements. " & _
            "You can also edit the color for each element separately in the grid." & vbCrLf & vbCrLf & _
            "Use the element checkboxes in the Change column to select which elements will be included in the global change." & vbCrLf & vbCrLf & _
            "Tip: Double-click any row header (left side of grid) to apply the color in that row to the color selector."
        RadExtensions.PrepareRadScreenTip(scrTip, Me.Font)
        Me.RadLabelHelp.LabelElement.ScreenTip = scrTip
    End Sub
    Private Sub RadColorBox1_ValueChanged(sender As Object, e As EventArgs) Handles RadColorBox1.ValueChanged
        ' SelectColor raises this flag while it sets the color box value itself, so this handler
        ' skips the duplicate update of LabelPreview.
        If m_blockColorSelectionEvent Then
            Exit Sub
        End If
        ' LabelPreview.ForeColor is the one color both apply buttons read, so this line links the
        ' color box to the grid.
        Me.LabelPreview.ForeColor = Me.RadColorBox1.Value
    End Sub
    ''' <summary>
    ''' Adds 21 rows in a fixed display order, each pairing a label with the current color from
    ''' MyDocumentColors. The Change cells are left unset, so a row counts as unchecked until the
    ''' user ticks it.
    ''' </summary>
    Private Sub CreateElementColorRows()
        'Create the rows and add to the grid:

        'Exercise Sets:
        Dim gridViewRowInfo1 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo1 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        ' The label text set on the next line must match a Case in GetElementColorsFromGrid
        ' exactly; if one label is renamed without the other, the row's color is shown but never
        ' written back.
        gridViewRowInfo1.Cells("columnColor").Value = Me.MyDocumentColors.ColorExercises
        gridViewRowInfo1.Cells("columnElement").Value = "Exercise Sets: Questions"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo1)

        Dim gridViewRowInfo2 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo2 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo2.Cells("columnColor").Value = Me.MyDocumentColors.ColorTitle
        gridViewRowInfo2.Cells("columnElement").Value = "Exercise Sets: Title"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo2)

        Dim gridViewRowInfo3 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo3 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo3.Cells("columnColor").Value = Me.MyDocumentColors.ColorInstructions
        gridViewRowInfo3.Cells("columnElement").Value = "Exercise Sets: Instructions"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo3)

        Dim gridViewRowInfo5 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo5 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo5.Cells("columnColor").Value = Me.MyDocumentColors.ColorNumbering
        gridViewRowInfo5.Cells("columnElement").Value = "Exercise Sets: Numbering"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo5)

        Dim gridViewRowInfo6 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo6 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo6.Cells("columnColor").Value = Me.MyDocumentColors.ColorAnswerBanks
        gridViewRowInfo6.Cells("columnElement").Value = "Exercise Sets: Answer Banks"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo6)

        Dim gridViewRowInfo7 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo7 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo7.Cells("columnColor").Value = Me.MyDocumentColors.ColorGridLabels
        gridViewRowInfo7.Cells("columnElement").Value = "Exercise Sets: Grid Labels"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo7)

        Dim gridViewRowInfo8 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo8 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo8.Cells("columnColor").Value = Me.MyDocumentColors.ColorGridLines
        gridViewRowInfo8.Cells("columnElement").Value = "Exercise Sets: Grid Lines"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo8)

        Dim gridViewRowInfo9 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo9 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo9.Cells("columnColor").Value = Me.MyDocumentColors.ColorGraphLines
        gridViewRowInfo9.Cells("columnElement").Value = "Exercise Sets: Graph Lines"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo9)

        'Design elements:
        Dim gridViewRowInfo10 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo10 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo10.Cells("columnColor").Value = Me.MyDocumentColors.ColorTitles
        gridViewRowInfo10.Cells("columnElement").Value = "Design Elements: Titles"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo10)

        Dim gridViewRowInfo11 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo11 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo11.Cells("columnColor").Value = Me.MyDocumentColors.ColorTextBlocks
        gridViewRowInfo11.Cells("columnElement").Value = "Design Elements: Text Blocks"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo11)

        Dim gridViewRowInfo12 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo12 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo12.Cells("columnColor").Value = Me.MyDocumentColors.ColorEpigraphs
        gridViewRowInfo12.Cells("columnElement").Value = "Design Elements: Epigraphs"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo12)

        Dim gridViewRowInfo13 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo13 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo13.Cells("columnColor").Value = Me.MyDocumentColors.ColorTitleGroupFields
        gridViewRowInfo13.Cells("columnElement").Value = "Design Elements: Title Group - Fields"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo13)

        Dim gridViewRowInfo14 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo14 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo14.Cells("columnColor").Value = Me.MyDocumentColors.ColorTitleGroupTitle
        gridViewRowInfo14.Cells("columnElement").Value = "Design Elements: Title Group - Title"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo14)

        Dim gridViewRowInfo15 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo15 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo15.Cells("columnColor").Value = Me.MyDocumentColors.ColorTitleGroupEpigraph
        gridViewRowInfo15.Cells("columnElement").Value = "Design Elements: Title Group - Epigraph"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo15)

        Dim gridViewRowInfo16 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo16 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo16.Cells("columnColor").Value = Me.MyDocumentColors.ColorTitleGroupInstructions
        gridViewRowInfo16.Cells("columnElement").Value = "Design Elements: Title Group - Instructions"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo16)

        Dim gridViewRowInfo17 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo17 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo17.Cells("columnColor").Value = Me.MyDocumentColors.ColorNumberLines
        gridViewRowInfo17.Cells("columnElement").Value = "Design Elements: Number & Fraction Lines"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo17)

        Dim gridViewRowInfo18 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo18 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo18.Cells("columnColor").Value = Me.MyDocumentColors.ColorNumberLineLabels
        gridViewRowInfo18.Cells("columnElement").Value = "Design Elements: Number & Fraction Line Labels"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo18)

        'Answer Sections:
        Dim gridViewRowInfo19 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo19 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo19.Cells("columnColor").Value = Me.MyDocumentColors.ColorCumulativeAnswersTitle
        gridViewRowInfo19.Cells("columnElement").Value = "Answer Blocks: Title"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo19)

        Dim gridViewRowInfo20 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo20 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo20.Cells("columnColor").Value = Me.MyDocumentColors.ColorCumulativeAnswersSubTitles
        gridViewRowInfo20.Cells("columnElement").Value = "Answer Blocks: Sub Titles"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo20)

        Dim gridViewRowInfo21 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo21 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo21.Cells("columnColor").Value = Me.MyDocumentColors.ColorCumulativeAnswersNumbering
        gridViewRowInfo21.Cells("columnElement").Value = "Answer Blocks: Numbering"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo21)

        Dim gridViewRowInfo22 As Telerik.WinControls.UI.GridViewDataRowInfo = Nothing
        gridViewRowInfo22 = New Telerik.WinControls.UI.GridViewDataRowInfo(Me.MyRadGridView1.MasterView)
        gridViewRowInfo22.Cells("columnColor").Value = Me.MyDocumentColors.ColorCumulativeAnswersValues
        gridViewRowInfo22.Cells("columnElement").Value = "Answer Blocks: Answers"
        Me.MyRadGridView1.Rows.Add(gridViewRowInfo22)

        ' Makes the first row current and selected with its color cell focused, so a double-click
        ' on its row header right away has exactly one selected row for SelectColor.
        If Me.MyRadGridView1.Rows.Count > 0 Then
            Me.MyRadGridView1.Rows(0).IsCurrent = True
            Me.MyRadGridView1.Rows(0).IsSelected = True
            Me.MyRadGridView1.Rows(0).Cells("columnColor").IsSelected = True
        End If
    End Sub
    ''' <summary>
    ''' Walks every row and routes its color and Change flag to the matching properties by label
    ''' text; the order of the Case branches does not matter. A label with no Case is skipped
    ''' silently.
    ''' </summary>
    Private Sub GetElementColorsFromGrid()
        Me.MyRadGridView1.Update()
        For rowIdx As Integer = 0 To Me.MyRadGridView1.Rows.Count - 1
            Dim rowInfo As GridViewRowInfo = Me.MyRadGridView1.Rows(rowIdx)
            Dim cellColor As Color = CType(rowInfo.Cells("columnColor").Value, Color)
            ' An unset checkbox cell holds Nothing, and CType(Nothing, Boolean) gives False, so
            ' untouched rows come back as not applied.
            Dim change As Boolean = CType(rowInfo.Cells("columnChange").Value, Boolean)
            Select Case CStr(rowInfo.Cells("columnElement").Value)
                Case "Exercise Sets: Questions" : Me.MyDocumentColors.ColorExercises = cellColor : Me.MyGlobalColorApplies.ExerciseSets_Questions = change
                Case "Exercise Sets: Answer Banks" : Me.MyDocumentColors.ColorAnswerBanks = cellColor : Me.MyGlobalColorApplies.ExerciseSets_AnswerBanks = change
                Case "Exercise Sets: Numbering" : Me.MyDocumentColors.ColorNumbering = cellColor : Me.MyGlobalColorApplies.ExerciseSets_Numbering = change
                Case "Exercise Sets: Instructions" : Me.MyDocumentColors.ColorInstructions = cellColor : Me.MyGlobalColorApplies.ExerciseSets_Instructions = change
                Case "Exercise Sets: Title" : Me.MyDocumentColors.ColorTitle = cellColor : Me.MyGlobalColorApplies.ExerciseSets_Title = change
                Case "Exercise Sets: Grid Labels" : Me.MyDocumentColors.ColorGridLabels = cellColor : Me.MyGlobalColorApplies.ExerciseSets_GridLabels = change
                Case "Exercise Sets: Grid Lines" : Me.MyDocumentColors.ColorGridLines = cellColor : Me.MyGlobalColorApplies.ExerciseSets_GridLines = change
                Case "Exercise Sets: Graph Lines" : Me.MyDocumentColors.ColorGraphLines = cellColor : Me.MyGlobalColorApplies.ExerciseSets_GraphLines = change

                Case "Design Elements: Titles" : Me.MyDocumentColors.ColorTitles = cellColor : Me.MyGlobalColorApplies.DesignElements_Titles = change
                Case "Design Elements: Text Blocks" : Me.MyDocumentColors.ColorTextBlocks = cellColor : Me.MyGlobalColorApplies.DesignElements_TextBlocks = change
                Case "Design Elements: Epigraphs" : Me.MyDocumentColors.ColorEpigraphs = cellColor : Me.MyGlobalColorApplies.DesignElements_Epigraphs = change
                Case "Design Elements: Title Group - Fields" : Me.MyDocumentColors.ColorTitleGroupFields = cellColor : Me.MyGlobalColorApplies.DesignElements_TitleGroup_Fields = change
                Case "Design Elements: Title Group - Title" : Me.MyDocumentColors.ColorTitleGroupTitle = cellColor : Me.MyGlobalColorApplies.DesignElements_TitleGroup_Title = change
                Case "Design Elements: Title Group - Epigraph" : Me.MyDocumentColors.ColorTitleGroupEpigraph = cellColor : Me.MyGlobalColorApplies.DesignElements_TitleGroup_Epigraph = change
                Case "Design Elements: Title Group - Instructions" : Me.MyDocumentColors.ColorTitleGroupInstructions = cellColor : Me.MyGlobalColorApplies.DesignElements_TitleGroup_Instructions = change
                Case "Design Elements: Number & Fraction Lines" : Me.MyDocumentColors.ColorNumberLines = cellColor : Me.MyGlobalColorApplies.DesignElements_NumberFractionLines = change
                Case "Design Elements: Number & Fraction Line Labels" : Me.MyDocumentColors.ColorNumberLineLabels = cellColor : Me.MyGlobalColorApplies.DesignElements_NumberFractionLineLabels = change

                Case "Answer Blocks: Title" : Me.MyDocumentColors.ColorCumulativeAnswersTitle = cellColor : Me.MyGlobalColorApplies.AnswerSections_Title = change
                Case "Answer Blocks: Sub Titles" : Me.MyDocumentColors.ColorCumulativeAnswersSubTitles = cellColor : Me.MyGlobalColorApplies.AnswerSections_SubTitles = change
                Case "Answer Blocks: Numbering" : Me.MyDocumentColors.ColorCumulativeAnswersNumbering = cellColor : Me.MyGlobalColorApplies.AnswerSections_Numbering = change
                Case "Answer Blocks: Answers" : Me.MyDocumentColors.ColorCumulativeAnswersValues = cellColor : Me.MyGlobalColorApplies.AnswerSections_Answers = change

            End Select
        Next
    End Sub
    Private Sub RadGridView1_RowFormatting(sender As Object, e As RowFormattingEventArgs) Handles MyRadGridView1.RowFormatting
    End Sub
    ''' <summary>
    ''' Rows with index -1, such as the column header row, get a 36-pixel minimum height, while data
    ''' rows get 28.
    ''' </summary>
    Private Sub RadGridView1_ViewRowFormatting(sender As Object, e As RowFormattingEventArgs) Handles MyRadGridView1.ViewRowFormatting
        If e.RowElement.RowInfo.Index = -1 Then
            e.RowElement.RowInfo.MinHeight = 36
        Else
            e.RowElement.RowInfo.MinHeight = 28
        End If
    End Sub
    Private Sub RadGridView1_ViewCellFormatting(sender As Object, e As CellFormattingEventArgs) Handles MyRadGridView1.ViewCellFormatting
        ' Header cells get four-sided borders with no left edge, drawn in the theme gray on the
        ' right and bottom.
        If TypeOf e.CellElement Is GridHeaderCellElement Then
            CType(e.CellElement, LightVisualElement).DrawBorder = True
            CType(e.CellElement, LightVisualElement).BorderBoxStyle = BorderBoxStyle.FourBorders
            CType(e.CellElement, LightVisualElement).BorderLeftWidth = 0
            CType(e.CellElement, LightVisualElement).BorderRightColor = FormWorkspace.MyThemeColorGray1
            CType(e.CellElement, LightVisualElement).BorderBottomColor = FormWorkspace.MyThemeColorGray1
        End If
        ' The checkbox header gets the header font on its embedded checkbox and then returns
        ' early, so the cell font assignment below never touches it.
        If TypeOf e.CellElement Is GridCheckBoxHeaderCellElement Then
            Dim cbh As GridCheckBoxHeaderCellElement = TryCast(e.CellElement, GridCheckBoxHeaderCellElement)
            cbh.CheckBox.Font = m_myGridHeaderFont
            Exit Sub
        End If
        ' Fonts are assigned on every formatting pass because the grid recycles cell elements, so
        ' each element has to be restyled whenever it is reused.
        If TypeOf e.CellElement Is GridHeaderCellElement Then
            e.CellElement.Font = m_myGridHeaderFont
        Else
            e.CellElement.Font = m_myGridCellFont
        End If
    End Sub
    ''' <summary>
    ''' Every cell gets a one-pixel right border in the theme gray, which draws the lines between
    ''' columns.
    ''' </summary>
    Private Sub RadGridView1_CellFormatting(sender As Object, e As CellFormattingEventArgs) Handles MyRadGridView1.CellFormatting
        CType(e.CellElement, LightVisualElement).DrawBorder = True
        CType(e.CellElement, LightVisualElement).BorderBoxStyle = BorderBoxStyle.FourBorders
        CType(e.CellElement, LightVisualElement).BorderRightWidth = 1.0!
        CType(e.CellElement, LightVisualElement).BorderRightColor = FormWorkspace.MyThemeColorGray1
    End Sub
    Private Sub RadGridView1_CellEditorInitialized(sender As Object, e As Telerik.WinControls.UI.GridViewCellEventArgs) Handles MyRadGridView1.CellEditorInitialized
        ' Runs each time a color cell enters edit mode and sets up that editor's dialog to match
        ' the main color box's dialog.
        If e.Column.Name = "columnColor" Then
            Dim myEditor As GridColorPickerEditor = TryCast(e.ActiveEditor, GridColorPickerEditor)
            If myEditor IsNot Nothing Then
                Dim myEditorElement As RadColorPickerEditorElement = TryCast(myEditor.EditorElement, RadColorPickerEditorElement)
                If myEditorElement IsNot Nothing Then
                    Dim myRadTextBoxEx1 As HostedTextBoxBase = myEditorElement.TextBoxItem.TextBoxControl
                    ' The empty menu replaces the editor text box's default context menu.
                    myRadTextBoxEx1.ContextMenu = New ContextMenu
                    m_myGridColorDialogForm = TryCast(myEditorElement.ColorDialog.ColorDialogForm, RadColorDialogForm)
                    If m_myGridColorDialogForm IsNot Nothing Then
                        Dim colorSelector As RadColorSelector = TryCast(m_myGridColorDialogForm.RadColorSelector, RadColorSelector)
                        If colorSelector IsNot Nothing Then
                            AddHandler colorSelector.CustomColorsConfigLocationNeeded, AddressOf colorSelector_CustomColorsConfigLocationNeeded
                        End If
                        m_myGridColorDialogForm.ShowIcon = False
                        m_myGridColorDialogForm.ShowProfessionalColors = False
                        m_myGridColorDialogForm.ShowWebColors = True
                        m_myGridColorDialogForm.ShowBasicColors = True
                        m_myGridColorDialogForm.ShowSystemColors = False
                        m_myGridColorDialogForm.ShowHEXColorValue = False
                        m_myGridColorDialogForm.AllowColorPickFromScreen = False
                        m_myGridColorDialogForm.ShowCustomColors = True
                        m_myGridColorDialogForm.ActiveMode = ColorPickerActiveMode.Basic
                        ' Stores the cell's current color so m_myGridColorDialog_Load can show it
                        ' as the dialog's old color when the dialog opens.
                        m_myGridColorDialogForm.Tag = e.Value
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tells both color selectors to keep their custom colors in a file called custom_colors.cfg
    ''' under the application data path.
    ''' </summary>
    Private Sub colorSelector_CustomColorsConfigLocationNeeded(sender As Object, args As Telerik.WinControls.Themes.ColorDialog.CustomColorsEventArgs)
        args.ConfigFilename = "custom_colors.cfg"
        args.ConfigLocation = FileUtilities.AcquireApplicationDataPath()
    End Sub
    Private Sub RadGridView1_CellDoubleClick(sender As Object, e As Telerik.WinControls.UI.GridViewCellEventArgs) Handles MyRadGridView1.CellDoubleClick
        ' Only a double-click on a row header loads that row's color into the color box;
        ' double-clicks on data cells go to the grid's normal editing.
        Dim cell As GridCellElement = DirectCast(sender, GridCellElement)
        If TypeOf cell Is Telerik.WinControls.UI.GridRowHeaderCellElement Then
            SelectColor()
        End If
    End Sub
    ''' <summary>
    ''' Set to True only for the duration of SelectColor's assignment to RadColorBox1.Value.
    ''' </summary>
    Private m_blockColorSelectionEvent As Boolean
    Private Sub SelectColor()
        ' This works only when exactly one row is selected, so with zero rows or several rows
        ' there is no single color to load.
        If Me.MyRadGridView1.SelectedRows.Count = 0 Then Exit Sub
        If Me.MyRadGridView1.SelectedRows.Count > 1 Then Exit Sub
        Dim row As GridViewDataRowInfo = DirectCast(Me.MyRadGridView1.SelectedRows(0), GridViewDataRowInfo)
        m_blockColorSelectionEvent = True
        Dim myColor As Color = CType(row.Cells("columnColor").Value, Color)
        ' The assignment raises ValueChanged, which returns early because of the flag, so
        ' LabelPreview is set directly on the next line.
        Me.RadColorBox1.Value = myColor
        Me.LabelPreview.ForeColor = myColor
        m_blockColorSelectionEvent = False
    End Sub
    Private Sub m_myGridColorDialog_Load(sender As Object, e As EventArgs) Handles m_myGridColorDialogForm.Load
        ' Tag holds the boxed Color set in RadGridView1_CellEditorInitialized, so the dialog's old
        ' swatch shows the cell's color before the edit.
        m_myGridColorDialogForm.OldColor = CType(m_myGridColorDialogForm.Tag, Color)
    End Sub
    Private Sub m_myColorDialog_Load(sender As Object, e As EventArgs) Handles m_myColorDialogForm.Load
        ' Shows the color box's current value as the old color each time its dialog loads.
        m_myColorDialogForm.OldColor = Me.RadColorBox1.Value
    End Sub
    Private Sub RadCheckBoxSelectAll_ToggleStateChanged(sender As Object, args As Telerik.WinControls.UI.StateChangedEventArgs) Handles RadCheckBoxSelectAll.ToggleStateChanged
        ' Selects or clears the grid's row selection and does not touch the Change checkboxes. For
        ' example, turning it on and then clicking Apply Selected recolors every row.
        If args.ToggleState = Telerik.WinControls.Enumerations.ToggleState.On Then
            Me.MyRadGridView1.SelectAll()
        Else
            Me.MyRadGridView1.ClearSelection()
        End If
    End Sub

    Private Sub MyRadButtonApplyAll_Click(sender As Object, e As EventArgs) Handles MyRadButtonApplyAll.Click
        ChangeAllElementColors()
    End Sub
    Private Sub MyRadButtonApplySelected_Click(sender As Object, e As EventArgs) Handles MyRadButtonApplySelected.Click
        ChangeSelectedElementColors()
    End Sub
    ''' <summary>
    ''' Sets every row's color cell to the preview color and leaves the Change flags alone. The new
    ''' colors reach MyDocumentColors only if the form then closes with OK.
    ''' </summary>
    Private Sub ChangeAllElementColors()
        For rowIdx As Integer = 0 To Me.MyRadGridView1.Rows.Count - 1
            Me.MyRadGridView1.Rows(rowIdx).Cells("columnColor").Value = Me.LabelPreview.ForeColor
        Next
    End Sub
    Private Sub ChangeSelectedElementColors()
        ' Recolors only the selected rows. For example, with rows 2 and 5 selected and the preview
        ' color set to red, just those two color cells turn red.
        For rowIdx As Integer = 0 To Me.MyRadGridView1.SelectedRows.Count - 1
            Me.MyRadGridView1.SelectedRows(rowIdx).Cells("columnColor").Value = Me.LabelPreview.ForeColor
        Next

    End Sub

    ''' <summary>
    ''' Source and target of the element colors: CreateElementColorRows reads it when the form
    ''' loads, and GetElementColorsFromGrid writes it on OK.
    ''' </summary>
    Public Property MyDocumentColors() As DocumentColors
        Get
            Return _myDocumentColors
        End Get
        Set(ByVal value As DocumentColors)
            _myDocumentColors = value
        End Set
    End Property

    ''' <summary>
    ''' Gets one flag per grid row on OK, taken from that row's Change checkbox.
    ''' </summary>
    Public Property MyGlobalColorApplies() As GlobalColorApplies
        Get
            Return _myGlobalColorApplies
        End Get
        Set(ByVal value As GlobalColorApplies)
            _myGlobalColorApplies = value
        End Set
    End Property

    Public Property ColorNumbering() As Color
        Get
            Return _colorNumbering
        End Get
        Set(ByVal value As Color)
            _colorNumbering = value
        End Set
    End Property
End Class
