' Sets up the word problem template editor form. The constructor stores the caller's template,
' name and object collections, number format and file path, then sizes the fonts, styles the
' ribbon, fills the editor with CollectionToDisplay and sets the tab order. Load places the window
' from saved settings. When the form closes with OK, DisplayToCollection copies the edits back,
' and the close is refused unless at least one item exists and is active. The TCollection fields
' group the editor's controls by kind: number labels and panels, template, formula and answer
' boxes, and the active, delete and view buttons.
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Evaluator.Expressions

Namespace CustomWordProblems
Partial Public Class WordProblemsTemplateEditor
    Inherits System.Windows.Forms.Form

#Region "Private Class Variables"

    'general
    Private m_arrayTableLayoutPanel As New TCollection(Of System.Windows.Forms.TableLayoutPanel)
    Private m_arrayNumberPanel As New TCollection(Of DevComponents.DotNetBar.PanelEx)
    Private m_arrayNumberLabel As New TCollection(Of System.Windows.Forms.Label)
    Private m_arrayTemplatePanel As New TCollection(Of DevComponents.DotNetBar.PanelEx)
    Private m_arrayTemplateTextBox As New TCollection(Of ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl)
    Private m_arrayFormulaPanel As New TCollection(Of DevComponents.DotNetBar.PanelEx)
    Private m_arrayFormulaTextBox As New TCollection(Of ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl)
    Private m_arrayAnswerPanel As New TCollection(Of DevComponents.DotNetBar.PanelEx)
    Private m_arrayAnswerTextBox As New TCollection(Of ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl)
    Private m_arrayButtonActive As New TCollection(Of DevComponents.DotNetBar.ButtonX)
    Private m_arrayButtonDelete As New TCollection(Of DevComponents.DotNetBar.ButtonX)
    Private m_arrayButtonView As New TCollection(Of DevComponents.DotNetBar.ButtonX)

    Private m_currentTabIndex As Integer = 2

    'Random Number Generator
    Private m_myRandom As New System.Random(CInt(Date.Now.Ticks Mod System.Int32.MaxValue))

    ''' <summary>
    ''' An empty path marks the default templates. With it the constructor titles the window
    ''' "default templates" instead of showing a file name.
    ''' </summary>
    Private _filePath As String = String.Empty
    ''' <summary>
    ''' These empty collections and the format default below are replaced by the constructor's
    ''' arguments before anything else reads them.
    ''' </summary>
    Private _problemTemplates As New TCollection(Of WordProblemTemplate)
    Private _problemObjects1 As New TCollection(Of ProblemObject)
    Private _problemObjects2 As New TCollection(Of ProblemObject)
    Private _problemNames As New TCollection(Of ProblemName)
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

    'Local Variables
    Private WithEvents _currentRichTextBox As AYTRichTextBoxPrintControl.RichTextBoxControl

#End Region

