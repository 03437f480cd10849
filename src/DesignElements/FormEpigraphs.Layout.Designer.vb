Namespace DesignElements
Partial Class FormEpigraphs
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DefaultDialogFormProvider1 As Keyoti.Thesaurus.Windows.DefaultDialogFormProvider = New Keyoti.Thesaurus.Windows.DefaultDialogFormProvider()
        Dim DefaultThesaurusControlProvider1 As Keyoti.Thesaurus.Windows.DefaultThesaurusControlProvider = New Keyoti.Thesaurus.Windows.DefaultThesaurusControlProvider()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormEpigraphs))
        Me.DataGridViewSpellingManager1 = New Keyoti.RapidSpell.Grid.DataGridView_AYT_Manager()
        Me.DataGridView1 = New MyDataGridView()
        Me.ColumnIndex = New DevComponents.DotNetBar.Controls.DataGridViewLabelXColumn()
        Me.ColumnEpigraph = New Keyoti.RapidSpell.Grid.AYTDataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RapidSpellAsYouTypeGrid = New Keyoti.RapidSpell.RapidSpellAsYouType(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Thesaurus1 = New Keyoti.Thesaurus.Windows.Thesaurus(Me.components)
        Me.RapidSpellDialog1 = New Keyoti.RapidSpell.RapidSpellDialog(Me.components)
        Me.TextBoxSelection = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuperTooltip1 = New MySuperTooltip()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RapidSpellDialogCoupler1 = New Keyoti.RapidSpell.RapidSpellAYTDialogCoupler()
        Me.RadRibbonBar1 = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementOpen = New MyRibbonButtonElement()
        Me.RadRibbonBarButtonGroup1 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadButtonElementNew = New MyRibbonButtonElement()
        Me.RadButtonElementSave = New MyRibbonButtonElement()
        Me.RadButtonElementSaveAs = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementPaste = New MyRibbonButtonElement()
        Me.RadRibbonBarButtonGroup2 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadButtonElementCut = New MyRibbonButtonElement()
        Me.RadButtonElementCopy = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementRandomSelection = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup3 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadRibbonBarButtonGroup3 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadButtonElementInsertRow = New MyRibbonButtonElement()
        Me.RadButtonElementDeleteRow = New MyRibbonButtonElement()
        Me.RadButtonElementImport = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup5 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementSpelling = New MyRibbonButtonElement()
        Me.RadButtonElementThesaurus = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup6 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadRibbonBarButtonGroup4 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadButtonElementUndo = New MyRibbonButtonElement()
        Me.RadButtonElementRedo = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup8 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadRibbonBarButtonGroup5 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadButtonElementPrint = New MyRibbonButtonElement()
        Me.RadButtonElementPrintPreview = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup7 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementOptions = New MyRibbonButtonElement()
        Me.MyRadPanel1 = New MyRadPanel()
        Me.MyRadPanel2 = New MyRadPanel()
        Me.MyRadPanel3 = New MyRadPanel()
        Me.RadButtonCancel = New MyRadButton()
        Me.RadButtonOK = New MyRadButton()
        Me.RapidSpellAsYouTypeSelectionTextBox = New Keyoti.RapidSpell.RapidSpellAsYouType(Me.components)
        Me.RapidSpellAsYouTypeGridTextEntry = New Keyoti.RapidSpell.RapidSpellAsYouType(Me.components)
        CType(Me.DataGridView1, ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.RadRibbonBar1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel1, ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        CType(Me.MyRadPanel2, ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel2.SuspendLayout()
        CType(Me.MyRadPanel3, ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel3.SuspendLayout()
        CType(Me.RadButtonCancel, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadButtonOK, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewSpellingManager1
        '
        Me.DataGridViewSpellingManager1.DataGridView = Me.DataGridView1
        Me.DataGridViewSpellingManager1.ErrorGlyphSize = 7
        Me.DataGridViewSpellingManager1.RapidSpellAsYouType = Me.RapidSpellAsYouTypeGrid
        Me.DataGridViewSpellingManager1.ShowErrorGlyph = False
        Me.DataGridViewSpellingManager1.ShowErrorUnderline = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.ColumnHeadersHeight = 32
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnIndex, Me.ColumnEpigraph})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EnableHeadersVisualStyles = False
        Me.DataGridView1.GridColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.DataGridView1.HighlightSelectedColumnHeaders = False
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView1.RowTemplate.Height = 32
        Me.DataGridView1.SelectAllSignVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(933, 413)
        Me.DataGridView1.TabIndex = 7
        '
        'ColumnIndex
        '
        Me.ColumnIndex.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnIndex.HeaderText = "Index"
        Me.ColumnIndex.Name = "ColumnIndex"
        Me.ColumnIndex.ReadOnly = True
        Me.ColumnIndex.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnIndex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColumnIndex.TextAlignment = System.Drawing.StringAlignment.Center
        Me.ColumnIndex.Width = 70
        Me.ColumnIndex.WordWrap = True
        '
        'ColumnEpigraph
        '
        Me.ColumnEpigraph.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnEpigraph.HeaderText = "Epigraph"
        Me.ColumnEpigraph.Name = "ColumnEpigraph"
        Me.ColumnEpigraph.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(104, 98)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Enabled = False
        Me.UndoToolStripMenuItem.Image = My.Resources.Resources.Undo16
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(100, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Enabled = False
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.ShowShortcutKeys = False
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Enabled = False
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.ShowShortcutKeys = False
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Enabled = False
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.ShowShortcutKeys = False
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'RapidSpellAsYouTypeGrid
        '
        Me.RapidSpellAsYouTypeGrid.AddMenuText = "Add"
        Me.RapidSpellAsYouTypeGrid.AllowAnyCase = False
        Me.RapidSpellAsYouTypeGrid.AllowMixedCase = False
        Me.RapidSpellAsYouTypeGrid.AutoCorrectEnabled = True
        Me.RapidSpellAsYouTypeGrid.CheckAsYouType = True
        Me.RapidSpellAsYouTypeGrid.CheckCompoundWords = False
        Me.RapidSpellAsYouTypeGrid.CheckDisabledTextBoxes = False
        Me.RapidSpellAsYouTypeGrid.CheckReadOnlyTextBoxes = False
        Me.RapidSpellAsYouTypeGrid.ConsiderationRange = 500
        Me.RapidSpellAsYouTypeGrid.ContextMenuStripEnabled = True
        Me.RapidSpellAsYouTypeGrid.DictFilePath = Nothing
        Me.RapidSpellAsYouTypeGrid.FindCapitalizedSuggestions = False
        Me.RapidSpellAsYouTypeGrid.GUILanguage = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouTypeGrid.IgnoreAllMenuText = "Ignore All"
        Me.RapidSpellAsYouTypeGrid.IgnoreCapitalizedWords = False
        Me.RapidSpellAsYouTypeGrid.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellAsYouTypeGrid.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellAsYouTypeGrid.IgnoreMenuText = "Ignore"
        Me.RapidSpellAsYouTypeGrid.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellAsYouTypeGrid.IgnoreWordsWithDigits = True
        Me.RapidSpellAsYouTypeGrid.IgnoreXML = False
        Me.RapidSpellAsYouTypeGrid.IncludeUserDictionaryInSuggestions = True
        Me.RapidSpellAsYouTypeGrid.LanguageParser = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouTypeGrid.LookIntoHyphenatedText = True
        Me.RapidSpellAsYouTypeGrid.OptionsEnabled = False
        Me.RapidSpellAsYouTypeGrid.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellAsYouTypeGrid.OptionsStorageLocation = Keyoti.RapidSpell.Options.UserOptions.StorageType.CommonDocumentsFolder
        Me.RapidSpellAsYouTypeGrid.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellAsYouTypeGrid.SeparateHyphenWords = False
        Me.RapidSpellAsYouTypeGrid.ShowAddMenuOption = True
        Me.RapidSpellAsYouTypeGrid.ShowCutCopyPasteMenuOnTextBoxBase = True
        Me.RapidSpellAsYouTypeGrid.ShowSuggestionsContextMenu = False
        Me.RapidSpellAsYouTypeGrid.ShowSuggestionsWhenTextIsSelected = False
        Me.RapidSpellAsYouTypeGrid.SuggestionsMethod = Keyoti.RapidSpell.SuggestionsMethodType.Hybrid
        Me.RapidSpellAsYouTypeGrid.SuggestSplitWords = True
        Me.RapidSpellAsYouTypeGrid.TextBoxBase = Nothing
        Me.RapidSpellAsYouTypeGrid.TextComponent = Nothing
        Me.RapidSpellAsYouTypeGrid.UnderlineColor = System.Drawing.Color.Red
        Me.RapidSpellAsYouTypeGrid.UnderlineStyle = Keyoti.RapidSpell.UnderlineStyle.Curly
        Me.RapidSpellAsYouTypeGrid.UpdateAllTextBoxes = True
        Me.RapidSpellAsYouTypeGrid.UserDictionaryFile = ""
        Me.RapidSpellAsYouTypeGrid.V2Parser = True
        Me.RapidSpellAsYouTypeGrid.WarnDuplicates = True
        '
        'PrintDocument1
        '
        '
        'Thesaurus1
        '
        Me.Thesaurus1.DialogFormProvider = DefaultDialogFormProvider1
        Me.Thesaurus1.TextBoxBase = Nothing
        Me.Thesaurus1.TextBoxBases = Nothing
        Me.Thesaurus1.ThesaurusControlProvider = DefaultThesaurusControlProvider1
        Me.Thesaurus1.ThirdPartyTextComponent = Nothing
        Me.Thesaurus1.ThirdPartyTextComponents = Nothing
        '
        'RapidSpellDialog1
        '
        Me.RapidSpellDialog1.AllOperationScope = Keyoti.RapidSpell.OperationScope.CurrentField
        Me.RapidSpellDialog1.AllowAnyCase = False
        Me.RapidSpellDialog1.AllowMixedCase = False
        Me.RapidSpellDialog1.AlwaysShowDialog = False
        Me.RapidSpellDialog1.BackColor = System.Drawing.Color.Empty
        Me.RapidSpellDialog1.CheckCompoundWords = False
        Me.RapidSpellDialog1.CheckDisabledTextBoxes = False
        Me.RapidSpellDialog1.CheckFromStartOfTextOnMultiples = True
        Me.RapidSpellDialog1.CheckReadOnlyTextBoxes = False
        Me.RapidSpellDialog1.ConsiderationRange = 500
        Me.RapidSpellDialog1.ControlBox = True
        Me.RapidSpellDialog1.DictFilePath = Nothing
        Me.RapidSpellDialog1.FindCapitalizedSuggestions = False
        Me.RapidSpellDialog1.ForeColor = System.Drawing.Color.Empty
        Me.RapidSpellDialog1.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.RapidSpellDialog1.GUILanguage = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellDialog1.Icon = Nothing
        Me.RapidSpellDialog1.IgnoreCapitalizedWords = False
        Me.RapidSpellDialog1.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellDialog1.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellDialog1.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellDialog1.IgnoreWordsWithDigits = True
        Me.RapidSpellDialog1.IgnoreXML = False
        Me.RapidSpellDialog1.IncludeUserDictionaryInSuggestions = True
        Me.RapidSpellDialog1.LanguageParser = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellDialog1.Location = New System.Drawing.Point(17, 62)
        Me.RapidSpellDialog1.LookIntoHyphenatedText = True
        Me.RapidSpellDialog1.MdiParent = Nothing
        Me.RapidSpellDialog1.MinimizeBox = True
        Me.RapidSpellDialog1.Modal = False
        Me.RapidSpellDialog1.ModalAutoDispose = True
        Me.RapidSpellDialog1.ModalOwner = Nothing
        Me.RapidSpellDialog1.NumberSuggestionList = False
        Me.RapidSpellDialog1.OptionsEnabled = False
        Me.RapidSpellDialog1.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellDialog1.OptionsStorageLocation = Keyoti.RapidSpell.Options.UserOptions.StorageType.CommonDocumentsFolder
        Me.RapidSpellDialog1.QueryTextBoxMultiline = True
        Me.RapidSpellDialog1.SeparateHyphenWords = False
        Me.RapidSpellDialog1.ShowContextSentence = True
        Me.RapidSpellDialog1.ShowFinishedBoxAtEnd = True
        Me.RapidSpellDialog1.ShowInTaskbar = False
        Me.RapidSpellDialog1.ShowOptionForCheckAsYouType = True
        Me.RapidSpellDialog1.ShowOptionForMultipleUserDictionaries = True
        Me.RapidSpellDialog1.ShowOptionsButton = True
        Me.RapidSpellDialog1.ShowUndoButton = True
        Me.RapidSpellDialog1.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Auto
        Me.RapidSpellDialog1.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.RapidSpellDialog1.SuggestionsMethod = Keyoti.RapidSpell.SuggestionsMethodType.Hybrid
        Me.RapidSpellDialog1.SuggestSplitWords = True
        Me.RapidSpellDialog1.TextBoxBaseToCheck = Nothing
        Me.RapidSpellDialog1.Texts.AddButtonText = "A&dd"
        Me.RapidSpellDialog1.Texts.CancelButtonText = "Canc&el"
        Me.RapidSpellDialog1.Texts.ChangeAllButtonText = "Chan&ge All"
        Me.RapidSpellDialog1.Texts.ChangeButtonText = "&Change"
        Me.RapidSpellDialog1.Texts.CheckCompletePopUpText = "The spelling check is complete."
        Me.RapidSpellDialog1.Texts.CheckCompletePopUpTitle = "Spelling"
        Me.RapidSpellDialog1.Texts.CheckingSpellingText = "Checking Document..."
        Me.RapidSpellDialog1.Texts.DialogTitleText = "Spelling"
        Me.RapidSpellDialog1.Texts.FindingSuggestionsLabelText = "Finding Suggestions..."
        Me.RapidSpellDialog1.Texts.FindSuggestionsLabelText = "Find Suggestions?"
        Me.RapidSpellDialog1.Texts.FinishedCheckingSelectionPopUpText = "Finished checking selection, would you like to check the rest of the text?"
        Me.RapidSpellDialog1.Texts.FinishedCheckingSelectionPopUpTitle = "Finished Checking Selection"
        Me.RapidSpellDialog1.Texts.IgnoreAllButtonText = "Ignore &All"
        Me.RapidSpellDialog1.Texts.IgnoreButtonText = "&Ignore"
        Me.RapidSpellDialog1.Texts.InDictionaryLabelText = "In Dictionary:"
        Me.RapidSpellDialog1.Texts.LoadingDictionaryText = "Loading Dictionary..."
        Me.RapidSpellDialog1.Texts.NoSuggestionsText = "No Suggestions."
        Me.RapidSpellDialog1.Texts.NotInDictionaryLabelText = "Not In Dictionary:"
        Me.RapidSpellDialog1.Texts.OptionsButtonText = "Options..."
        Me.RapidSpellDialog1.Texts.OptionsFormAdvancedSettingsText = "Advanced Settings"
        Me.RapidSpellDialog1.Texts.OptionsFormAlwaysSuggestCorrectionsText = "Always suggest corrections"
        Me.RapidSpellDialog1.Texts.OptionsFormBasicSettingsText = "Basic Settings"
        Me.RapidSpellDialog1.Texts.OptionsFormCancelText = "Cancel"
        Me.RapidSpellDialog1.Texts.OptionsFormCheckAsYouTypeText = "Check spelling as you type"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreImproperCaseText = "Ignore improper case (eg. ""australia"", ""tABle"")"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreInternetAddressesText = "Ignore internet addresses and emails"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreWordsInUppercaseText = "Ignore words in UPPERCASE"
        Me.RapidSpellDialog1.Texts.OptionsFormIgnoreWordsWithNumbersText = "Ignore words with numbers"
        Me.RapidSpellDialog1.Texts.OptionsFormOKText = "OK"
        Me.RapidSpellDialog1.Texts.OptionsFormRecheckTextText = "Recheck Text"
        Me.RapidSpellDialog1.Texts.OptionsFormSuggestFromMainDictionaryOnlyText = "Suggest from main dictionary only"
        Me.RapidSpellDialog1.Texts.OptionsFormTitleText = "Spelling"
        Me.RapidSpellDialog1.Texts.OptionsFormUserDictionaryEditText = "User Dictionary..."
        Me.RapidSpellDialog1.Texts.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellDialog1.Texts.ResumeButtonText = "&Resume"
        Me.RapidSpellDialog1.Texts.SuggestionsLabelText = "Suggestions:"
        Me.RapidSpellDialog1.Texts.UndoButtonText = "Undo"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormAddText = "Add"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormCancelText = "Cancel"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormContentsText = "User Dictionary Contents"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormDeleteText = "Delete"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormDictionaryLabelText = "Dictionary:"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormOKText = "OK"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormTitleText = "User Dictionary"
        Me.RapidSpellDialog1.Texts.UserDictionaryFormWordLabelText = "Word:"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormAddFileText = "Add..."
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormCancelText = "Cancel"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormChangeDefaultText = "Change Default"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormDeleteText = "Delete"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormDictionaryLabelText = "Dictionary:"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormEditFileText = "Edit Word List..."
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormGroupBoxTitleText = "Dictionary List"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormNewFileText = "New..."
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormOKText = "OK"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormRemoveFileText = "Remove"
        Me.RapidSpellDialog1.Texts.UserDictionarySelectFormTitleText = "User Dictionary"
        Me.RapidSpellDialog1.ThirdPartyTextComponentToCheck = Nothing
        Me.RapidSpellDialog1.TopLevel = True
        Me.RapidSpellDialog1.TopMost = False
        Me.RapidSpellDialog1.UserDictionaryFile = ""
        Me.RapidSpellDialog1.V2Parser = True
        Me.RapidSpellDialog1.WarnDuplicates = True
        '
        'TextBoxSelection
        '
        Me.TextBoxSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSelection.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxSelection.Border.Class = "TextBoxBorder"
        Me.TextBoxSelection.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxSelection.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TextBoxSelection.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxSelection.ForeColor = System.Drawing.Color.Black
        Me.TextBoxSelection.HideSelection = False
        Me.TextBoxSelection.Location = New System.Drawing.Point(116, 20)
        Me.TextBoxSelection.MaxLength = 1000
        Me.TextBoxSelection.Multiline = True
        Me.TextBoxSelection.Name = "TextBoxSelection"
        Me.TextBoxSelection.Size = New System.Drawing.Size(794, 66)
        Me.TextBoxSelection.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Selected epigraph:"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.Lemon)
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(215, 24)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'ToolTip1
        '
        '
        'RapidSpellDialogCoupler1
        '
        Me.RapidSpellDialogCoupler1.RapidSpellAsYouType = Me.RapidSpellAsYouTypeGrid
        Me.RapidSpellDialogCoupler1.RapidSpellDialog = Me.RapidSpellDialog1
        '
        'RadRibbonBar1
        '
        Me.RadRibbonBar1.CommandTabs.AddRange(New Telerik.WinControls.RadItem() {Me.RibbonTab1})
        Me.RadRibbonBar1.ExitButton.Text = "Exit"
        Me.RadRibbonBar1.LocalizationSettings.LayoutModeText = "Simplified Layout"
        Me.RadRibbonBar1.Location = New System.Drawing.Point(0, 0)
        Me.RadRibbonBar1.Name = "RadRibbonBar1"
        Me.RadRibbonBar1.OptionsButton.Text = "Options"
        Me.RadRibbonBar1.ShowExpandButton = False
        Me.RadRibbonBar1.Size = New System.Drawing.Size(933, 103)
        Me.RadRibbonBar1.StartButtonImage = CType(resources.GetObject("RadRibbonBar1.StartButtonImage"), System.Drawing.Image)
        Me.RadRibbonBar1.TabIndex = 113
        Me.RadRibbonBar1.Text = "Epigraphs"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.UI.RadRibbonBarElement).Text = "Epigraphs"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2).GetChildAt(1), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(3), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(0), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopWidth = 1.0!
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(182, Byte), Integer))
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.LightVisualElement).BorderTopShadowColor = System.Drawing.Color.Transparent
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.RadItem).Text = "Home"
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadDropDownButtonElement).Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(6).GetChildAt(2), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        '
        'RibbonTab1
        '
        CType(Me.RibbonTab1, Telerik.WinControls.UI.LightVisualElement).AutoEllipsis = False
        CType(Me.RibbonTab1, Telerik.WinControls.UI.LightVisualElement).DisabledTextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.RibbonTab1.IsSelected = True
        Me.RibbonTab1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarGroup1, Me.RadRibbonBarGroup2, Me.RadRibbonBarGroup4, Me.RadRibbonBarGroup3, Me.RadRibbonBarGroup5, Me.RadRibbonBarGroup6, Me.RadRibbonBarGroup8, Me.RadRibbonBarGroup7})
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Home"
        CType(Me.RibbonTab1, Telerik.WinControls.UI.LightVisualElement).TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        CType(Me.RibbonTab1, Telerik.WinControls.RadElement).UseCompatibleTextRendering = False
        CType(Me.RibbonTab1, Telerik.WinControls.UI.RadPageViewItem).UseMnemonic = False
        '
        'RadRibbonBarGroup1
        '
        Me.RadRibbonBarGroup1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementOpen, Me.RadRibbonBarButtonGroup1})
        Me.RadRibbonBarGroup1.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup1.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup1.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup1.Name = "RadRibbonBarGroup1"
        Me.RadRibbonBarGroup1.Text = ""
        Me.RadRibbonBarGroup1.UseCompatibleTextRendering = False
        '
        'RadButtonElementOpen
        '
        Me.RadButtonElementOpen.DisabledImage = Nothing
        Me.RadButtonElementOpen.EnabledImage = My.Resources.Resources.Folder_Open_32x32_scale_100
        Me.RadButtonElementOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementOpen.Image = My.Resources.Resources.Folder_Open_32x32_scale_100
        Me.RadButtonElementOpen.ImageAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementOpen.IsEnabled = True
        Me.RadButtonElementOpen.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementOpen.Name = "RadButtonElementOpen"
        Me.RadButtonElementOpen.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementOpen.Tag = "FolderOpen"
        Me.RadButtonElementOpen.Text = "Open"
        Me.RadButtonElementOpen.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementOpen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementOpen.UseCompatibleTextRendering = False
        '
        'RadRibbonBarButtonGroup1
        '
        Me.RadRibbonBarButtonGroup1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementNew, Me.RadButtonElementSave, Me.RadButtonElementSaveAs})
        Me.RadRibbonBarButtonGroup1.Name = "RadRibbonBarButtonGroup1"
        Me.RadRibbonBarButtonGroup1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.RadRibbonBarButtonGroup1.Padding = New System.Windows.Forms.Padding(1)
        Me.RadRibbonBarButtonGroup1.ShowBorder = False
        '
        'RadButtonElementNew
        '
        Me.RadButtonElementNew.DisabledImage = Nothing
        Me.RadButtonElementNew.EnabledImage = My.Resources.Resources.Document_Green_16x16_scale_100
        Me.RadButtonElementNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementNew.Image = My.Resources.Resources.Document_Green_16x16_scale_100
        Me.RadButtonElementNew.IsEnabled = True
        Me.RadButtonElementNew.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementNew.Name = "RadButtonElementNew"
        Me.RadButtonElementNew.ShowBorder = False
        Me.RadButtonElementNew.Text = "New"
        Me.RadButtonElementNew.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementSave
        '
        Me.RadButtonElementSave.DisabledImage = Nothing
        Me.RadButtonElementSave.EnabledImage = My.Resources.Resources.Save_16x16_scale_100
        Me.RadButtonElementSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSave.Image = My.Resources.Resources.Save_16x16_scale_100
        Me.RadButtonElementSave.IsEnabled = True
        Me.RadButtonElementSave.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementSave.Name = "RadButtonElementSave"
        Me.RadButtonElementSave.ShowBorder = False
        Me.RadButtonElementSave.Text = "Save"
        Me.RadButtonElementSave.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementSaveAs
        '
        Me.RadButtonElementSaveAs.DisabledImage = Nothing
        Me.RadButtonElementSaveAs.EnabledImage = My.Resources.Resources.Save_As_16x16_scale_100
        Me.RadButtonElementSaveAs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSaveAs.Image = My.Resources.Resources.Save_As_16x16_scale_100
        Me.RadButtonElementSaveAs.IsEnabled = True
        Me.RadButtonElementSaveAs.Name = "RadButtonElementSaveAs"
        Me.RadButtonElementSaveAs.ShowBorder = False
        Me.RadButtonElementSaveAs.Text = "Save As"
        Me.RadButtonElementSaveAs.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementSaveAs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadRibbonBarGroup2
        '
        Me.RadRibbonBarGroup2.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementPaste, Me.RadRibbonBarButtonGroup2})
        Me.RadRibbonBarGroup2.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup2.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup2.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup2.Name = "RadRibbonBarGroup2"
        Me.RadRibbonBarGroup2.Text = ""
        Me.RadRibbonBarGroup2.UseCompatibleTextRendering = False
        '
        'RadButtonElementPaste
        '
        Me.RadButtonElementPaste.CanFocus = False
        Me.RadButtonElementPaste.DisabledImage = Nothing
        Me.RadButtonElementPaste.EnabledImage = My.Resources.Resources.Paste_32x32_scale_100
        Me.RadButtonElementPaste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementPaste.Image = My.Resources.Resources.Paste_32x32_scale_100
        Me.RadButtonElementPaste.ImageAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementPaste.IsEnabled = True
        Me.RadButtonElementPaste.Name = "RadButtonElementPaste"
        Me.RadButtonElementPaste.Text = "Paste"
        Me.RadButtonElementPaste.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementPaste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'RadRibbonBarButtonGroup2
        '
        Me.RadRibbonBarButtonGroup2.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementCut, Me.RadButtonElementCopy})
        Me.RadRibbonBarButtonGroup2.Name = "RadRibbonBarButtonGroup2"
        Me.RadRibbonBarButtonGroup2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.RadRibbonBarButtonGroup2.Padding = New System.Windows.Forms.Padding(1)
        Me.RadRibbonBarButtonGroup2.ShowBorder = False
        '
        'RadButtonElementCut
        '
        Me.RadButtonElementCut.CanFocus = False
        Me.RadButtonElementCut.DisabledImage = Nothing
        Me.RadButtonElementCut.EnabledImage = My.Resources.Resources.Cut_16x16_scale_100
        Me.RadButtonElementCut.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementCut.Image = My.Resources.Resources.Cut_16x16_scale_100
        Me.RadButtonElementCut.IsEnabled = True
        Me.RadButtonElementCut.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementCut.Name = "RadButtonElementCut"
        Me.RadButtonElementCut.ShowBorder = False
        Me.RadButtonElementCut.Text = "Cut"
        Me.RadButtonElementCut.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementCut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementCopy
        '
        Me.RadButtonElementCopy.CanFocus = False
        Me.RadButtonElementCopy.DisabledImage = Nothing
        Me.RadButtonElementCopy.EnabledImage = My.Resources.Resources.Copy_16x16_scale_100
        Me.RadButtonElementCopy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementCopy.Image = My.Resources.Resources.Copy_16x16_scale_100
        Me.RadButtonElementCopy.IsEnabled = True
        Me.RadButtonElementCopy.Name = "RadButtonElementCopy"
        Me.RadButtonElementCopy.ShowBorder = False
        Me.RadButtonElementCopy.Text = "Copy"
        Me.RadButtonElementCopy.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadRibbonBarGroup4
        '
        Me.RadRibbonBarGroup4.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementRandomSelection})
        Me.RadRibbonBarGroup4.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup4.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.Name = "RadRibbonBarGroup4"
        Me.RadRibbonBarGroup4.Text = ""
        Me.RadRibbonBarGroup4.UseCompatibleTextRendering = False
        '
        'RadButtonElementRandomSelection
        '
        Me.RadButtonElementRandomSelection.DisabledImage = Nothing
        Me.RadButtonElementRandomSelection.EnabledImage = My.Resources.Resources.Shuffle_2_32x32_scale_100
        Me.RadButtonElementRandomSelection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementRandomSelection.Image = My.Resources.Resources.Shuffle_2_32x32_scale_100
        Me.RadButtonElementRandomSelection.ImageAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementRandomSelection.IsEnabled = True
        Me.RadButtonElementRandomSelection.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementRandomSelection.Name = "RadButtonElementRandomSelection"
        Me.RadButtonElementRandomSelection.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementRandomSelection.Tag = ""
        Me.RadButtonElementRandomSelection.Text = "Random Selection"
        Me.RadButtonElementRandomSelection.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementRandomSelection.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementRandomSelection.UseCompatibleTextRendering = False
        '
        'RadRibbonBarGroup3
        '
        Me.RadRibbonBarGroup3.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarButtonGroup3})
        Me.RadRibbonBarGroup3.Name = "RadRibbonBarGroup3"
        Me.RadRibbonBarGroup3.Text = ""
        '
        'RadRibbonBarButtonGroup3
        '
        Me.RadRibbonBarButtonGroup3.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementInsertRow, Me.RadButtonElementDeleteRow, Me.RadButtonElementImport})
        Me.RadRibbonBarButtonGroup3.Name = "RadRibbonBarButtonGroup3"
        Me.RadRibbonBarButtonGroup3.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.RadRibbonBarButtonGroup3.Padding = New System.Windows.Forms.Padding(1)
        Me.RadRibbonBarButtonGroup3.ShowBorder = False
        '
        'RadButtonElementInsertRow
        '
        Me.RadButtonElementInsertRow.DisabledImage = Nothing
        Me.RadButtonElementInsertRow.EnabledImage = My.Resources.Resources.Row_Insert_Above_16x16_scale_100
        Me.RadButtonElementInsertRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementInsertRow.Image = My.Resources.Resources.Row_Insert_Above_16x16_scale_100
        Me.RadButtonElementInsertRow.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementInsertRow.IsEnabled = True
        Me.RadButtonElementInsertRow.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementInsertRow.Name = "RadButtonElementInsertRow"
        Me.RadButtonElementInsertRow.ShowBorder = False
        Me.RadButtonElementInsertRow.Text = "Insert Row Above"
        Me.RadButtonElementInsertRow.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementInsertRow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementDeleteRow
        '
        Me.RadButtonElementDeleteRow.DisabledImage = Nothing
        Me.RadButtonElementDeleteRow.EnabledImage = My.Resources.Resources.Row_Delete_16x16_scale_100
        Me.RadButtonElementDeleteRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementDeleteRow.Image = My.Resources.Resources.Row_Delete_16x16_scale_100
        Me.RadButtonElementDeleteRow.IsEnabled = True
        Me.RadButtonElementDeleteRow.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementDeleteRow.Name = "RadButtonElementDeleteRow"
        Me.RadButtonElementDeleteRow.ShowBorder = False
        Me.RadButtonElementDeleteRow.Text = "Delete Row(s)"
        Me.RadButtonElementDeleteRow.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementDeleteRow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementImport
        '
        Me.RadButtonElementImport.DisabledImage = Nothing
        Me.RadButtonElementImport.EnabledImage = My.Resources.Resources.dbTable_Import_16x16_scale_100
        Me.RadButtonElementImport.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementImport.Image = My.Resources.Resources.dbTable_Import_16x16_scale_100
        Me.RadButtonElementImport.IsEnabled = True
        Me.RadButtonElementImport.Name = "RadButtonElementImport"
        Me.RadButtonElementImport.ShowBorder = False
        Me.RadButtonElementImport.Text = "Import"
        Me.RadButtonElementImport.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementImport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadRibbonBarGroup5
        '
        Me.RadRibbonBarGroup5.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementSpelling, Me.RadButtonElementThesaurus})
        Me.RadRibbonBarGroup5.Name = "RadRibbonBarGroup5"
        Me.RadRibbonBarGroup5.Text = ""
        '
        'RadButtonElementSpelling
        '
        Me.RadButtonElementSpelling.DisabledImage = Nothing
        Me.RadButtonElementSpelling.EnabledImage = My.Resources.Resources.Spell_Check_32x32_scale_100
        Me.RadButtonElementSpelling.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSpelling.Image = My.Resources.Resources.Spell_Check_32x32_scale_100
        Me.RadButtonElementSpelling.ImageAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementSpelling.IsEnabled = True
        Me.RadButtonElementSpelling.Name = "RadButtonElementSpelling"
        Me.RadButtonElementSpelling.Text = "Spelling"
        Me.RadButtonElementSpelling.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementSpelling.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'RadButtonElementThesaurus
        '
        Me.RadButtonElementThesaurus.DisabledImage = Nothing
        Me.RadButtonElementThesaurus.EnabledImage = My.Resources.Resources.Thesaurus_32x32_scale_100
        Me.RadButtonElementThesaurus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementThesaurus.Image = My.Resources.Resources.Thesaurus_32x32_scale_100
        Me.RadButtonElementThesaurus.ImageAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementThesaurus.IsEnabled = True
        Me.RadButtonElementThesaurus.Name = "RadButtonElementThesaurus"
        Me.RadButtonElementThesaurus.Text = "Thesaurus"
        Me.RadButtonElementThesaurus.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementThesaurus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'RadRibbonBarGroup6
        '
        Me.RadRibbonBarGroup6.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarButtonGroup4})
        Me.RadRibbonBarGroup6.Name = "RadRibbonBarGroup6"
        Me.RadRibbonBarGroup6.Text = ""
        '
        'RadRibbonBarButtonGroup4
        '
        Me.RadRibbonBarButtonGroup4.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementUndo, Me.RadButtonElementRedo})
        Me.RadRibbonBarButtonGroup4.Name = "RadRibbonBarButtonGroup4"
        Me.RadRibbonBarButtonGroup4.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.RadRibbonBarButtonGroup4.Padding = New System.Windows.Forms.Padding(1)
        Me.RadRibbonBarButtonGroup4.ShowBorder = False
        '
        'RadButtonElementUndo
        '
        Me.RadButtonElementUndo.DisabledImage = Nothing
        Me.RadButtonElementUndo.EnabledImage = My.Resources.Resources.Undo_16x16_scale_100
        Me.RadButtonElementUndo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementUndo.Image = My.Resources.Resources.Undo_16x16_scale_100
        Me.RadButtonElementUndo.IsEnabled = True
        Me.RadButtonElementUndo.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementUndo.Name = "RadButtonElementUndo"
        Me.RadButtonElementUndo.ShowBorder = False
        Me.RadButtonElementUndo.Text = "Undo"
        Me.RadButtonElementUndo.TextAlignment = System.Drawing.ContentAlignment.TopLeft
        Me.RadButtonElementUndo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementRedo
        '
        Me.RadButtonElementRedo.DisabledImage = Nothing
        Me.RadButtonElementRedo.EnabledImage = My.Resources.Resources.Redo_16x16_scale_100
        Me.RadButtonElementRedo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementRedo.Image = My.Resources.Resources.Redo_16x16_scale_100
        Me.RadButtonElementRedo.IsEnabled = True
        Me.RadButtonElementRedo.Name = "RadButtonElementRedo"
        Me.RadButtonElementRedo.ShowBorder = False
        Me.RadButtonElementRedo.Text = "Redo"
        Me.RadButtonElementRedo.TextAlignment = System.Drawing.ContentAlignment.TopLeft
        Me.RadButtonElementRedo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadRibbonBarGroup8
        '
        Me.RadRibbonBarGroup8.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarButtonGroup5})
        Me.RadRibbonBarGroup8.Name = "RadRibbonBarGroup8"
        Me.RadRibbonBarGroup8.Text = ""
        '
        'RadRibbonBarButtonGroup5
        '
        Me.RadRibbonBarButtonGroup5.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementPrint, Me.RadButtonElementPrintPreview})
        Me.RadRibbonBarButtonGroup5.Name = "RadRibbonBarButtonGroup5"
        Me.RadRibbonBarButtonGroup5.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.RadRibbonBarButtonGroup5.Padding = New System.Windows.Forms.Padding(1)
        Me.RadRibbonBarButtonGroup5.ShowBorder = False
        '
        'RadButtonElementPrint
        '
        Me.RadButtonElementPrint.DisabledImage = Nothing
        Me.RadButtonElementPrint.EnabledImage = My.Resources.Resources.Print_16x16_scale_100
        Me.RadButtonElementPrint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementPrint.Image = My.Resources.Resources.Print_16x16_scale_100
        Me.RadButtonElementPrint.IsEnabled = True
        Me.RadButtonElementPrint.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.RadButtonElementPrint.Name = "RadButtonElementPrint"
        Me.RadButtonElementPrint.ShowBorder = False
        Me.RadButtonElementPrint.Text = "Print"
        Me.RadButtonElementPrint.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadButtonElementPrintPreview
        '
        Me.RadButtonElementPrintPreview.DisabledImage = Nothing
        Me.RadButtonElementPrintPreview.EnabledImage = My.Resources.Resources.Print_View_16x16_scale_100
        Me.RadButtonElementPrintPreview.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementPrintPreview.Image = My.Resources.Resources.Print_View_16x16_scale_100
        Me.RadButtonElementPrintPreview.IsEnabled = True
        Me.RadButtonElementPrintPreview.Name = "RadButtonElementPrintPreview"
        Me.RadButtonElementPrintPreview.ShowBorder = False
        Me.RadButtonElementPrintPreview.Text = "Print Preview"
        Me.RadButtonElementPrintPreview.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadButtonElementPrintPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'RadRibbonBarGroup7
        '
        Me.RadRibbonBarGroup7.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementOptions})
        Me.RadRibbonBarGroup7.Name = "RadRibbonBarGroup7"
        Me.RadRibbonBarGroup7.Text = ""
        '
        'RadButtonElementOptions
        '
        Me.RadButtonElementOptions.DisabledImage = Nothing
        Me.RadButtonElementOptions.EnabledImage = My.Resources.Resources.Settings_32x32_scale_100
        Me.RadButtonElementOptions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementOptions.Image = My.Resources.Resources.Settings_32x32_scale_100
        Me.RadButtonElementOptions.ImageAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementOptions.IsEnabled = True
        Me.RadButtonElementOptions.Name = "RadButtonElementOptions"
        Me.RadButtonElementOptions.Text = "Options"
        Me.RadButtonElementOptions.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementOptions.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel1.Controls.Add(Me.TextBoxSelection)
        Me.MyRadPanel1.Controls.Add(Me.Label1)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 103)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(933, 104)
        Me.MyRadPanel1.TabIndex = 114
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 1.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.VisualElement).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        '
        'MyRadPanel2
        '
        Me.MyRadPanel2.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel2.Controls.Add(Me.DataGridView1)
        Me.MyRadPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanel2.Location = New System.Drawing.Point(0, 207)
        Me.MyRadPanel2.Name = "MyRadPanel2"
        Me.MyRadPanel2.RootElement.EnableElementShadow = False
        Me.MyRadPanel2.Size = New System.Drawing.Size(933, 413)
        Me.MyRadPanel2.TabIndex = 115
        '
        'MyRadPanel3
        '
        Me.MyRadPanel3.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel3.Controls.Add(Me.RadButtonCancel)
        Me.MyRadPanel3.Controls.Add(Me.RadButtonOK)
        Me.MyRadPanel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MyRadPanel3.Location = New System.Drawing.Point(0, 620)
        Me.MyRadPanel3.Name = "MyRadPanel3"
        Me.MyRadPanel3.RootElement.EnableElementShadow = False
        Me.MyRadPanel3.Size = New System.Drawing.Size(933, 58)
        Me.MyRadPanel3.TabIndex = 116
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 1.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.VisualElement).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        '
        'RadButtonCancel
        '
        Me.RadButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.RadButtonCancel.DisabledImage = Nothing
        Me.RadButtonCancel.EnabledImage = Nothing
        Me.RadButtonCancel.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonCancel.ImageName = ""
        Me.RadButtonCancel.ImageSize = 16
        Me.RadButtonCancel.IsDisabled = False
        Me.RadButtonCancel.Location = New System.Drawing.Point(800, 18)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 37
        Me.RadButtonCancel.Text = "&Cancel"
        '
        'RadButtonOK
        '
        Me.RadButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.RadButtonOK.DisabledImage = Nothing
        Me.RadButtonOK.EnabledImage = Nothing
        Me.RadButtonOK.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonOK.ImageName = ""
        Me.RadButtonOK.ImageSize = 16
        Me.RadButtonOK.IsDisabled = False
        Me.RadButtonOK.Location = New System.Drawing.Point(684, 18)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 36
        Me.RadButtonOK.Text = "&OK"
        '
        'RapidSpellAsYouTypeSelectionTextBox
        '
        Me.RapidSpellAsYouTypeSelectionTextBox.AddMenuText = "Add"
        Me.RapidSpellAsYouTypeSelectionTextBox.AllowAnyCase = False
        Me.RapidSpellAsYouTypeSelectionTextBox.AllowMixedCase = False
        Me.RapidSpellAsYouTypeSelectionTextBox.AutoCorrectEnabled = True
        Me.RapidSpellAsYouTypeSelectionTextBox.CheckAsYouType = True
        Me.RapidSpellAsYouTypeSelectionTextBox.CheckCompoundWords = False
        Me.RapidSpellAsYouTypeSelectionTextBox.CheckDisabledTextBoxes = False
        Me.RapidSpellAsYouTypeSelectionTextBox.CheckReadOnlyTextBoxes = False
        Me.RapidSpellAsYouTypeSelectionTextBox.ConsiderationRange = 500
        Me.RapidSpellAsYouTypeSelectionTextBox.ContextMenuStripEnabled = True
        Me.RapidSpellAsYouTypeSelectionTextBox.DictFilePath = Nothing
        Me.RapidSpellAsYouTypeSelectionTextBox.FindCapitalizedSuggestions = False
        Me.RapidSpellAsYouTypeSelectionTextBox.GUILanguage = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreAllMenuText = "Ignore All"
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreCapitalizedWords = False
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreMenuText = "Ignore"
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreWordsWithDigits = True
        Me.RapidSpellAsYouTypeSelectionTextBox.IgnoreXML = False
        Me.RapidSpellAsYouTypeSelectionTextBox.IncludeUserDictionaryInSuggestions = True
        Me.RapidSpellAsYouTypeSelectionTextBox.LanguageParser = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouTypeSelectionTextBox.LookIntoHyphenatedText = True
        Me.RapidSpellAsYouTypeSelectionTextBox.OptionsEnabled = False
        Me.RapidSpellAsYouTypeSelectionTextBox.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellAsYouTypeSelectionTextBox.OptionsStorageLocation = Keyoti.RapidSpell.Options.UserOptions.StorageType.CommonDocumentsFolder
        Me.RapidSpellAsYouTypeSelectionTextBox.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellAsYouTypeSelectionTextBox.SeparateHyphenWords = False
        Me.RapidSpellAsYouTypeSelectionTextBox.ShowAddMenuOption = True
        Me.RapidSpellAsYouTypeSelectionTextBox.ShowCutCopyPasteMenuOnTextBoxBase = True
        Me.RapidSpellAsYouTypeSelectionTextBox.ShowSuggestionsContextMenu = False
        Me.RapidSpellAsYouTypeSelectionTextBox.ShowSuggestionsWhenTextIsSelected = False
        Me.RapidSpellAsYouTypeSelectionTextBox.SuggestionsMethod = Keyoti.RapidSpell.SuggestionsMethodType.Hybrid
        Me.RapidSpellAsYouTypeSelectionTextBox.SuggestSplitWords = True
        Me.RapidSpellAsYouTypeSelectionTextBox.TextBoxBase = Me.TextBoxSelection
        Me.RapidSpellAsYouTypeSelectionTextBox.TextComponent = Nothing
        Me.RapidSpellAsYouTypeSelectionTextBox.UnderlineColor = System.Drawing.Color.Red
        Me.RapidSpellAsYouTypeSelectionTextBox.UnderlineStyle = Keyoti.RapidSpell.UnderlineStyle.Curly
        Me.RapidSpellAsYouTypeSelectionTextBox.UpdateAllTextBoxes = True
        Me.RapidSpellAsYouTypeSelectionTextBox.UserDictionaryFile = ""
        Me.RapidSpellAsYouTypeSelectionTextBox.V2Parser = True
        Me.RapidSpellAsYouTypeSelectionTextBox.WarnDuplicates = True
        '
        'RapidSpellAsYouTypeGridTextEntry
        '
        Me.RapidSpellAsYouTypeGridTextEntry.AddMenuText = "Add"
        Me.RapidSpellAsYouTypeGridTextEntry.AllowAnyCase = False
        Me.RapidSpellAsYouTypeGridTextEntry.AllowMixedCase = False
        Me.RapidSpellAsYouTypeGridTextEntry.AutoCorrectEnabled = True
        Me.RapidSpellAsYouTypeGridTextEntry.CheckAsYouType = True
        Me.RapidSpellAsYouTypeGridTextEntry.CheckCompoundWords = False
        Me.RapidSpellAsYouTypeGridTextEntry.CheckDisabledTextBoxes = False
        Me.RapidSpellAsYouTypeGridTextEntry.CheckReadOnlyTextBoxes = False
        Me.RapidSpellAsYouTypeGridTextEntry.ConsiderationRange = 500
        Me.RapidSpellAsYouTypeGridTextEntry.ContextMenuStripEnabled = True
        Me.RapidSpellAsYouTypeGridTextEntry.DictFilePath = Nothing
        Me.RapidSpellAsYouTypeGridTextEntry.FindCapitalizedSuggestions = False
        Me.RapidSpellAsYouTypeGridTextEntry.GUILanguage = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreAllMenuText = "Ignore All"
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreCapitalizedWords = False
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreIncorrectSentenceCapitalization = False
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreInEnglishLowerCaseI = False
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreMenuText = "Ignore"
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreURLsAndEmailAddresses = True
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreWordsWithDigits = True
        Me.RapidSpellAsYouTypeGridTextEntry.IgnoreXML = False
        Me.RapidSpellAsYouTypeGridTextEntry.IncludeUserDictionaryInSuggestions = True
        Me.RapidSpellAsYouTypeGridTextEntry.LanguageParser = Keyoti.RapidSpell.LanguageType.English
        Me.RapidSpellAsYouTypeGridTextEntry.LookIntoHyphenatedText = True
        Me.RapidSpellAsYouTypeGridTextEntry.OptionsEnabled = False
        Me.RapidSpellAsYouTypeGridTextEntry.OptionsFileName = "RapidSpell_UserSettings.xml"
        Me.RapidSpellAsYouTypeGridTextEntry.OptionsStorageLocation = Keyoti.RapidSpell.Options.UserOptions.StorageType.CommonDocumentsFolder
        Me.RapidSpellAsYouTypeGridTextEntry.RemoveDuplicateWordText = "Remove duplicate word"
        Me.RapidSpellAsYouTypeGridTextEntry.SeparateHyphenWords = False
        Me.RapidSpellAsYouTypeGridTextEntry.ShowAddMenuOption = True
        Me.RapidSpellAsYouTypeGridTextEntry.ShowCutCopyPasteMenuOnTextBoxBase = True
        Me.RapidSpellAsYouTypeGridTextEntry.ShowSuggestionsContextMenu = False
        Me.RapidSpellAsYouTypeGridTextEntry.ShowSuggestionsWhenTextIsSelected = False
        Me.RapidSpellAsYouTypeGridTextEntry.SuggestionsMethod = Keyoti.RapidSpell.SuggestionsMethodType.Hybrid
        Me.RapidSpellAsYouTypeGridTextEntry.SuggestSplitWords = True
        Me.RapidSpellAsYouTypeGridTextEntry.TextBoxBase = Nothing
        Me.RapidSpellAsYouTypeGridTextEntry.TextComponent = Nothing
        Me.RapidSpellAsYouTypeGridTextEntry.UnderlineColor = System.Drawing.Color.Red
        Me.RapidSpellAsYouTypeGridTextEntry.UnderlineStyle = Keyoti.RapidSpell.UnderlineStyle.Curly
        Me.RapidSpellAsYouTypeGridTextEntry.UpdateAllTextBoxes = True
        Me.RapidSpellAsYouTypeGridTextEntry.UserDictionaryFile = ""
        Me.RapidSpellAsYouTypeGridTextEntry.V2Parser = True
        Me.RapidSpellAsYouTypeGridTextEntry.WarnDuplicates = True
        '
        'FormEpigraphs
        '
        Me.AcceptButton = Me.RadButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.RadButtonCancel
        Me.ClientSize = New System.Drawing.Size(933, 678)
        Me.Controls.Add(Me.MyRadPanel2)
        Me.Controls.Add(Me.MyRadPanel3)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpButton = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "FormEpigraphs"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Epigraphs"
        CType(Me.DataGridView1, ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.RadRibbonBar1, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel1, ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.MyRadPanel1.PerformLayout()
        CType(Me.MyRadPanel2, ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel2.ResumeLayout(False)
        CType(Me.MyRadPanel3, ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel3.ResumeLayout(False)
        CType(Me.RadButtonCancel, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadButtonOK, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
