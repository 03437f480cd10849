' Builds and maintains the word problem template editor's ribbon and its scrolling list of
' template rows. The ribbon gets screen tips and keyboard shortcuts, and the borders and captions
' of its groups are stripped. Each row is a TableLayoutPanel holding a number label, active, view
' and delete buttons, and three rich text boxes for question, formula and answer. Every control of
' a row is appended to its own m_array list, so index i in every list refers to the same row.
' CollectionToDisplay rebuilds all rows from _problemTemplates and DisplayToCollection reads them
' back. Rows are stacked by hand: m_currentItemTop and PanelItems.Height move by 112 pixels for
' each row added or removed.
Imports Keyoti.RapidSpell
Imports ZallaLor.AYTRichTextBoxPrintControl
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports Telerik.WinControls.UI

Namespace CustomWordProblems
Partial Public Class WordProblemsTemplateEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each ribbon button gets a fresh screen tip element. Reusing one instance would leave every
    ''' button pointing at a single tip carrying the last caption set. Only New, Open and Save get
    ''' shortcuts, and each call to Shortcuts.Add appends another entry.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()
        Dim screenTip As New RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "New (Ctrl+N)"
        screenTip.MainTextLabel.Text = "Create a new custom word problem template collection."
        RadButtonElementNew.ScreenTip = screenTip
        RadButtonElementNew.Shortcuts.Add(New Telerik.WinControls.RadShortcut(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys.N))

        screenTip = New RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Open (Ctrl+O)"
        screenTip.MainTextLabel.Text = "Open an existing custom word problem template collection."
        RadButtonElementOpen.ScreenTip = screenTip
        RadButtonElementOpen.Shortcuts.Add(New Telerik.WinControls.RadShortcut(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys.O))

        screenTip = New RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Save (Ctrl+S)"
        screenTip.MainTextLabel.Text = "Save the active custom word problem template collection."
        RadButtonElementSave.ScreenTip = screenTip
        RadButtonElementSave.Shortcuts.Add(New Telerik.WinControls.RadShortcut(System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys.S))

        screenTip = New RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Save As"
        screenTip.MainTextLabel.Text = "Save the active custom word problem collection with a specified file name."
        RadButtonElementSaveAs.ScreenTip = screenTip

        screenTip = New RadOffice2007ScreenTipElement()
        screenTip.CaptionLabel.Text = "Reload Default"
        screenTip.MainTextLabel.Text = "Reload the default templates."
        RadButtonElementReloadDefault.ScreenTip = screenTip
    End Sub

    ''' <summary>
    ''' Waits 400 ms before showing a tip. Only Office 2007 style tips are prepared with the form's
    ''' font; tips of any other type pass through unchanged.
    ''' </summary>
    Private Sub RadRibbonBar1_ScreenTipNeeded(sender As Object, e As Telerik.WinControls.ScreenTipNeededEventArgs) Handles RadRibbonBar1.ScreenTipNeeded
        e.Delay = 400
        Dim screentip = TryCast(e.Item.ScreenTip, RadOffice2007ScreenTipElement)
        If screentip IsNot Nothing Then
            screentip.PrepareRadScreenTip(Me.Font)
        End If
    End Sub

    ''' <summary>
    ''' Walks every group on every command tab and sets the bottom width of child element 2 to zero.
    ''' This relies on that child being a BorderPrimitive; if it is not, CType throws
    ''' InvalidCastException.
    ''' </summary>
    Private Sub RemoveRibbonGroupBorders()
        Dim ribbonGroup As RadRibbonBarGroup
        For Each ribbonTab As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs
            For Each item In ribbonTab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    ' The TypeOf test above guarantees that this implicit conversion to
                    ' RadRibbonBarGroup succeeds.
                    ribbonGroup = item

                    Dim primitive = CType(ribbonGroup.GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive)
                    primitive.BottomWidth = 0
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same walk as RemoveRibbonGroupBorders, but it casts child element 1 to the caption layout
    ''' panel. The caption is hidden while the panel stays visible, so the group's contents still
    ''' show.
    ''' </summary>
    Private Sub RemoveRibbonGroupCaptions()
        Dim ribbonGroup As RadRibbonBarGroup
        For Each ribbonTab As Telerik.WinControls.UI.RibbonTab In RadRibbonBar1.CommandTabs
            For Each item In ribbonTab.Items
                If TypeOf item Is RadRibbonBarGroup Then
                    ribbonGroup = item

                    Dim layout2 = CType(ribbonGroup.GetChildAt(1), Telerik.WinControls.Layouts.ElementWithCaptionLayoutPanel)
                    layout2.ShowCaption = False
                    layout2.Visibility = Telerik.WinControls.ElementVisibility.Visible

                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Discards every existing row, then creates one row per template. For example, three templates
    ''' give RemoveItems, AddItems(3) and a fill loop over indexes 0 to 2.
    ''' </summary>
    Private Sub CollectionToDisplay()
        '_problemTemplates - Always remove items, then add items
        RemoveItems()
        ' An empty collection still gets one blank row so there is somewhere to type. The fill
        ' loop below does not run in that case, so the row stays empty.
        If _problemTemplates.Count = 0 Then
            AddItems(1)
        Else
            AddItems(_problemTemplates.Count)
        End If
        For i As Integer = 0 To _problemTemplates.Count - 1
            ' The stored flag is inverted here: a checked button, which shows the red pressed
            ' image, marks an inactive template.
            m_arrayButtonActive(i).Checked = Not _problemTemplates(i).Active
            ' Text assigns plain text, whereas ButtonAdd_Click copies the question as Rtf.
            m_arrayTemplateTextBox(i).Text = _problemTemplates(i).QuestionTemplate
            m_arrayFormulaTextBox(i).Text = _problemTemplates(i).Formula
            m_arrayAnswerTextBox(i).Text = _problemTemplates(i).AnswerTemplate
        Next
    End Sub

    ''' <summary>
    ''' Builds a new collection from the rows and replaces _problemTemplates with it wholesale. A
    ''' row whose question is blank after trimming is dropped along with its formula and answer. For
    ''' example, rows "A", "   " and "B" yield two templates. Kept questions are stored untrimmed.
    ''' </summary>
    Private Sub DisplayToCollection()
        Dim collection = New TCollection(Of WordProblemTemplate)
        Dim problemTemplate As WordProblemTemplate
        For i As Integer = 0 To m_arrayTemplateTextBox.Count - 1
            If m_arrayTemplateTextBox(i).Text.Trim() <> String.Empty Then
                problemTemplate = New WordProblemTemplate
                ' This is the inverse of the mapping in CollectionToDisplay, so an unchecked
                ' button is saved as Active = True.
                problemTemplate.Active = Not m_arrayButtonActive(i).Checked
                problemTemplate.QuestionTemplate = m_arrayTemplateTextBox(i).Text
                problemTemplate.Formula = m_arrayFormulaTextBox(i).Text
                problemTemplate.AnswerTemplate = m_arrayAnswerTextBox(i).Text
                collection.Add(problemTemplate)
            End If
        Next
        _problemTemplates = collection
    End Sub

    ''' <summary>
    ''' Keeps the dirty flag and the Save button's enabled state in step. Setting
    ''' m_documentIsChanged anywhere else would leave the button out of step.
    ''' </summary>
    Private Sub DocumentIsChanged(isChanged As Boolean)
        m_documentIsChanged = isChanged
        RadButtonElementSave.IsEnabled = isChanged
    End Sub

    Private Sub ClearTemplate()
        TextBoxTemplate.Text = String.Empty
        TextBoxFormula.Text = String.Empty
        ' The answer box is reset to a default answer template rather than left empty, unlike the
        ' question and formula boxes.
        TextBoxAnswer.Text = "<ans(0:2)>"
    End Sub

    Private Sub RadButtonElementNew_Click(sender As Object, e As EventArgs) Handles RadButtonElementNew.Click
        NewCollection()
    End Sub

    Private Sub RadButtonElementOpen_Click(sender As Object, e As EventArgs) Handles RadButtonElementOpen.Click
        Open()
    End Sub

    ''' <summary>
    ''' Save runs only when AtLeastOneItemExists returns True; otherwise an info message is shown
    ''' and nothing is written. Save As uses the same guard.
    ''' </summary>
    Private Sub RadButtonElementSave_Click(sender As Object, e As EventArgs) Handles RadButtonElementSave.Click
        If Not AtLeastOneItemExists() Then
            Utilities.ShowInfoMessage("There must be at least one word problem in the collection.")
            Return
        End If
        Save()
    End Sub

    Private Sub RadButtonElementSaveAs_Click(sender As Object, e As EventArgs) Handles RadButtonElementSaveAs.Click
        If Not AtLeastOneItemExists() Then
            Utilities.ShowInfoMessage("There must be at least one word problem in the collection.")
            Return
        End If
        SaveAs()
    End Sub

    Private Sub RadButtonElementReloadDefault_Click(sender As Object, e As EventArgs) Handles RadButtonElementReloadDefault.Click
        ReloadDefault()
    End Sub

    ''' <summary>
    ''' Appends a new row and copies the entry area into it. Because AddItem appends, Count - 1 in
    ''' each list is the new row. The question is copied as Rtf so its formatting survives, while
    ''' formula and answer are copied as plain text.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        Dim question = TextBoxTemplate.Text
        Dim formula = TextBoxFormula.Text
        AddItem()
        m_arrayTemplateTextBox(m_arrayTemplateTextBox.Count - 1).Rtf = TextBoxTemplate.Rtf
        m_arrayFormulaTextBox(m_arrayFormulaTextBox.Count - 1).Text = TextBoxFormula.Text
        m_arrayAnswerTextBox(m_arrayAnswerTextBox.Count - 1).Text = TextBoxAnswer.Text
        ' Moves focus to the new row's question box, then marks the document changed.
        m_arrayTemplateTextBox(m_arrayTemplateTextBox.Count - 1).Focus()
        DocumentIsChanged(True)
        ' Clearing must come after the copy; clearing first would copy empty boxes into the new
        ' row.
        ClearTemplate()
    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        ClearTemplate()
    End Sub

    ''' <summary>
    ''' Copies the ActivateAll button's checked state to every row button. Since a checked row
    ''' button means inactive, a checked ActivateAll marks every row inactive and an unchecked one
    ''' marks every row active.
    ''' </summary>
    Private Sub ButtonActivateAll_Click(sender As Object, e As EventArgs) Handles ButtonActivateAll.Click
        For i As Integer = 0 To m_arrayButtonActive.Count - 1
            m_arrayButtonActive(i).Checked = ButtonActivateAll.Checked
        Next
        ' With no rows nothing changed, so the dirty flag is left alone.
        If m_arrayButtonActive.Count > 0 Then
            DocumentIsChanged(True)
        End If
    End Sub

    ''' <summary>
    ''' Calls AddItem the given number of times. Zero or a negative count adds nothing.
    ''' </summary>
    Private Sub AddItems(numberOfActiveItems As Integer)
        For i As Integer = 0 To numberOfActiveItems - 1
            AddItem()
        Next
    End Sub

    ''' <summary>
    ''' Removes rows from last to first. Each RemoveItem shifts later rows down one index in every
    ''' list, so counting down keeps each index valid. Counting up would skip rows and run past the
    ''' end. Afterwards m_currentItemTop and PanelItems.Height are back where they started.
    ''' </summary>
    Private Sub RemoveItems()
        Dim stop_i As Integer = m_arrayTemplatePanel.Count
        For i As Integer = stop_i - 1 To 0 Step -1
            RemoveItem(i)
        Next
    End Sub

    ''' <summary>
    ''' Creates one complete row and appends each of its controls to the matching m_array list, all
    ''' at the same new index. Once 100 rows exist the Add button is disabled.
    ''' </summary>
    Private Sub AddItem()
        Dim m_tableLayoutPanel As New TableLayoutPanel
        Dim m_panelNumber As New PanelEx
        Dim m_labelNumber As New Label
        Dim m_panelTemplate As New PanelEx
        Dim m_richTextBoxTemplate As New RichTextBoxControl
        Dim m_panelFormula As New PanelEx
        Dim m_richTextBoxFormula As New RichTextBoxControl
        Dim m_panelAnswer As New PanelEx
        Dim m_richTextBoxAnswer As New RichTextBoxControl
        Dim m_buttonActive As New ButtonX
        Dim m_buttonDelete As New ButtonX
        Dim m_buttonView As New ButtonX
        'Add all problems to panel
        PanelItems.Height += 112

        m_arrayTableLayoutPanel.Add(m_tableLayoutPanel)
        m_arrayNumberPanel.Add(m_panelNumber)
        m_arrayNumberLabel.Add(m_labelNumber)
        m_arrayTemplatePanel.Add(m_panelTemplate)
        m_arrayTemplateTextBox.Add(m_richTextBoxTemplate)
        m_arrayFormulaPanel.Add(m_panelFormula)
        m_arrayFormulaTextBox.Add(m_richTextBoxFormula)
        m_arrayAnswerPanel.Add(m_panelAnswer)
        m_arrayAnswerTextBox.Add(m_richTextBoxAnswer)
        m_arrayButtonActive.Add(m_buttonActive)
        m_arrayButtonDelete.Add(m_buttonDelete)
        m_arrayButtonView.Add(m_buttonView)


        With m_panelNumber
            .Dock = DockStyle.Fill
            .Style.Border = DevComponents.DotNetBar.eBorderType.None
        End With

        With m_buttonActive
            .AutoCheckOnClick = True
            .ColorTable = eButtonColor.OrangeWithBackground
            .Height = 22
            .Width = 22

            .Image = My.Resources.greendisk
            .PressedImage = My.Resources.reddisk
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top
            SuperTooltip1.SetSuperTooltip(m_buttonActive, Utilities.GetNewTooltip("Active/Inactive", "Set active (green) to use in exercise set. Set inactive (red) to not use."))
            ' RemoveItem detaches this handler with the same AddressOf before it disposes the
            ' button. This button's Tag is not set.
            AddHandler m_buttonActive.Click, AddressOf ButtonActiveClick
        End With

        With m_buttonView
            ' By this point the delete button has already been appended, so Count - 1 equals the
            ' new row's index. For example, the third row gets Tag 2. The Tag is fixed when the
            ' row is created.
            .Tag = m_arrayButtonDelete.Count - 1
            .ColorTable = eButtonColor.OrangeWithBackground
            .Height = 22
            .Width = 22
            .Image = My.Resources.Tick_16x16_scale_100
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top
            SuperTooltip1.SetSuperTooltip(m_buttonView, Utilities.GetNewTooltip("Preview", "Click to view and check this problem template."))
            AddHandler m_buttonView.Click, AddressOf ButtonViewClick
        End With

        With m_buttonDelete
            ' Same value as the view button's Tag, taken from the list this button was just added
            ' to.
            .Tag = m_arrayButtonDelete.Count - 1
            .ColorTable = eButtonColor.OrangeWithBackground
            .Height = 22
            .Width = 22
            .Image = My.Resources.Delete_16x16_scale_100
            .PressedImage = My.Resources.Delete_16x16_scale_100
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top
            SuperTooltip1.SetSuperTooltip(m_buttonDelete, Utilities.GetNewTooltip("Delete", "Click to delete this problem template."))
            AddHandler m_buttonDelete.Click, AddressOf ButtonDeleteClick
        End With

        With m_panelTemplate
            .Dock = DockStyle.Fill
            .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            .Padding = New Padding(1)
            .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
            .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            .Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        End With

        With m_panelFormula
            .Dock = DockStyle.Fill
            .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            .Padding = New Padding(1)
            .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
            .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            .Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        End With

        With m_panelAnswer
            .Dock = DockStyle.Fill
            .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            .Padding = New Padding(1)
            .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
            .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            .Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        End With

        ' There are seven columns. Four 28 pixel columns hold the number, active, view and delete
        ' controls; column 4 holds the question; column 5 is an empty 12 pixel spacer; column 6
        ' stacks formula over answer. The two percent columns split what remains after 124 pixels
        ' equally.
        With m_tableLayoutPanel
            .Width = PanelItems.Width
            .Height = 100
            .Padding = New Padding(0)
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            ' Rows are placed by absolute Top: each new row sits 112 pixels below the previous
            ' one.
            .Top = m_currentItemTop
            .ColumnCount = 7
            .RowCount = 2
            .RowStyles.Add(New RowStyle(SizeType.Percent, 50)) 'activation spans 1 row, text box does 2 rows
            .RowStyles.Add(New RowStyle(SizeType.Percent, 50))

            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 28))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 28))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 28))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 28))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 12))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))

            .Controls.Add(m_panelNumber, 0, 0)
            .Controls.Add(m_buttonActive, 1, 0)
            .Controls.Add(m_buttonView, 2, 0)
            .Controls.Add(m_buttonDelete, 3, 0)
            .Controls.Add(m_panelTemplate, 4, 0)
            ' The question panel spans both rows, so it is as tall as the formula and answer
            ' panels together.
            .SetRowSpan(m_panelTemplate, 2)
            .Controls.Add(m_panelFormula, 6, 0)
            .Controls.Add(m_panelAnswer, 6, 1)
        End With

        With m_labelNumber
            .Font = New Font(Font.Name, 10.5, Font.Style)
            ' The count is read after the label was appended, so numbering is 1-based. The first
            ' row shows "1".
            .Text = m_arrayNumberLabel.Count.ToString()
            .AutoSize = True
            .TextAlign = ContentAlignment.TopLeft
        End With
        m_panelNumber.Controls.Add(m_labelNumber)

        With m_richTextBoxTemplate
            .HideSelection = True
            .AutoWordSelection = False
            .Multiline = True
            .AcceptsTab = True
            .ScrollBars = RichTextBoxScrollBars.Vertical
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.None
            ' Each box builds its own Font from TextBoxFont rather than sharing one instance.
            .Font = New Font(TextBoxFont.Name, TextBoxFont.Size, TextBoxFont.Style)
            ' All three rich text boxes of every row share the RichTextBoxEnter handler.
            ' RemoveItem detaches it again.
            AddHandler .Enter, AddressOf Me.RichTextBoxEnter
        End With
        m_panelTemplate.Controls.Add(m_richTextBoxTemplate)

        With m_richTextBoxFormula
            .HideSelection = True
            .AutoWordSelection = False
            .Multiline = True
            .AcceptsTab = True
            .ScrollBars = RichTextBoxScrollBars.Vertical
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.None
            .Font = New Font(TextBoxFont.Name, TextBoxFont.Size, TextBoxFont.Style)
            AddHandler .Enter, AddressOf Me.RichTextBoxEnter
        End With
        m_panelFormula.Controls.Add(m_richTextBoxFormula)


        With m_richTextBoxAnswer
            .HideSelection = True
            .AutoWordSelection = False
            .Multiline = True
            .AcceptsTab = True
            .ScrollBars = RichTextBoxScrollBars.Vertical
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.None
            .Font = New Font(TextBoxFont.Name, TextBoxFont.Size, TextBoxFont.Style)
            AddHandler .Enter, AddressOf Me.RichTextBoxEnter
        End With

        m_panelAnswer.Controls.Add(m_richTextBoxAnswer)

        m_currentItemTop += 112

        ' The 100-row limit is enforced only through the Add button. AddItems itself does not
        ' check it.
        If m_arrayTableLayoutPanel.Count = 100 Then
            ButtonAdd.Enabled = False
        Else
            ButtonAdd.Enabled = True
        End If
        ' The table is added to PanelItems only after it is fully built. Refresh and Update then
        ' force an immediate repaint.
        PanelItems.Controls.Add(m_tableLayoutPanel)
        PanelItems.Refresh()
        PanelItems.Update()
    End Sub

    ''' <summary>
    ''' Looks up the row's controls by index and drops each from its list by instance. It then
    ''' clears tooltips, detaches handlers, removes controls from their parents and disposes them,
    ''' and shrinks the layout counters. Later rows move down one index in every list.
    ''' </summary>
    Private Sub RemoveItem(itemIndex As Integer)
        Dim m_tableLayoutPanel = m_arrayTableLayoutPanel(itemIndex)
        ' Each control is read by index before its own list's Remove. Reading afterwards would
        ' return the next row's control.
        Dim m_labelNumber As Label = m_arrayNumberLabel(itemIndex)
        Dim m_panelNumber As PanelEx = m_arrayNumberPanel(itemIndex)
        m_arrayNumberLabel.Remove(m_labelNumber)
        m_panelNumber.Controls.Remove(m_labelNumber)
        m_arrayNumberPanel.Remove(m_panelNumber)

        Dim m_buttonActive = m_arrayButtonActive(itemIndex)
        ' Setting the tooltip to Nothing detaches the button from SuperTooltip1 before the button
        ' is disposed.
        SuperTooltip1.SetSuperTooltip(m_buttonActive, Nothing)
        ' RemoveHandler with the same AddressOf matches the delegate attached in AddItem.
        RemoveHandler m_buttonActive.Click, AddressOf ButtonActiveClick
        m_arrayButtonActive.Remove(m_buttonActive)

        Dim m_buttonView = m_arrayButtonView(itemIndex)
        SuperTooltip1.SetSuperTooltip(m_buttonView, Nothing)
        RemoveHandler m_buttonView.Click, AddressOf ButtonViewClick
        m_arrayButtonView.Remove(m_buttonView)

        Dim m_buttonDelete = m_arrayButtonDelete(itemIndex)
        SuperTooltip1.SetSuperTooltip(m_buttonDelete, Nothing)
        RemoveHandler m_buttonDelete.Click, AddressOf ButtonDeleteClick
        m_arrayButtonDelete.Remove(m_buttonDelete)

        Dim m_richTextBoxTemplate = m_arrayTemplateTextBox(itemIndex)
        RemoveHandler m_richTextBoxTemplate.Enter, AddressOf Me.RichTextBoxEnter
        Dim m_panelTemplate = m_arrayTemplatePanel(itemIndex)
        m_arrayTemplateTextBox.Remove(m_richTextBoxTemplate)
        m_panelTemplate.Controls.Remove(m_richTextBoxTemplate)
        m_arrayTemplatePanel.Remove(m_panelTemplate)

        Dim m_richTextBoxFormula = m_arrayFormulaTextBox(itemIndex)
        RemoveHandler m_richTextBoxFormula.Enter, AddressOf Me.RichTextBoxEnter
        Dim m_panelFormula = m_arrayFormulaPanel(itemIndex)
        m_arrayFormulaTextBox.Remove(m_richTextBoxFormula)
        m_panelFormula.Controls.Remove(m_richTextBoxFormula)
        m_arrayFormulaPanel.Remove(m_panelFormula)

        Dim m_richTextBoxAnswer = m_arrayAnswerTextBox(itemIndex)
        RemoveHandler m_richTextBoxAnswer.Enter, AddressOf Me.RichTextBoxEnter
        Dim m_panelAnswer = m_arrayAnswerPanel(itemIndex)
        m_arrayAnswerTextBox.Remove(m_richTextBoxAnswer)
        m_panelAnswer.Controls.Remove(m_richTextBoxAnswer)
        m_arrayAnswerPanel.Remove(m_panelAnswer)

        ' The panels and buttons are detached from the table before anything is disposed.
        m_tableLayoutPanel.Controls.Remove(m_panelAnswer)
        m_tableLayoutPanel.Controls.Remove(m_panelFormula)
        m_tableLayoutPanel.Controls.Remove(m_panelTemplate)
        m_tableLayoutPanel.Controls.Remove(m_buttonDelete)
        m_tableLayoutPanel.Controls.Remove(m_buttonView)
        m_tableLayoutPanel.Controls.Remove(m_buttonActive)
        m_tableLayoutPanel.Controls.Remove(m_panelNumber)
        m_arrayTableLayoutPanel.Remove(m_tableLayoutPanel)

        ' Disposal comes only after every control has left both its list and its parent.
        m_labelNumber.Dispose()
        m_buttonActive.Dispose()
        m_buttonView.Dispose()
        m_buttonDelete.Dispose()
        m_richTextBoxTemplate.Dispose()
        m_richTextBoxFormula.Dispose()
        m_richTextBoxAnswer.Dispose()
        m_panelNumber.Dispose()
        m_panelTemplate.Dispose()
        m_panelFormula.Dispose()
        m_panelAnswer.Dispose()
        ' This mirrors the 112 pixel growth in AddItem. Add is re-enabled whenever fewer than 100
        ' rows remain.
        PanelItems.Height -= 112
        m_currentItemTop -= 112
        If m_arrayTableLayoutPanel.Count < 100 Then
            ButtonAdd.Enabled = True
        Else
            ButtonAdd.Enabled = False
        End If

        ' The table itself is the last thing removed from PanelItems and disposed.
        PanelItems.Controls.Remove(m_tableLayoutPanel)
        m_tableLayoutPanel.Dispose()
    End Sub

    ''' <summary>
    ''' Entering the fixed question entry box records it in CurrentRichTextBox.
    ''' </summary>
    Private Sub TextBoxTemplate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTemplate.Enter
        CurrentRichTextBox = TextBoxTemplate
    End Sub

End Class
End Namespace
