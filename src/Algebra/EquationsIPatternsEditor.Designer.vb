Namespace Algebra
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EquationsIPatternsEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EquationsIPatternsEditor))
        Dim BorderPattern1 As DevComponents.DotNetBar.SuperGrid.Style.BorderPattern = New DevComponents.DotNetBar.SuperGrid.Style.BorderPattern()
        Me.CheckBoxSelect = New System.Windows.Forms.CheckBox()
        Me.SuperTooltip1 = New ZallaLor.MathResourceStudio7.MySuperTooltip()
        Me.ButtonAdd = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonPreview = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonClear = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTooltipButtons = New DevComponents.DotNetBar.SuperTooltip()
        Me.ButtonIntegerNumber = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonDecimalNumber = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonExponent = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAddition = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonSubtraction = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonMultiplication = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonDivision = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonParenthesisLeft = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonParenthesisRight = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonBracketLeft = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonBracketRight = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonVariable = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonFractionalDivision = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TextBoxPattern = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.FlowLayoutFormulaTags = New System.Windows.Forms.FlowLayoutPanel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RadRibbonBar1 = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementNew = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadButtonElementOpen = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementSave = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadButtonElementSaveAs = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementRemoveRow = New ZallaLor.MathResourceStudio7.MyRibbonButtonElement()
        Me.RadPanel3 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.RadButtonCancel = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.RadButtonOK = New ZallaLor.MathResourceStudio7.MyRadButton()
        Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.MyRadPanel2 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.SuperGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn3 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.FlowLayoutFormulaTags.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPanel3.SuspendLayout()
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel1.SuspendLayout()
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyRadPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxSelect
        '
        Me.CheckBoxSelect.AutoSize = True
        Me.CheckBoxSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBoxSelect.Location = New System.Drawing.Point(0, 0)
        Me.CheckBoxSelect.Name = "CheckBoxSelect"
        Me.CheckBoxSelect.Padding = New System.Windows.Forms.Padding(12, 0, 0, 4)
        Me.CheckBoxSelect.Size = New System.Drawing.Size(679, 21)
        Me.CheckBoxSelect.TabIndex = 14
        Me.CheckBoxSelect.Text = "Activate items"
        Me.CheckBoxSelect.UseVisualStyleBackColor = True
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.CheckTooltipPosition = False
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltip1.DelayTooltipHideDuration = 500
        Me.SuperTooltip1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.SuperTooltip1.MinimumTooltipSize = New System.Drawing.Size(250, 55)
        Me.SuperTooltip1.PositionBelowControl = False
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonAdd.Image = My.Resources.Resources.Plus_32x32_scale_100
        Me.ButtonAdd.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonAdd.Location = New System.Drawing.Point(566, 23)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(44, 44)
        Me.ButtonAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonAdd, New DevComponents.DotNetBar.SuperTooltipInfo("Add", "", "Adds a completed pattern to the current pattern collection.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAdd.TabIndex = 1
        '
        'ButtonPreview
        '
        Me.ButtonPreview.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonPreview.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonPreview.Image = My.Resources.Resources.Tick_32x32_scale_100
        Me.ButtonPreview.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonPreview.Location = New System.Drawing.Point(516, 23)
        Me.ButtonPreview.Name = "ButtonPreview"
        Me.ButtonPreview.Size = New System.Drawing.Size(44, 44)
        Me.ButtonPreview.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonPreview, New DevComponents.DotNetBar.SuperTooltipInfo("Preview", "", "Checks the pattern for errors and displays a preview of the results using the c" &
                        "urrent options for the exercise set.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonPreview.TabIndex = 2
        '
        'ButtonClear
        '
        Me.ButtonClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonClear.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonClear.Image = My.Resources.Resources.Clear_32x32_scale_100
        Me.ButtonClear.Location = New System.Drawing.Point(616, 23)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(44, 44)
        Me.ButtonClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonClear, New DevComponents.DotNetBar.SuperTooltipInfo("Clear", "", "Clears the question template text box in preparation for a new word problem tem" &
                        "plate.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonClear.TabIndex = 4
        '
        'SuperTooltipButtons
        '
        Me.SuperTooltipButtons.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0))
        Me.SuperTooltipButtons.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.SuperTooltipButtons.MinimumTooltipSize = New System.Drawing.Size(120, 25)
        Me.SuperTooltipButtons.ShowTooltipImmediately = True
        '
        'ButtonIntegerNumber
        '
        Me.ButtonIntegerNumber.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonIntegerNumber.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonIntegerNumber.Location = New System.Drawing.Point(41, 3)
        Me.ButtonIntegerNumber.Name = "ButtonIntegerNumber"
        Me.ButtonIntegerNumber.Size = New System.Drawing.Size(32, 32)
        Me.ButtonIntegerNumber.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonIntegerNumber, New DevComponents.DotNetBar.SuperTooltipInfo("Integer Number", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonIntegerNumber.TabIndex = 3
        Me.ButtonIntegerNumber.Text = "n"
        '
        'ButtonDecimalNumber
        '
        Me.ButtonDecimalNumber.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDecimalNumber.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonDecimalNumber.Location = New System.Drawing.Point(79, 3)
        Me.ButtonDecimalNumber.Name = "ButtonDecimalNumber"
        Me.ButtonDecimalNumber.Size = New System.Drawing.Size(32, 32)
        Me.ButtonDecimalNumber.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonDecimalNumber, New DevComponents.DotNetBar.SuperTooltipInfo("Decimal Number", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonDecimalNumber.TabIndex = 4
        Me.ButtonDecimalNumber.Text = "d"
        '
        'ButtonExponent
        '
        Me.ButtonExponent.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonExponent.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonExponent.Location = New System.Drawing.Point(117, 3)
        Me.ButtonExponent.Name = "ButtonExponent"
        Me.ButtonExponent.Size = New System.Drawing.Size(32, 32)
        Me.ButtonExponent.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonExponent, New DevComponents.DotNetBar.SuperTooltipInfo("Exponent", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonExponent.TabIndex = 5
        Me.ButtonExponent.Text = "e"
        '
        'ButtonAddition
        '
        Me.ButtonAddition.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddition.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonAddition.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddition.Location = New System.Drawing.Point(155, 3)
        Me.ButtonAddition.Name = "ButtonAddition"
        Me.ButtonAddition.Size = New System.Drawing.Size(32, 32)
        Me.ButtonAddition.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonAddition, New DevComponents.DotNetBar.SuperTooltipInfo("Addition", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonAddition.TabIndex = 6
        Me.ButtonAddition.Text = "+"
        '
        'ButtonSubtraction
        '
        Me.ButtonSubtraction.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSubtraction.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonSubtraction.Location = New System.Drawing.Point(193, 3)
        Me.ButtonSubtraction.Name = "ButtonSubtraction"
        Me.ButtonSubtraction.Size = New System.Drawing.Size(32, 32)
        Me.ButtonSubtraction.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonSubtraction, New DevComponents.DotNetBar.SuperTooltipInfo("Subtraction", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonSubtraction.TabIndex = 7
        Me.ButtonSubtraction.Text = "-"
        '
        'ButtonMultiplication
        '
        Me.ButtonMultiplication.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMultiplication.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonMultiplication.Location = New System.Drawing.Point(231, 3)
        Me.ButtonMultiplication.Name = "ButtonMultiplication"
        Me.ButtonMultiplication.Size = New System.Drawing.Size(32, 32)
        Me.ButtonMultiplication.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonMultiplication, New DevComponents.DotNetBar.SuperTooltipInfo("Multiplication", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonMultiplication.TabIndex = 8
        Me.ButtonMultiplication.Text = "*"
        '
        'ButtonDivision
        '
        Me.ButtonDivision.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDivision.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonDivision.Location = New System.Drawing.Point(269, 3)
        Me.ButtonDivision.Name = "ButtonDivision"
        Me.ButtonDivision.Size = New System.Drawing.Size(32, 32)
        Me.ButtonDivision.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonDivision, New DevComponents.DotNetBar.SuperTooltipInfo("Division", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonDivision.TabIndex = 9
        Me.ButtonDivision.Text = "/"
        '
        'ButtonParenthesisLeft
        '
        Me.ButtonParenthesisLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonParenthesisLeft.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonParenthesisLeft.Location = New System.Drawing.Point(307, 3)
        Me.ButtonParenthesisLeft.Name = "ButtonParenthesisLeft"
        Me.ButtonParenthesisLeft.Size = New System.Drawing.Size(32, 32)
        Me.ButtonParenthesisLeft.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonParenthesisLeft, New DevComponents.DotNetBar.SuperTooltipInfo("Parenthesis Left", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonParenthesisLeft.TabIndex = 10
        Me.ButtonParenthesisLeft.Text = "("
        '
        'ButtonParenthesisRight
        '
        Me.ButtonParenthesisRight.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonParenthesisRight.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonParenthesisRight.Location = New System.Drawing.Point(345, 3)
        Me.ButtonParenthesisRight.Name = "ButtonParenthesisRight"
        Me.ButtonParenthesisRight.Size = New System.Drawing.Size(32, 32)
        Me.ButtonParenthesisRight.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonParenthesisRight, New DevComponents.DotNetBar.SuperTooltipInfo("Parenthesis Right", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonParenthesisRight.TabIndex = 11
        Me.ButtonParenthesisRight.Text = ")"
        '
        'ButtonBracketLeft
        '
        Me.ButtonBracketLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonBracketLeft.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonBracketLeft.Location = New System.Drawing.Point(383, 3)
        Me.ButtonBracketLeft.Name = "ButtonBracketLeft"
        Me.ButtonBracketLeft.Size = New System.Drawing.Size(32, 32)
        Me.ButtonBracketLeft.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonBracketLeft, New DevComponents.DotNetBar.SuperTooltipInfo("Bracket Left", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonBracketLeft.TabIndex = 12
        Me.ButtonBracketLeft.Text = "["
        '
        'ButtonBracketRight
        '
        Me.ButtonBracketRight.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonBracketRight.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonBracketRight.Location = New System.Drawing.Point(421, 3)
        Me.ButtonBracketRight.Name = "ButtonBracketRight"
        Me.ButtonBracketRight.Size = New System.Drawing.Size(32, 32)
        Me.ButtonBracketRight.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonBracketRight, New DevComponents.DotNetBar.SuperTooltipInfo("Bracket Right", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonBracketRight.TabIndex = 13
        Me.ButtonBracketRight.Text = "]"
        '
        'ButtonVariable
        '
        Me.ButtonVariable.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonVariable.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonVariable.Location = New System.Drawing.Point(3, 3)
        Me.ButtonVariable.Name = "ButtonVariable"
        Me.ButtonVariable.Size = New System.Drawing.Size(32, 32)
        Me.ButtonVariable.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonVariable, New DevComponents.DotNetBar.SuperTooltipInfo("Variable", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonVariable.TabIndex = 14
        Me.ButtonVariable.Text = "v"
        '
        'ButtonFractionalDivision
        '
        Me.ButtonFractionalDivision.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonFractionalDivision.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.FlowLayoutFormulaTags.SetFlowBreak(Me.ButtonFractionalDivision, True)
        Me.ButtonFractionalDivision.Location = New System.Drawing.Point(459, 3)
        Me.ButtonFractionalDivision.Name = "ButtonFractionalDivision"
        Me.ButtonFractionalDivision.Size = New System.Drawing.Size(49, 32)
        Me.ButtonFractionalDivision.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTooltipButtons.SetSuperTooltip(Me.ButtonFractionalDivision, New DevComponents.DotNetBar.SuperTooltipInfo("Fractional Division", "", "", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonFractionalDivision.TabIndex = 16
        Me.ButtonFractionalDivision.Text = "{ }/{ }"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonClear, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBoxPattern, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelX5, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.FlowLayoutFormulaTags, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonPreview, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonAdd, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(8, 8)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(663, 115)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxPattern.Border.Class = "TextBoxBorder"
        Me.TextBoxPattern.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxPattern.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxPattern.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxPattern.ForeColor = System.Drawing.Color.Black
        Me.TextBoxPattern.Location = New System.Drawing.Point(3, 23)
        Me.TextBoxPattern.MaxLength = 100
        Me.TextBoxPattern.Multiline = True
        Me.TextBoxPattern.Name = "TextBoxPattern"
        '
        '
        '
        Me.TextBoxPattern.PreventEnterBeep = True
        Me.TextBoxPattern.Size = New System.Drawing.Size(507, 44)
        Me.TextBoxPattern.TabIndex = 0
        Me.TextBoxPattern.WordWrap = False
        '
        'LabelX5
        '
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX5.Location = New System.Drawing.Point(3, 3)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(507, 14)
        Me.LabelX5.TabIndex = 0
        Me.LabelX5.Text = "Pattern"
        '
        'FlowLayoutFormulaTags
        '
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonVariable)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonIntegerNumber)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonDecimalNumber)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonExponent)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonAddition)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonSubtraction)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonMultiplication)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonDivision)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonParenthesisLeft)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonParenthesisRight)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonBracketLeft)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonBracketRight)
        Me.FlowLayoutFormulaTags.Controls.Add(Me.ButtonFractionalDivision)
        Me.FlowLayoutFormulaTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutFormulaTags.Location = New System.Drawing.Point(0, 70)
        Me.FlowLayoutFormulaTags.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutFormulaTags.Name = "FlowLayoutFormulaTags"
        Me.FlowLayoutFormulaTags.Size = New System.Drawing.Size(513, 45)
        Me.FlowLayoutFormulaTags.TabIndex = 2
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(145, 98)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Enabled = False
        Me.UndoToolStripMenuItem.Image = My.Resources.Resources.Undo16
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.UndoToolStripMenuItem.Text = "&Undo"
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
        'RadRibbonBar1
        '
        Me.RadRibbonBar1.CommandTabs.AddRange(New Telerik.WinControls.RadItem() {Me.RibbonTab1})
        Me.RadRibbonBar1.ExitButton.Text = "Exit"
        '
        '
        '
        Me.RadRibbonBar1.LocalizationSettings.LayoutModeText = "Simplified Layout"
        Me.RadRibbonBar1.Location = New System.Drawing.Point(0, 0)
        Me.RadRibbonBar1.Name = "RadRibbonBar1"
        Me.RadRibbonBar1.OptionsButton.Text = "Options"
        Me.RadRibbonBar1.ShowExpandButton = False
        Me.RadRibbonBar1.Size = New System.Drawing.Size(679, 103)
        Me.RadRibbonBar1.StartButtonImage = CType(resources.GetObject("RadRibbonBar1.StartButtonImage"), System.Drawing.Image)
        Me.RadRibbonBar1.TabIndex = 38
        Me.RadRibbonBar1.TabStop = False
        Me.RadRibbonBar1.Text = "Pattern Collection"
        CType(Me.RadRibbonBar1.GetChildAt(0), Telerik.WinControls.UI.RadRibbonBarElement).Text = "Pattern Collection"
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
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.UI.RadApplicationMenuButtonElement).Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(5), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        CType(Me.RadRibbonBar1.GetChildAt(0).GetChildAt(6).GetChildAt(2), Telerik.WinControls.RadElement).Visibility = Telerik.WinControls.ElementVisibility.Collapsed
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
        Me.RadRibbonBarGroup4.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementRemoveRow})
        Me.RadRibbonBarGroup4.Margin = New System.Windows.Forms.Padding(0)
        Me.RadRibbonBarGroup4.MaxSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.MinSize = New System.Drawing.Size(0, 0)
        Me.RadRibbonBarGroup4.Name = "RadRibbonBarGroup4"
        Me.RadRibbonBarGroup4.Text = ""
        Me.RadRibbonBarGroup4.UseCompatibleTextRendering = False
        '
        'RadButtonElementRemoveRow
        '
        Me.RadButtonElementRemoveRow.DisabledImage = Nothing
        Me.RadButtonElementRemoveRow.EnabledImage = CType(resources.GetObject("RadButtonElementRemoveRow.EnabledImage"), System.Drawing.Image)
        Me.RadButtonElementRemoveRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadButtonElementRemoveRow.Image = CType(resources.GetObject("RadButtonElementRemoveRow.Image"), System.Drawing.Image)
        Me.RadButtonElementRemoveRow.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadButtonElementRemoveRow.IsEnabled = True
        Me.RadButtonElementRemoveRow.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.RadButtonElementRemoveRow.Name = "RadButtonElementRemoveRow"
        Me.RadButtonElementRemoveRow.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.RadButtonElementRemoveRow.Tag = ""
        Me.RadButtonElementRemoveRow.Text = "Remove Row(s)"
        Me.RadButtonElementRemoveRow.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.RadButtonElementRemoveRow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RadButtonElementRemoveRow.UseCompatibleTextRendering = False
        '
        'RadPanel3
        '
        Me.RadPanel3.BackColor = System.Drawing.Color.Transparent
        Me.RadPanel3.Controls.Add(Me.RadButtonCancel)
        Me.RadPanel3.Controls.Add(Me.RadButtonOK)
        Me.RadPanel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RadPanel3.Location = New System.Drawing.Point(0, 407)
        Me.RadPanel3.Name = "RadPanel3"
        Me.RadPanel3.RootElement.EnableElementShadow = False
        Me.RadPanel3.Size = New System.Drawing.Size(679, 54)
        Me.RadPanel3.TabIndex = 41
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).LeftWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).TopWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).RightWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.Primitives.BorderPrimitive).BottomWidth = 0.0!
        CType(Me.RadPanel3.GetChildAt(0).GetChildAt(1), Telerik.WinControls.VisualElement).SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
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
        Me.RadButtonCancel.Location = New System.Drawing.Point(551, 15)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 41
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
        Me.RadButtonOK.Location = New System.Drawing.Point(435, 15)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 40
        Me.RadButtonOK.Text = "&OK"
        '
        'MyRadPanel1
        '
        Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel1.Controls.Add(Me.TableLayoutPanel2)
        Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyRadPanel1.Location = New System.Drawing.Point(0, 103)
        Me.MyRadPanel1.Name = "MyRadPanel1"
        Me.MyRadPanel1.Padding = New System.Windows.Forms.Padding(8, 8, 8, 12)
        Me.MyRadPanel1.RootElement.EnableElementShadow = False
        Me.MyRadPanel1.Size = New System.Drawing.Size(679, 135)
        Me.MyRadPanel1.TabIndex = 42
        '
        'MyRadPanel2
        '
        Me.MyRadPanel2.BackColor = System.Drawing.Color.Transparent
        Me.MyRadPanel2.Controls.Add(Me.SuperGridControl1)
        Me.MyRadPanel2.Controls.Add(Me.CheckBoxSelect)
        Me.MyRadPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyRadPanel2.Location = New System.Drawing.Point(0, 238)
        Me.MyRadPanel2.Name = "MyRadPanel2"
        Me.MyRadPanel2.RootElement.EnableElementShadow = False
        Me.MyRadPanel2.Size = New System.Drawing.Size(679, 169)
        Me.MyRadPanel2.TabIndex = 43
        '
        'SuperGridControl1
        '
        Me.SuperGridControl1.BackColor = System.Drawing.Color.White
        Me.SuperGridControl1.DefaultVisualStyles.CellStyles.Default.AllowWrap = DevComponents.DotNetBar.SuperGrid.Style.Tbool.True
        BorderPattern1.Left = CType(-2, DevComponents.DotNetBar.SuperGrid.Style.LinePattern)
        BorderPattern1.Right = CType(-2, DevComponents.DotNetBar.SuperGrid.Style.LinePattern)
        Me.SuperGridControl1.DefaultVisualStyles.GridPanelStyle.BorderPattern = BorderPattern1
        Me.SuperGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.SuperGridControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperGridControl1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.SuperGridControl1.Location = New System.Drawing.Point(0, 21)
        Me.SuperGridControl1.Name = "SuperGridControl1"
        '
        '
        '
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.SuperGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn3)
        Me.SuperGridControl1.PrimaryGrid.DefaultRowHeight = 0
        Me.SuperGridControl1.PrimaryGrid.ShowRowDirtyMarker = False
        Me.SuperGridControl1.Size = New System.Drawing.Size(679, 148)
        Me.SuperGridControl1.TabIndex = 4
        Me.SuperGridControl1.TabSelection = DevComponents.DotNetBar.SuperGrid.TabSelection.CurrentDown
        Me.SuperGridControl1.Text = "SuperGridControl1"
        '
        'GridColumn2
        '
        Me.GridColumn2.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridCheckBoxXEditControl)
        Me.GridColumn2.HeaderText = "Active"
        Me.GridColumn2.Name = "GridColumnActive"
        Me.GridColumn2.Width = 75
        '
        'GridColumn1
        '
        Me.GridColumn1.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.CellStyles.Default.Image = My.Resources.Resources.Tick_16x16_scale_100
        Me.GridColumn1.CellStyles.Default.ImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.GridColumn1.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn1.HeaderText = "Preview"
        Me.GridColumn1.Name = "GridColumnPreview"
        Me.GridColumn1.Width = 75
        '
        'GridColumn3
        '
        Me.GridColumn3.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn3.HeaderText = "Problem Template"
        Me.GridColumn3.Name = "GridColumnTemplate"
        '
        'EquationsIPatternsEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(679, 461)
        Me.Controls.Add(Me.MyRadPanel2)
        Me.Controls.Add(Me.MyRadPanel1)
        Me.Controls.Add(Me.RadPanel3)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(695, 500)
        Me.Name = "EquationsIPatternsEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pattern Collection"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutFormulaTags.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.RadRibbonBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPanel3.ResumeLayout(False)
        CType(Me.RadButtonCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadButtonOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel1.ResumeLayout(False)
        CType(Me.MyRadPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyRadPanel2.ResumeLayout(False)
        Me.MyRadPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxSelect As CheckBox
    Friend WithEvents SuperTooltip1 As MySuperTooltip
    Friend WithEvents SuperTooltipButtons As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents FlowLayoutFormulaTags As FlowLayoutPanel
    Friend WithEvents ButtonIntegerNumber As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonDecimalNumber As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonExponent As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAddition As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonSubtraction As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonMultiplication As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonDivision As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonParenthesisLeft As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonParenthesisRight As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonBracketLeft As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonBracketRight As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonPreview As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TextBoxPattern As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents RadRibbonBar1 As Telerik.WinControls.UI.RadRibbonBar
    Friend WithEvents RibbonTab1 As Telerik.WinControls.UI.RibbonTab
    Friend WithEvents RadRibbonBarGroup1 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementNew As MyRibbonButtonElement
    Friend WithEvents RadButtonElementOpen As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup2 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementSave As MyRibbonButtonElement
    Friend WithEvents RadButtonElementSaveAs As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup4 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementRemoveRow As MyRibbonButtonElement
    Friend WithEvents RadPanel3 As MyRadPanel
    Friend WithEvents MyRadPanel1 As MyRadPanel
    Friend WithEvents MyRadPanel2 As MyRadPanel
    Friend WithEvents SuperGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn3 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents RadButtonCancel As MyRadButton
    Friend WithEvents RadButtonOK As MyRadButton
    Friend WithEvents ButtonClear As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonVariable As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonFractionalDivision As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