#Region "Properties"

    ''' <summary>
    ''' ORs one extended window style bit into the base form's CreateParams and keeps every bit the
    ''' base already set.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property

    Public ReadOnly Property ProblemTemplates() As TCollection(Of WordProblemTemplate)
        Get
            Return _problemTemplates
        End Get
    End Property

    Public ReadOnly Property ProblemObjects1() As TCollection(Of ProblemObject)
        Get
            Return _problemObjects1
        End Get
    End Property

    Public ReadOnly Property ProblemObjects2() As TCollection(Of ProblemObject)
        Get
            Return _problemObjects2
        End Get
    End Property

    Public ReadOnly Property ProblemNames() As TCollection(Of ProblemName)
        Get
            Return _problemNames
        End Get
    End Property

    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    Public Property FavorNonFractionalAnswers() As Boolean
        Get
            Return _favorNonFractionalAnswers
        End Get
        Set(ByVal value As Boolean)
            _favorNonFractionalAnswers = value
        End Set
    End Property

    Public Property CurrentRichTextBox() As AYTRichTextBoxPrintControl.RichTextBoxControl
        Get
            Return _currentRichTextBox
        End Get
        Set(ByVal value As AYTRichTextBoxPrintControl.RichTextBoxControl)
            ' Assign only a non-Nothing box, because the next line dereferences it. Every box that
            ' becomes current gets ContextMenuStrip1, and because the field is WithEvents, its
            ' handlers follow the newly assigned box.
            _currentRichTextBox = value
            _currentRichTextBox.ContextMenuStrip = ContextMenuStrip1
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to the message box font at 10.5 points, while the form and
    ''' tooltips use 9 points.
    ''' </summary>
    Public Property TextBoxFont() As Font
        Get
            Return _textBoxFont
        End Get
        Set(ByVal value As Font)
            _textBoxFont = value
        End Set
    End Property

#End Region

#Region "Constructor and Page Load Events"

    ''' <summary>
    ''' InitializeComponent must run first because the following lines set fonts on designer-created
    ''' controls. Me.Font is set before PrepareRibbonBar, which copies its name and style to the
    ''' ribbon.
    ''' </summary>
    Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), _
      ByVal templateNumberFormat As WordProblems.NumberFormatType, _
      ByVal names As TCollection(Of ProblemName), _
      ByVal objects1 As TCollection(Of ProblemObject), _
      ByVal objects2 As TCollection(Of ProblemObject), _
       templateFilePath As String)
        InitializeComponent()
        Dim messageBoxFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
        SuperTooltipButtons.DefaultFont = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
        SuperTooltip1.DefaultFont = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
        PrepareRibbonBar()

        TextBoxFont = New Font(messageBoxFont.Name, 10.5, messageBoxFont.Style)
        TextBoxTemplate.Font = New Font(messageBoxFont.Name, 10.5, messageBoxFont.Style)
        TextBoxFormula.Font = New Font(messageBoxFont.Name, 10.5, messageBoxFont.Style)
        TextBoxAnswer.Font = New Font(messageBoxFont.Name, 10.5, messageBoxFont.Style)

        ' The collections are stored before CollectionToDisplay is called below.
        _problemTemplates = templates
        _problemNames = names
        _problemObjects1 = objects1
        _problemObjects2 = objects2
        NumberFormat = templateNumberFormat

        ' The title uses only the file name, so a verified path ending in "algebra.wpt" gives
        ' "Custom Word Problem Templates:  algebra.wpt". An empty result gives the
        ' default-templates title.
        FilePath = FileUtilities.VerifyFilePath(templateFilePath)
        If Me.FilePath <> String.Empty Then
            Me.Text = "Custom Word Problem Templates:  " & System.IO.Path.GetFileName(Me.FilePath)
        Else
            Me.Text = "Custom Word Problem Templates:  default templates"
        End If

        CollectionToDisplay()
        ' The answer box preset is written before DocumentIsChanged(False), so all setup writes
        ' come before that call.
        Me.TextBoxAnswer.Text = "<ans(0:2)>"
        DocumentIsChanged(False)
        ' AcrossFirst sets the tab order over the form's controls once they are all built.
        Dim orderManager As TabOrderManager = New TabOrderManager(Me)
        orderManager.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
    End Sub

    Private Sub WordProblemsTemplateEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Left is an Integer, so comparing it with Nothing tests for 0, and a saved Left of
        ' exactly 0 counts as no saved position. With the workspace at (100, 80), the editor then
        ' opens at (150, 130). Height and width are read from settings in both cases.
        If FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Left = Nothing Then
            Me.Left = FormWorkspace.Left + 50
            Me.Top = FormWorkspace.Top + 50
        Else
            Me.Left = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Left
            Me.Top = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Top
        End If
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Height
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Width
        TextBoxTemplate.Focus()
    End Sub


    Private Sub WordProblemsTemplateEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The rows are copied back before validation, so the collections hold the edits even
            ' if the close is then cancelled.
            DisplayToCollection()
            If Me.AtLeastOneItemExists = False Then
                Utilities.ShowInfoMessage("There must be at least one word problem in the collection.")
                e.Cancel = True
                Return
            End If
            If Me.AtLeastOneItemActive = False Then
                Utilities.ShowInfoMessage("At least one word problem must be active.")
                e.Cancel = True
                Return
            End If
        End If
        ' This runs for every DialogResult, not just OK. It overwrites e.Cancel with OkToClose's
        ' verdict, so reaching this point means the OK checks passed or were skipped.
        If Me.OkToClose() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If

        ' Bounds are saved even when OkToClose has just cancelled the close, but never after the
        ' early returns above. They are saved only in Normal state, so maximized or minimized
        ' bounds are never stored.
        If Me.WindowState = FormWindowState.Normal Then
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Height = Me.Height
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Width = Me.Width
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Left = Me.Left
            FormWorkspace.AppSettings.MyLocationSize.WordProblemTemplateEditorLocationSize.Top = Me.Top
        End If
    End Sub

    Private Sub PrepareRibbonBar()
        ' Width 0 with heights of 80 for the bar and 72 for groups caps only the height, which
        ' keeps the ribbon compact.
        Me.RadRibbonBar1.Font = New Font(Me.Font.Name, 9, Me.Font.Style)
        Me.RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 80)  'Keep small
        Dim ribbonGroup As Telerik.WinControls.UI.RadRibbonBarGroup = Nothing
        For Each ribbonTab As Telerik.WinControls.UI.RibbonTab In Me.RadRibbonBar1.CommandTabs
            For Each item As Telerik.WinControls.RadItem In ribbonTab.Items
                ' Only ribbon groups get the size cap and the 4-pixel side padding. Other items on
                ' a tab are left as they are.
                If TypeOf item Is Telerik.WinControls.UI.RadRibbonBarGroup Then
                    ribbonGroup = CType(item, Telerik.WinControls.UI.RadRibbonBarGroup)
                    ribbonGroup.MaxSize = New Size(0, 72)
                    ribbonGroup.Padding = New Padding(4, 0, 4, 0)
                End If
            Next
        Next
        ' Save starts disabled.
        Me.RadButtonElementSave.IsEnabled = False
        ' The border, caption and screen tip helpers run after the group sizing loop.
        Me.RemoveRibbonGroupBorders()
        Me.RemoveRibbonGroupCaptions()
        Me.AddScreenTipsAndShortcuts()
    End Sub

    Private Sub RadRibbonBar1_KeyTipShowing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RadRibbonBar1.KeyTipShowing
        ' Cancelling every KeyTipShowing event means the ribbon's key tips never appear.
        e.Cancel = True
    End Sub

#End Region

End Class

End Namespace
