Namespace CustomWordProblems
Partial Class WordProblemsTemplateEditor
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WordProblemsTemplateEditor))
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn3 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn4 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuperTooltipButtons = New DevComponents.DotNetBar.SuperTooltip()
        Me.ButtonNumber = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonObject1 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonName = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNameMale = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNameFemale = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAddition = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonSubtraction = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonMultiplication = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonDivision = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonParenthesisLeft = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonParenthesisRight = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonBracketLeft = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonBracketRight = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonPi = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonExponent = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonFixedValue = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonClear = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonCheckTemplate = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAdd = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAnswerName = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAnswerNameMale = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAnswerNameFemale = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAnswer = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAnswerObject1 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonObject2 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAnswerObject2 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonFormulaNum = New DevComponents.DotNetBar.ButtonX()
        Me.RadRibbonBar1 = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementNew = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadButtonElementOpen = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementSave = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadButtonElementSaveAs = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementReloadDefault = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.MyRadPanel2 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonActivateAll = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.PanelItems = New DevComponents.DotNetBar.PanelEx()
        Me.MyRadPanel3 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.RadButtonCancel = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.RadButtonOK = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.FlowLayoutTemplateTags = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutFormulaTags = New System.Windows.Forms.FlowLayoutPanel()
        Me.PanelTemplate = New DevComponents.DotNetBar.PanelEx()
        Me.TextBoxTemplate = New ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.TextBoxFormula = New ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl()
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelAnswerFormat = New DevComponents.DotNetBar.PanelEx()
        Me.TextBoxAnswer = New ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.PanelEx3 = New DevComponents.DotNetBar.PanelEx()
        Me.SuperTooltip1 = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.MyRadPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel3.SuspendLayout()
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.FlowLayoutTemplateTags.SuspendLayout()
        Me.FlowLayoutFormulaTags.SuspendLayout()
        Me.PanelTemplate.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.PanelAnswerFormat.SuspendLayout()
        Me.PanelEx3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridColumn1
        '
        Me.GridColumn1.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn1.HeaderText = "Preview"
        Me.GridColumn1.Name = "ColumnPreview"
        '
        'GridColumn2
        '
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridCheckBoxXEditControl)
        Me.GridColumn2.HeaderText = "Active"
        Me.GridColumn2.Name = "ColumnActive"
        '
        'GridColumn3
        '
        Me.GridColumn3.HeaderText = "Text"
        Me.GridColumn3.Name = "ColumnText"
        '
        'GridColumn4
        '
        Me.GridColumn4.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn4.HeaderText = "Picture"
        Me.GridColumn4.Name = "ColumnPicture"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(145, 120)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Enabled = False
        Me.UndoToolStripMenuItem.Image = My.Resources.Resources.Undo16
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.UndoToolStripMenuItem.Text = "&Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Enabled = False
        Me.RedoToolStripMenuItem.Image = My.Resources.Resources.Redo16
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.RedoToolStripMenuItem.Text = "&Redo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Enabled = False
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.Cut16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Enabled = False
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.Copy16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Enabled = False
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.Paste16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste"
        '
        'SuperTooltipButtons
        '
        Me.SuperTooltipButtons.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltipButtons.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltipButtons.MinimumTooltipSize = New System.Drawing.Size(300, 55)
        '
        'ButtonNumber
        '
        Me.ButtonNumber.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNumber.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonNumber.Location = New System.Drawing.Point(3, 3)
        Me.ButtonNumber.Name = "ButtonNumber"
        Me.ButtonNumber.Size = New System.Drawing.Size(76, 24)
        Me.ButtonNumber.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonNumber, New DevComponents.DotNetBar.SuperTooltipInfo("Number", "", resources.GetString("ButtonNumber.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonNumber.TabIndex = 0
        Me.ButtonNumber.Text = "<num0(0:0)>"
        '
        'ButtonObject1
        '
        Me.ButtonObject1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonObject1.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonObject1.Location = New System.Drawing.Point(85, 3)
        Me.ButtonObject1.Name = "ButtonObject1"
        Me.ButtonObject1.Size = New System.Drawing.Size(44, 24)
        Me.ButtonObject1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonObject1, New DevComponents.DotNetBar.SuperTooltipInfo("Object 1", "", "Use the first object tag to select a random object from the first list of objec" &
                        "ts set in the exercise set options. Only a single object will be drawn from the " &
                        "first list of objects.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonObject1.TabIndex = 1
        Me.ButtonObject1.Text = "<obj1>"
        '
        'ButtonName
        '
        Me.ButtonName.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonName.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonName.Location = New System.Drawing.Point(185, 3)
        Me.ButtonName.Name = "ButtonName"
        Me.ButtonName.Size = New System.Drawing.Size(44, 24)
        Me.ButtonName.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonName, New DevComponents.DotNetBar.SuperTooltipInfo("Name (Mixed Gender)", "", resources.GetString("ButtonName.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonName.TabIndex = 2
        Me.ButtonName.Text = "<n>"
        '
        'ButtonNameMale
        '
        Me.ButtonNameMale.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNameMale.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonNameMale.Location = New System.Drawing.Point(235, 3)
        Me.ButtonNameMale.Name = "ButtonNameMale"
        Me.ButtonNameMale.Size = New System.Drawing.Size(44, 24)
        Me.ButtonNameMale.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonNameMale, New DevComponents.DotNetBar.SuperTooltipInfo("Name Male", "", resources.GetString("ButtonNameMale.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonNameMale.TabIndex = 3
        Me.ButtonNameMale.Text = "<nm>"
        '
        'ButtonNameFemale
        '
        Me.ButtonNameFemale.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNameFemale.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonNameFemale.Location = New System.Drawing.Point(285, 3)
        Me.ButtonNameFemale.Name = "ButtonNameFemale"
        Me.ButtonNameFemale.Size = New System.Drawing.Size(44, 24)
        Me.ButtonNameFemale.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonNameFemale, New DevComponents.DotNetBar.SuperTooltipInfo("Name Female", "", resources.GetString("ButtonNameFemale.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonNameFemale.TabIndex = 4
        Me.ButtonNameFemale.Text = "<nf>"
        '
        'ButtonAddition
        '
        Me.ButtonAddition.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddition.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAddition.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddition.Location = New System.Drawing.Point(62, 3)
        Me.ButtonAddition.Name = "ButtonAddition"
        Me.ButtonAddition.Size = New System.Drawing.Size(26, 24)
        Me.ButtonAddition.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAddition, New DevComponents.DotNetBar.SuperTooltipInfo("Addition", "", "Use the addition symbol to add the numeric values of two or more tags or the res" &
                        "ults of operations within parentheses. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Examples:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<is1> + <is2> + <is3>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<is1> + (<il1> - <is2>)", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAddition.TabIndex = 0
        Me.ButtonAddition.Text = "+"
        '
        'ButtonSubtraction
        '
        Me.ButtonSubtraction.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSubtraction.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonSubtraction.Location = New System.Drawing.Point(94, 3)
        Me.ButtonSubtraction.Name = "ButtonSubtraction"
        Me.ButtonSubtraction.Size = New System.Drawing.Size(26, 24)
        Me.ButtonSubtraction.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonSubtraction, New DevComponents.DotNetBar.SuperTooltipInfo("Subtraction", "", "Use the subtraction symbol to subtract the numeric values of two or more tags or" &
                        " the results of operations within parentheses." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Examples:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<il1> - <is1>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(<il1> * <il2>) - (<is1> + <is2>) ", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonSubtraction.TabIndex = 1
        Me.ButtonSubtraction.Text = "-"
        '
        'ButtonMultiplication
        '
        Me.ButtonMultiplication.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMultiplication.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonMultiplication.Location = New System.Drawing.Point(126, 3)
        Me.ButtonMultiplication.Name = "ButtonMultiplication"
        Me.ButtonMultiplication.Size = New System.Drawing.Size(26, 24)
        Me.ButtonMultiplication.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonMultiplication, New DevComponents.DotNetBar.SuperTooltipInfo("Multiplication", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonMultiplication.TabIndex = 2
        Me.ButtonMultiplication.Text = "*"
        '
        'ButtonDivision
        '
        Me.ButtonDivision.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDivision.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonDivision.Location = New System.Drawing.Point(158, 3)
        Me.ButtonDivision.Name = "ButtonDivision"
        Me.ButtonDivision.Size = New System.Drawing.Size(26, 24)
        Me.ButtonDivision.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonDivision, New DevComponents.DotNetBar.SuperTooltipInfo("Division", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonDivision.TabIndex = 3
        Me.ButtonDivision.Text = "/"
        '
        'ButtonParenthesisLeft
        '
        Me.ButtonParenthesisLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonParenthesisLeft.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonParenthesisLeft.Location = New System.Drawing.Point(190, 3)
        Me.ButtonParenthesisLeft.Name = "ButtonParenthesisLeft"
        Me.ButtonParenthesisLeft.Size = New System.Drawing.Size(26, 24)
        Me.ButtonParenthesisLeft.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonParenthesisLeft, New DevComponents.DotNetBar.SuperTooltipInfo("Parenthesis Left", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonParenthesisLeft.TabIndex = 4
        Me.ButtonParenthesisLeft.Text = "("
        '
        'ButtonParenthesisRight
        '
        Me.ButtonParenthesisRight.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonParenthesisRight.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonParenthesisRight.Location = New System.Drawing.Point(222, 3)
        Me.ButtonParenthesisRight.Name = "ButtonParenthesisRight"
        Me.ButtonParenthesisRight.Size = New System.Drawing.Size(26, 24)
        Me.ButtonParenthesisRight.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonParenthesisRight, New DevComponents.DotNetBar.SuperTooltipInfo("Parenthesis Right", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonParenthesisRight.TabIndex = 5
        Me.ButtonParenthesisRight.Text = ")"
        '
        'ButtonBracketLeft
        '
        Me.ButtonBracketLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonBracketLeft.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonBracketLeft.Location = New System.Drawing.Point(254, 3)
        Me.ButtonBracketLeft.Name = "ButtonBracketLeft"
        Me.ButtonBracketLeft.Size = New System.Drawing.Size(26, 24)
        Me.ButtonBracketLeft.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonBracketLeft, New DevComponents.DotNetBar.SuperTooltipInfo("Bracket Left", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonBracketLeft.TabIndex = 6
        Me.ButtonBracketLeft.Text = "["
        '
        'ButtonBracketRight
        '
        Me.ButtonBracketRight.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonBracketRight.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonBracketRight.Location = New System.Drawing.Point(286, 3)
        Me.ButtonBracketRight.Name = "ButtonBracketRight"
        Me.ButtonBracketRight.Size = New System.Drawing.Size(26, 24)
        Me.ButtonBracketRight.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonBracketRight, New DevComponents.DotNetBar.SuperTooltipInfo("Bracket Right", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonBracketRight.TabIndex = 7
        Me.ButtonBracketRight.Text = "]"
        '
        'ButtonPi
        '
        Me.ButtonPi.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonPi.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonPi.Location = New System.Drawing.Point(318, 3)
        Me.ButtonPi.Name = "ButtonPi"
        Me.ButtonPi.Size = New System.Drawing.Size(26, 24)
        Me.ButtonPi.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonPi, New DevComponents.DotNetBar.SuperTooltipInfo("Pi", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonPi.TabIndex = 8
        Me.ButtonPi.Text = "p"
        '
        'ButtonExponent
        '
        Me.ButtonExponent.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonExponent.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonExponent.Location = New System.Drawing.Point(350, 3)
        Me.ButtonExponent.Name = "ButtonExponent"
        Me.ButtonExponent.Size = New System.Drawing.Size(26, 24)
        Me.ButtonExponent.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonExponent, New DevComponents.DotNetBar.SuperTooltipInfo("Exponential", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonExponent.TabIndex = 9
        Me.ButtonExponent.Text = "^"
        '
        'ButtonFixedValue
        '
        Me.ButtonFixedValue.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonFixedValue.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.FlowLayoutFormulaTags.SetFlowBreak(Me.ButtonFixedValue, True)
        Me.ButtonFixedValue.Location = New System.Drawing.Point(3, 33)
        Me.ButtonFixedValue.Name = "ButtonFixedValue"
        Me.ButtonFixedValue.Size = New System.Drawing.Size(66, 24)
        Me.ButtonFixedValue.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonFixedValue, New DevComponents.DotNetBar.SuperTooltipInfo("Fixed Value", "", "Any fixed values in your formula must be within a tag element. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Example:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<is1> / <2>", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonFixedValue.TabIndex = 10
        Me.ButtonFixedValue.Text = "<0>"
        '
        'ButtonClear
        '
        Me.ButtonClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonClear.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonClear.Image = My.Resources.Resources.Clear_32x32_scale_100
        Me.ButtonClear.Location = New System.Drawing.Point(100, 10)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(42, 42)
        Me.ButtonClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonClear, New DevComponents.DotNetBar.SuperTooltipInfo("Clear", "", "Clears the question template, answer formula, and answer template text boxes in " &
                        "preparation for a new word problem template.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonClear.TabIndex = 0
        '
        'ButtonCheckTemplate
        '
        Me.ButtonCheckTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCheckTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonCheckTemplate.Image = My.Resources.Resources.Tick_32x32_scale_100
        Me.ButtonCheckTemplate.Location = New System.Drawing.Point(4, 10)
        Me.ButtonCheckTemplate.Name = "ButtonCheckTemplate"
        Me.ButtonCheckTemplate.Size = New System.Drawing.Size(42, 42)
        Me.ButtonCheckTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonCheckTemplate, New DevComponents.DotNetBar.SuperTooltipInfo("Preview", "", "Checks the template and formula for errors and displays the potential results.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonCheckTemplate.TabIndex = 1
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAdd.Image = My.Resources.Resources.Plus_32x32_scale_100
        Me.ButtonAdd.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonAdd.Location = New System.Drawing.Point(52, 10)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(42, 42)
        Me.ButtonAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAdd, New DevComponents.DotNetBar.SuperTooltipInfo("Add", "", "Adds a completed template and formula to the current template collection.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAdd.TabIndex = 2
        '
        'ButtonAnswerName
        '
        Me.ButtonAnswerName.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAnswerName.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAnswerName.Location = New System.Drawing.Point(163, 5)
        Me.ButtonAnswerName.Name = "ButtonAnswerName"
        Me.ButtonAnswerName.Size = New System.Drawing.Size(42, 24)
        Me.ButtonAnswerName.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAnswerName, New DevComponents.DotNetBar.SuperTooltipInfo("Name (Mixed Gender)", "", "Use the name tag to reference non-gender name tags used in the question template." &
                        "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAnswerName.TabIndex = 3
        Me.ButtonAnswerName.Text = "<n>"
        '
        'ButtonAnswerNameMale
        '
        Me.ButtonAnswerNameMale.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAnswerNameMale.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAnswerNameMale.Location = New System.Drawing.Point(211, 5)
        Me.ButtonAnswerNameMale.Name = "ButtonAnswerNameMale"
        Me.ButtonAnswerNameMale.Size = New System.Drawing.Size(42, 24)
        Me.ButtonAnswerNameMale.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAnswerNameMale, New DevComponents.DotNetBar.SuperTooltipInfo("Name Male", "", "Use the name male tag to reference name male tags used in the question template.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAnswerNameMale.TabIndex = 4
        Me.ButtonAnswerNameMale.Text = "<nm>"
        '
        'ButtonAnswerNameFemale
        '
        Me.ButtonAnswerNameFemale.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAnswerNameFemale.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAnswerNameFemale.Location = New System.Drawing.Point(259, 5)
        Me.ButtonAnswerNameFemale.Name = "ButtonAnswerNameFemale"
        Me.ButtonAnswerNameFemale.Size = New System.Drawing.Size(42, 24)
        Me.ButtonAnswerNameFemale.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAnswerNameFemale, New DevComponents.DotNetBar.SuperTooltipInfo("Name Female", "", "Use the name female tag to reference name female tags used in the question template" &
                        ".", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAnswerNameFemale.TabIndex = 0
        Me.ButtonAnswerNameFemale.Text = "<nf>"
        '
        'ButtonAnswer
        '
        Me.ButtonAnswer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAnswer.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAnswer.Location = New System.Drawing.Point(4, 4)
        Me.ButtonAnswer.Name = "ButtonAnswer"
        Me.ButtonAnswer.Size = New System.Drawing.Size(57, 24)
        Me.ButtonAnswer.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAnswer, New DevComponents.DotNetBar.SuperTooltipInfo("Answer", "", resources.GetString("ButtonAnswer.SuperTooltip"), Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAnswer.TabIndex = 1
        Me.ButtonAnswer.Text = "<ans(0:0)>"
        '
        'ButtonAnswerObject1
        '
        Me.ButtonAnswerObject1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAnswerObject1.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAnswerObject1.Location = New System.Drawing.Point(67, 5)
        Me.ButtonAnswerObject1.Name = "ButtonAnswerObject1"
        Me.ButtonAnswerObject1.Size = New System.Drawing.Size(42, 24)
        Me.ButtonAnswerObject1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAnswerObject1, New DevComponents.DotNetBar.SuperTooltipInfo("Object 1", "", "Use the object 1 tag to reference the first object used in the question template" &
                        " in the answer template.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAnswerObject1.TabIndex = 2
        Me.ButtonAnswerObject1.Text = "<obj1>"
        '
        'ButtonObject2
        '
        Me.ButtonObject2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonObject2.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonObject2.Location = New System.Drawing.Point(135, 3)
        Me.ButtonObject2.Name = "ButtonObject2"
        Me.ButtonObject2.Size = New System.Drawing.Size(44, 24)
        Me.ButtonObject2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonObject2, New DevComponents.DotNetBar.SuperTooltipInfo("Object", "", "Use the second object tag to select an additional random object from the second" &
                        " list of objects set in the exercise set options. Only a single object will be dr" &
                        "awn from the second list of objects.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonObject2.TabIndex = 5
        Me.ButtonObject2.Text = "<obj2>"
        '
        'ButtonAnswerObject2
        '
        Me.ButtonAnswerObject2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAnswerObject2.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAnswerObject2.Location = New System.Drawing.Point(115, 5)
        Me.ButtonAnswerObject2.Name = "ButtonAnswerObject2"
        Me.ButtonAnswerObject2.Size = New System.Drawing.Size(42, 24)
        Me.ButtonAnswerObject2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAnswerObject2, New DevComponents.DotNetBar.SuperTooltipInfo("Object 2", "", "Use the object 2 tag to reference the second object used in the question templat" &
                        "e in the answer template.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAnswerObject2.TabIndex = 5
        Me.ButtonAnswerObject2.Text = "<obj2>"
        '
        'ButtonFormulaNum
        '
        Me.ButtonFormulaNum.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonFormulaNum.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonFormulaNum.Location = New System.Drawing.Point(3, 3)
        Me.ButtonFormulaNum.Name = "ButtonFormulaNum"
        Me.ButtonFormulaNum.Size = New System.Drawing.Size(53, 24)
        Me.ButtonFormulaNum.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonFormulaNum, New DevComponents.DotNetBar.SuperTooltipInfo("Number", "", "The number tags in the forumula must match the number tags used in the question." &
                        " For example, <num1(1:9)> in the question must be represented by <num1> in the f" &
                        "ormula.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonFormulaNum.TabIndex = 11
        Me.ButtonFormulaNum.Text = "<num0>"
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
        Me.RadRibbonBar1.Size = New System.Drawing.Size(784, 103)
        Me.RadRibbonBar1.StartButtonImage = CType(resources.GetObject("RadRibbonBar1.StartButtonImage"), System.Drawing.Image)
        Me.RadRibbonBar1.TabIndex = 113
        Me.RadRibbonBar1.Text = "Custom Word Problem Templates"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.UI.RadRibbonBarElement).Text = "Custom Word Problem Templates"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.UI.RadRibbonBarElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2), Telerik.WinControls.UI.RadQuickAccessToolBar).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(2).GetChildAt(1), Telerik.WinControls.UI.RadQuickAccessOverflowButton).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(3), Telerik.WinControls.UI.RadRibbonBarCaption).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4), Telerik.WinControls.UI.RibbonTabStripElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(0), Telerik.WinControls.UI.StripViewItemContainer).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.RadPageViewLabelElement).BorderTopWidth = 1.0!
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.RadPageViewLabelElement).BorderTopColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(182, Byte), Integer))
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.RadPageViewLabelElement).BorderTopShadowColor = System.Drawing.Color.Transparent
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(4).GetChildAt(3), Telerik.WinControls.UI.RadPageViewLabelElement).Text = "Home"
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadApplicationMenuButtonElement).Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadApplicationMenuButtonElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(6).GetChildAt(2), Telerik.WinControls.UI.RadToggleButtonElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        '
        'RibbonTab1
        '
        Me.RibbonTab1.AutoEllipsis = False
        Me.RibbonTab1.DisabledTextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.RibbonTab1.IsSelected = True
        Me.RibbonTab1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarGroup1, Me.RadRibbonBarGroup2, Me.RadRibbonBarGroup4})
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Home"
        Me.RibbonTab1.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.RibbonTab1.UseCompatibleTextRendering = False
        Me.RibbonTab1.UseMnemonic = False
        '
        'RadRibbonBarGroup1
        '
        Me.RadRibbonBarGroup1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementNew, Me.RadButtonElementOpen})
        Me.RadRibbonBarGroup1.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup1.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup1.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup1.Name = "RadRibbonBarGroup1"
        Me.RadRibbonBarGroup1.Text = ""
        Me.RadRibbonBarGroup1.UseCompatibleTextRendering = False
        '
        'RadButtonElementNew
        '
        Me.RadButtonElementNew.DisabledImage = Nothing
        Me.RadButtonElementNew.EnabledImage = CType(resources.GetObject("RadButtonElementNew.EnabledImage"), System.Drawing.Image)
        Me.RadButtonElementNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementNew.Image = CType(resources.GetObject("RadButtonElementNew.Image"), System.Drawing.Image)
        Me.RadButtonElementNew.IsEnabled = True
        Me.RadButtonElementNew.Name = "RadButtonElementNew"
        Me.RadButtonElementNew.Text = "New"
        Me.RadButtonElementNew.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementNew.UseCompatibleTextRendering = False
        '
        'RadButtonElementOpen
        '
        Me.RadButtonElementOpen.DisabledImage = Nothing
        Me.RadButtonElementOpen.EnabledImage = CType(resources.GetObject("RadButtonElementOpen.EnabledImage"), System.Drawing.Image)
        Me.RadButtonElementOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementOpen.Image = CType(resources.GetObject("RadButtonElementOpen.Image"), System.Drawing.Image)
        Me.RadButtonElementOpen.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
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
        'RadRibbonBarGroup2
        '
        Me.RadRibbonBarGroup2.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementSave, Me.RadButtonElementSaveAs})
        Me.RadRibbonBarGroup2.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup2.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup2.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup2.Name = "RadRibbonBarGroup2"
        Me.RadRibbonBarGroup2.Text = ""
        Me.RadRibbonBarGroup2.UseCompatibleTextRendering = False
        '
        'RadButtonElementSave
        '
        Me.RadButtonElementSave.DisabledImage = Nothing
        Me.RadButtonElementSave.EnabledImage = My.Resources.Resources.Save_32x32_scale_100
        Me.RadButtonElementSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSave.Image = My.Resources.Resources.Save_32x32_scale_100
        Me.RadButtonElementSave.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementSave.IsEnabled = True
        Me.RadButtonElementSave.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementSave.Name = "RadButtonElementSave"
        Me.RadButtonElementSave.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementSave.Tag = ""
        Me.RadButtonElementSave.Text = "Save"
        Me.RadButtonElementSave.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementSave.UseCompatibleTextRendering = False
        '
        'RadButtonElementSaveAs
        '
        Me.RadButtonElementSaveAs.DisabledImage = Nothing
        Me.RadButtonElementSaveAs.EnabledImage = CType(resources.GetObject("RadButtonElementSaveAs.EnabledImage"), System.Drawing.Image)
        Me.RadButtonElementSaveAs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementSaveAs.Image = CType(resources.GetObject("RadButtonElementSaveAs.Image"), System.Drawing.Image)
        Me.RadButtonElementSaveAs.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementSaveAs.IsEnabled = True
        Me.RadButtonElementSaveAs.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementSaveAs.Name = "RadButtonElementSaveAs"
        Me.RadButtonElementSaveAs.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementSaveAs.Tag = ""
        Me.RadButtonElementSaveAs.Text = "Save As"
        Me.RadButtonElementSaveAs.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementSaveAs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementSaveAs.UseCompatibleTextRendering = False
        '
        'RadRibbonBarGroup4
        '
        Me.RadRibbonBarGroup4.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementReloadDefault})
        Me.RadRibbonBarGroup4.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup4.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.Name = "RadRibbonBarGroup4"
        Me.RadRibbonBarGroup4.Text = ""
        Me.RadRibbonBarGroup4.UseCompatibleTextRendering = False
        '
        'RadButtonElementReloadDefault
        '
        Me.RadButtonElementReloadDefault.DisabledImage = Nothing
        Me.RadButtonElementReloadDefault.EnabledImage = CType(resources.GetObject("RadButtonElementReloadDefault.EnabledImage"), System.Drawing.Image)
        Me.RadButtonElementReloadDefault.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementReloadDefault.Image = CType(resources.GetObject("RadButtonElementReloadDefault.Image"), System.Drawing.Image)
        Me.RadButtonElementReloadDefault.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementReloadDefault.IsEnabled = True
        Me.RadButtonElementReloadDefault.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementReloadDefault.Name = "RadButtonElementReloadDefault"
        Me.RadButtonElementReloadDefault.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementReloadDefault.Tag = ""
        Me.RadButtonElementReloadDefault.Text = "Reload Default"
        Me.RadButtonElementReloadDefault.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementReloadDefault.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementReloadDefault.UseCompatibleTextRendering = False
        '
        'MyRadPanel2
        '
        Me.MyRadPanel2.AutoScroll = True
        Me.MyRadPanel2.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel2.Controls.Add(Me.TableLayoutPanel1)
        Me.MyRadPanel2.Controls.Add(Me.PanelItems)
        Me.MyRadPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanel2.Location = New System.Drawing.Point(0, 369)
        Me.MyRadPanel2.Name = "MyRadPanel2"
        Me.MyRadPanel2.RootElement.EnableElementShadow = False
        Me.MyRadPanel2.Size = New System.Drawing.Size(784, 132)
        Me.MyRadPanel2.TabIndex = 124
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 12.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonActivateAll, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX1, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX2, 4, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(10, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(764, 30)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButtonActivateAll
        '
        Me.ButtonActivateAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonActivateAll.AutoCheckOnClick = True
        Me.ButtonActivateAll.ColorTable = DevComponents.DotNetBar.eButtonColor.Blue
        Me.ButtonActivateAll.Image = My.Resources.Resources.greendisk
        Me.ButtonActivateAll.Location = New System.Drawing.Point(31, 3)
        Me.ButtonActivateAll.Name = "ButtonActivateAll"
        Me.ButtonActivateAll.PressedImage = My.Resources.Resources.reddisk
        Me.ButtonActivateAll.Shape = New DevComponents.DotNetBar.RoundRectangleShapeDescriptor(2)
        Me.ButtonActivateAll.ShowSubItems = False
        Me.ButtonActivateAll.Size = New System.Drawing.Size(22, 22)
        Me.ButtonActivateAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonActivateAll.TabIndex = 0
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX1.Location = New System.Drawing.Point(447, 3)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(314, 24)
        Me.LabelX1.TabIndex = 2
        Me.LabelX1.Text = "Answer formulas and templates"
        Me.LabelX1.TextLineAlignment = System.Drawing.StringAlignment.Far
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX2.Location = New System.Drawing.Point(115, 3)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(314, 24)
        Me.LabelX2.TabIndex = 1
        Me.LabelX2.Text = "Question templates"
        Me.LabelX2.TextLineAlignment = System.Drawing.StringAlignment.Far
        '
        'PanelItems
        '
        Me.PanelItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelItems.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelItems.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelItems.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelItems.Location = New System.Drawing.Point(10, 39)
        Me.PanelItems.Name = "PanelItems"
        Me.PanelItems.Size = New System.Drawing.Size(764, 1)
        Me.PanelItems.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelItems.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelItems.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelItems.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelItems.Style.GradientAngle = 90
        Me.PanelItems.TabIndex = 1
        '
        'MyRadPanel3
        '
        Me.MyRadPanel3.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel3.Controls.Add(Me.RadButtonCancel)
        Me.MyRadPanel3.Controls.Add(Me.RadButtonOK)
        Me.MyRadPanel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MyRadPanel3.Location = New System.Drawing.Point(0, 501)
        Me.MyRadPanel3.Name = "MyRadPanel3"
        Me.MyRadPanel3.RootElement.EnableElementShadow = False
        Me.MyRadPanel3.Size = New System.Drawing.Size(784, 60)
        Me.MyRadPanel3.TabIndex = 125
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 1.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.MyRadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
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
        Me.RadButtonCancel.Location = New System.Drawing.Point(654, 18)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 47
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
        Me.RadButtonOK.Location = New System.Drawing.Point(538, 18)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 46
        Me.RadButtonOK.Text = "&OK"
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel1.Controls.Add(Me.TableLayoutPanel2)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 103)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.Padding = New System.Windows.Forms.Padding(8)
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(784, 266)
        Me.MyRadPanel1.TabIndex = 123
        CType(Me.MyRadPanel1.GetChildAt(0), Telerik.WinControls.UI.RadPanelElement).Padding = New System.Windows.Forms.Padding(8)
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 1.0!
        CType(Me.MyRadPanel1.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX3, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutTemplateTags, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutFormulaTags, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PanelTemplate, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PanelEx1, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PanelEx2, 2, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.PanelAnswerFormat, 2, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX5, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.PanelEx3, 2, 5)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(8, 8)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 7
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(768, 250)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'LabelX3
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX3.Location = New System.Drawing.Point(391, 3)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(374, 14)
        Me.LabelX3.TabIndex = 4
        Me.LabelX3.Text = "Answer formula"
        '
        'LabelX4
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX4.Location = New System.Drawing.Point(3, 3)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(374, 14)
        Me.LabelX4.TabIndex = 0
        Me.LabelX4.Text = "Question template"
        '
        'FlowLayoutTemplateTags
        '
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonNumber)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonObject1)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonObject2)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonName)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonNameMale)
        Me.FlowLayoutTemplateTags.Controls.Add(Me.ButtonNameFemale)
        Me.FlowLayoutTemplateTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutTemplateTags.Location = New System.Drawing.Point(0, 194)
        Me.FlowLayoutTemplateTags.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutTemplateTags.Name = "FlowLayoutTemplateTags"
        Me.FlowLayoutTemplateTags.Size = New System.Drawing.Size(380, 56)
        Me.FlowLayoutTemplateTags.TabIndex = 3
        '
        'FlowLayoutFormulaTags
        '
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonFormulaNum)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonAddition)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonSubtraction)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonMultiplication)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonDivision)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonParenthesisLeft)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonParenthesisRight)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonBracketLeft)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonBracketRight)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonPi)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonExponent)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonFixedValue)
        Me.FlowLayoutFormulaTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutFormulaTags.Location = New System.Drawing.Point(388, 65)
        Me.FlowLayoutFormulaTags.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutFormulaTags.Name = "FlowLayoutFormulaTags"
        Me.FlowLayoutFormulaTags.Size = New System.Drawing.Size(380, 32)
        Me.FlowLayoutFormulaTags.TabIndex = 6
        '
        'PanelTemplate
        '
        Me.PanelTemplate.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelTemplate.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelTemplate.Controls.Add(Me.TextBoxTemplate)
        Me.PanelTemplate.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTemplate.Location = New System.Drawing.Point(3, 23)
        Me.PanelTemplate.Name = "PanelTemplate"
        Me.PanelTemplate.Padding = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel2.SetRowSpan(Me.PanelTemplate, 5)
        Me.PanelTemplate.Size = New System.Drawing.Size(374, 168)
        Me.PanelTemplate.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelTemplate.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelTemplate.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelTemplate.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelTemplate.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelTemplate.Style.GradientAngle = 90
        Me.PanelTemplate.TabIndex = 2
        '
        'TextBoxTemplate
        '
        Me.TextBoxTemplate.AcceptsTab = True
        Me.TextBoxTemplate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxTemplate.ContextMenuDefault = Nothing
        Me.TextBoxTemplate.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TextBoxTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxTemplate.Location = New System.Drawing.Point(1, 1)
        Me.TextBoxTemplate.MaxLength = 1000
        Me.TextBoxTemplate.Name = "TextBoxTemplate"
        Me.TextBoxTemplate.ShowCutCopyPasteContextMenu = False
        Me.TextBoxTemplate.ShowCutCopyPasteContextMenuStrip = True
        Me.TextBoxTemplate.Size = New System.Drawing.Size(372, 166)
        Me.TextBoxTemplate.TabIndex = 0
        Me.TextBoxTemplate.Text = ""
        Me.TextBoxTemplate.UnderlineYOffset = 0
        Me.TextBoxTemplate.UseAccurateBaselineOffsetMethod = False
        Me.TextBoxTemplate.UseUndoCompatibleTextAccess = False
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.TextBoxFormula)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(391, 23)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelEx1.Size = New System.Drawing.Size(374, 39)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 5
        '
        'TextBoxFormula
        '
        Me.TextBoxFormula.AcceptsTab = True
        Me.TextBoxFormula.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxFormula.ContextMenuDefault = Nothing
        Me.TextBoxFormula.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TextBoxFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxFormula.Location = New System.Drawing.Point(1, 1)
        Me.TextBoxFormula.MaxLength = 100
        Me.TextBoxFormula.Name = "TextBoxFormula"
        Me.TextBoxFormula.ShowCutCopyPasteContextMenu = False
        Me.TextBoxFormula.ShowCutCopyPasteContextMenuStrip = True
        Me.TextBoxFormula.Size = New System.Drawing.Size(372, 37)
        Me.TextBoxFormula.TabIndex = 0
        Me.TextBoxFormula.Text = ""
        Me.TextBoxFormula.UnderlineYOffset = 0
        Me.TextBoxFormula.UseAccurateBaselineOffsetMethod = False
        Me.TextBoxFormula.UseUndoCompatibleTextAccess = False
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx2.Controls.Add(Me.ButtonClear)
        Me.PanelEx2.Controls.Add(Me.ButtonCheckTemplate)
        Me.PanelEx2.Controls.Add(Me.ButtonAdd)
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(388, 194)
        Me.PanelEx2.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(380, 56)
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 9
        '
        'PanelAnswerFormat
        '
        Me.PanelAnswerFormat.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelAnswerFormat.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelAnswerFormat.Controls.Add(Me.TextBoxAnswer)
        Me.PanelAnswerFormat.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelAnswerFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelAnswerFormat.Location = New System.Drawing.Point(391, 120)
        Me.PanelAnswerFormat.Name = "PanelAnswerFormat"
        Me.PanelAnswerFormat.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelAnswerFormat.Size = New System.Drawing.Size(374, 39)
        Me.PanelAnswerFormat.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelAnswerFormat.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelAnswerFormat.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelAnswerFormat.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelAnswerFormat.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelAnswerFormat.Style.GradientAngle = 90
        Me.PanelAnswerFormat.TabIndex = 7
        '
        'TextBoxAnswer
        '
        Me.TextBoxAnswer.AcceptsTab = True
        Me.TextBoxAnswer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxAnswer.ContextMenuDefault = Nothing
        Me.TextBoxAnswer.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TextBoxAnswer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxAnswer.Location = New System.Drawing.Point(1, 1)
        Me.TextBoxAnswer.MaxLength = 500
        Me.TextBoxAnswer.Name = "TextBoxAnswer"
        Me.TextBoxAnswer.ShowCutCopyPasteContextMenu = False
        Me.TextBoxAnswer.ShowCutCopyPasteContextMenuStrip = True
        Me.TextBoxAnswer.Size = New System.Drawing.Size(372, 37)
        Me.TextBoxAnswer.TabIndex = 0
        Me.TextBoxAnswer.Text = ""
        Me.TextBoxAnswer.UnderlineYOffset = 0
        Me.TextBoxAnswer.UseAccurateBaselineOffsetMethod = False
        Me.TextBoxAnswer.UseUndoCompatibleTextAccess = False
        '
        'LabelX5
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX5.Location = New System.Drawing.Point(391, 100)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(374, 14)
        Me.LabelX5.TabIndex = 7
        Me.LabelX5.Text = "Answer template"
        '
        'PanelEx3
        '
        Me.PanelEx3.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx3.Controls.Add(Me.ButtonAnswerObject2)
        Me.PanelEx3.Controls.Add(Me.ButtonAnswerName)
        Me.PanelEx3.Controls.Add(Me.ButtonAnswerNameMale)
        Me.PanelEx3.Controls.Add(Me.ButtonAnswerNameFemale)
        Me.PanelEx3.Controls.Add(Me.ButtonAnswer)
        Me.PanelEx3.Controls.Add(Me.ButtonAnswerObject1)
        Me.PanelEx3.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx3.Location = New System.Drawing.Point(388, 162)
        Me.PanelEx3.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Size = New System.Drawing.Size(380, 32)
        Me.PanelEx3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx3.Style.GradientAngle = 90
        Me.PanelEx3.TabIndex = 8
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'WordProblemsTemplateEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.MyRadPanel2)
        Me.Controls.Add(Me.MyRadPanel3)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.DoubleBuffered = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "WordProblemsTemplateEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Custom Word Problem Templates"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.MyRadPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel3.ResumeLayout(False)
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutTemplateTags.ResumeLayout(False)
        Me.FlowLayoutFormulaTags.ResumeLayout(False)
        Me.PanelTemplate.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx2.ResumeLayout(False)
        Me.PanelAnswerFormat.ResumeLayout(False)
        Me.PanelEx3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
