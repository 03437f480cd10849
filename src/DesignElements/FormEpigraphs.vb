' Provides a dialog for editing a list of epigraphs shown one per row in a grid, with a ribbon,
' spell checking, a thesaurus and undo. The constructor sets fonts and prepares the ribbon and
' grid. Load then restores the window placement saved in the workspace settings, reads the
' epigraphs from the stored file path (or uses a built-in default set), fills the grid and records
' the first undo state. Grid events stay blocked until all of that is done. On closing, the file
' path and window placement are written back to the settings, but only when OkToClose agrees.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Namespace DesignElements
Partial Public Class FormEpigraphs
	Inherits System.Windows.Forms.Form

#Region " Class Level Variables: FormEpigraphs "

	''' <summary>
	''' Starts True and is cleared only as the last step of Load, after the grid is filled and the
	''' first undo state recorded.
	''' </summary>
	Private m_blockGridEvents As Boolean = True

	Private m_myRandom As New Random()

	''' <summary>
	''' Set in Load to 50 pixels right of and below the form's restored position; a form at (200,
	''' 100) gives (250, 150).
	''' </summary>
	Private m_spellCheckLocation As New Point

#End Region

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
		' Builds a new Font from the system message box font's name, size and style rather than
		' assigning the system font itself.
		Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
		' The ribbon keeps a fixed 9-point size whatever the system message box size is.
		RadRibbonBar1.Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
		PrepareRibbonBar()
		SuperTooltip1.DefaultFont = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)

		Thesaurus1.DialogFormProvider = New Basic.CustomThesaurusDialogProvider() 'Thesaurus default initialization code
		' Runs before Load, so the grid's font and minimum row height are in place before any rows
		' are added.
		PrepareDataGrid()
	End Sub

	Private Sub FormEpigraphs_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		Cursor.Current = Cursors.WaitCursor
		' A saved Left of 0 is taken to mean no saved placement, so the form opens 50 pixels right
		' of and below the workspace; a workspace at (100, 80) gives (150, 130). Height and width
		' are always taken from the settings.
		If FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Left = 0 Then
			Left = FormWorkspace.Left + 50
			Top = FormWorkspace.Top + 50
		Else
			Left = FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Left
			Top = FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Top
		End If
		Height = FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Height
		Width = FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Width

		FilePath = FileUtilities.AcquireEpigraphsFilePath()
		If FilePath <> String.Empty Then
			' OpenEpigraphs gives Nothing when the user declines the default set for an unreadable
			' file; an empty collection is used instead, while the title still shows the file
			' name.
			m_epigraphs = If(OpenEpigraphs(FilePath), New MyCollections.TCollection(Of Epigraph))
			UpdateFileInfo(FilePath)
		Else 'Get set of default epigraphs
			' With no stored path, the defaults are loaded and UpdateFileInfo leaves FilePath
			' empty.
			m_epigraphs = GetDefaultEpigraphs()
			UpdateFileInfo("Default")
		End If

		CollectionToGrid(m_epigraphs, False)
		SpellingSetup()

		' Computed after Left and Top are assigned, so it follows the restored position.
		m_spellCheckLocation = New Point(Me.Location.X + 50, Me.Location.Y + 50)

		' The loaded list becomes the first undo state. The change flag is then reset because
		' loading is not an edit, and grid events are unblocked last.
		AddUndo()
		m_documentChanged = False
		EnableSaveMenu(False)
		EnableGeneralMenu(True)
		EnableEditMenu(False)
		m_blockGridEvents = False
		Cursor.Current = Cursors.Default
	End Sub

#Region "Prepare Data Grid"
	Public Sub PrepareDataGrid()
		Dim defaultFont As Font = FormWorkspace.AppSettings.MyDocumentFonts.DefaultEditorFont
		DataGridView1.Font = New Font(defaultFont.Name, defaultFont.Size, defaultFont.Style)
		TextBoxSelection.Font = New Font(defaultFont.Name, defaultFont.Size, defaultFont.Style)
		' Rows are never shorter than 36 pixels, however small the editor font is.
		DataGridView1.RowTemplate.MinimumHeight = 36
		DataGridView1.EnableHeadersVisualStyles = True
		DataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
	End Sub

#End Region

#Region " File Handling Routines "
	''' <summary>
	''' Reads the epigraphs from an XML file. For an empty path or a document that cannot be read,
	''' the user is asked whether to load the default set instead; declining an unreadable
	''' document gives Nothing.
	''' </summary>
	Private Shared Function OpenEpigraphs(ByVal epigraphsFilePath As String) As MyCollections.TCollection(Of Epigraph)
		Dim returnCollection As MyCollections.TCollection(Of Epigraph) = Nothing
		' This branch never returns Nothing: it returns either an empty collection or the default
		' set.
		If epigraphsFilePath = String.Empty Then
			Dim defaultCollection As New MyCollections.TCollection(Of Epigraph)
			If FileCannotBeOpened() = Windows.Forms.DialogResult.Yes Then defaultCollection = GetDefaultEpigraphs()
			Return defaultCollection.Clone
		End If

		Dim EpigraphXmlDocument As New Xml.XmlDocument
		EpigraphXmlDocument = XmlUtilities.GetNewXmlDocumentForRead(epigraphsFilePath)

		If EpigraphXmlDocument Is Nothing Then
			Dim defaultCollection As MyCollections.TCollection(Of Epigraph) = Nothing
			If FileCannotBeOpened() = Windows.Forms.DialogResult.Yes Then defaultCollection = GetDefaultEpigraphs()
			Return defaultCollection
		End If

		Dim myNav As Xml.XPath.XPathNavigator
		Dim myMetaNav As Xml.XPath.XPathNodeIterator
		Dim logIterator As Xml.XPath.XPathNodeIterator
		Dim logElement As Xml.XPath.XPathNavigator
		Dim currentEpigraph As Epigraph = Nothing

		myNav = EpigraphXmlDocument.CreateNavigator()

		'This will find the Epigraphs with the current namespace
		myMetaNav = myNav.SelectDescendants("Epigraphs", "http://www.zallalor.com", False)

		'This will find the Epigraphs with the older namespace
		If myMetaNav.Count = 0 Then
			myMetaNav = myNav.SelectDescendants("Epigraphs", "Schoolhouse Technologies", False)
		End If

		If myMetaNav.Count = 0 Then
			myMetaNav = myNav.SelectDescendants("RiddlesAndQuotations", "http://www.zallalor.com", False)
		End If

		If myMetaNav.Count = 0 Then
			myMetaNav = myNav.SelectDescendants("RiddlesAndQuotations", "Schoolhouse Technologies", False)
		End If

		' If no container element is found, the user gets the same prompt as for an unreadable
		' file, and declining returns Nothing.
		If Not myMetaNav.MoveNext() Then
			Dim defaultCollection As MyCollections.TCollection(Of Epigraph) = Nothing
			If FileCannotBeOpened() = Windows.Forms.DialogResult.Yes Then defaultCollection = GetDefaultEpigraphs()
			Return defaultCollection
		End If
		' Only the first matching container is read. Each child element becomes one epigraph whose
		' text is the element's Value, which joins the text of all its descendants. A container
		' with no children gives an empty collection, not Nothing.
		logIterator = myMetaNav.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
		returnCollection = New MyCollections.TCollection(Of Epigraph)
		Do While logIterator.MoveNext()
			currentEpigraph = New Epigraph
			logElement = logIterator.Current
			currentEpigraph.Text = logElement.Value
			returnCollection.Add(currentEpigraph)
		Loop
		Return returnCollection.Clone
	End Function

	''' <summary>
	''' Returns Yes when the user wants the default set; any other answer leaves the caller
	''' returning Nothing.
	''' </summary>
	Private Shared Function FileCannotBeOpened() As DialogResult
		Dim result As DialogResult = Utilities.ShowWarningMessageYesNo("The epigraphs file cannot be opened. The file may be damaged or is not an epigraphs file. " & vbCrLf & vbCrLf & "Do you want to load a default set of epigraphs?")
		Return result
	End Function

	''' <summary>
	''' Builds six fixed epigraphs and returns a clone, so callers never share this collection.
	''' </summary>
	Private Shared Function GetDefaultEpigraphs() As MyCollections.TCollection(Of Epigraph)
		Dim defaultEpigraph As Epigraph = Nothing
		Dim defaultCollection As MyCollections.TCollection(Of Epigraph) = Nothing
		defaultCollection = New MyCollections.TCollection(Of Epigraph)
		defaultEpigraph = New Epigraph
		defaultEpigraph.Text = "A classic is a book that has never finished saying what is has to say. - Italo Calvino (1923-1985)"
		defaultCollection.Add(defaultEpigraph)
		defaultEpigraph = New Epigraph
		defaultEpigraph.Text = "The reward of a thing well done is to have done it. - Ralph Waldo Emerson (1803-1938)"
		defaultCollection.Add(defaultEpigraph)
		defaultEpigraph = New Epigraph
		defaultEpigraph.Text = "Animals are such agreeable friends - they ask no questions, they pass no criticisms. - George Eliot (1819-1880)"
		defaultCollection.Add(defaultEpigraph)
		defaultEpigraph = New Epigraph
		defaultEpigraph.Text = "The bad workman always blames his tools. - Chinese Proverb"
		defaultCollection.Add(defaultEpigraph)
		defaultEpigraph = New Epigraph
		defaultEpigraph.Text = "Have no fear of perfection - you'll never reach it. - Salvador Dali (1904-1989)"
		defaultCollection.Add(defaultEpigraph)
		defaultEpigraph = New Epigraph
		defaultEpigraph.Text = "A journey of a thousand miles begins with a single step. - Lao-Tzu (c. 604-c. 531 B.C.)"
		defaultCollection.Add(defaultEpigraph)
		Return defaultCollection.Clone
	End Function

	Private Sub FormEpigraphs_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
		' Cancelling stops the form from switching to the help cursor, so the help page opens
		' directly.
		e.Cancel = True
		Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "EpigraphEditor.htm")
	End Sub

	Private Sub FormEpigraphs_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "EpigraphEditor.htm")
	End Sub

	Private Sub FormEpigraphs_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		DataGridView1.Update()
		' When OkToClose returns False the close is cancelled and no settings are written.
		If OkToClose() Then
			If DialogResult = Windows.Forms.DialogResult.OK Then
				' The path is stored only when the dialog closes with OK. For default, new or
				' imported lists, FilePath is empty, so an empty path is stored.
				FormWorkspace.AppSettings.MyFilePaths.CurrentEpigraphsFilePath = FilePath
			End If
			' Placement is saved only in the Normal state, so maximized or minimized bounds never
			' replace the restorable size.
			If Me.WindowState = FormWindowState.Normal Then
				FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Height = Me.Height
				FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Width = Me.Width
				FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Left = Me.Left
				FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Top = Me.Top

			End If
			e.Cancel = False
		Else
			e.Cancel = True
		End If
	End Sub

	Private Sub FormEpigraphs_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
		' ResizeEnd also fires when a move ends, so the settings track the latest placement even
		' before the form closes.
		If Me.WindowState = FormWindowState.Normal Then
			FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Height = Me.Height
			FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Width = Me.Width
			FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Left = Me.Left
			FormWorkspace.AppSettings.MyLocationSize.EpigraphsEditorLocationSize.Top = Me.Top
		End If
	End Sub

	''' <summary>
	''' The labels "Default", "New" and "Imported" clear FilePath and show the label in the title.
	''' Any other value is treated as a real path.
	''' </summary>
	Private Sub UpdateFileInfo(ByVal newFilePath As String)
		Select Case newFilePath
			Case "Default"
				FilePath = String.Empty
				Text = "Epigraphs:  Default"
			Case "New"
				FilePath = String.Empty
				Text = "Epigraphs:  New"
			Case "Imported"
				FilePath = String.Empty
				Text = "Epigraphs:  Imported"
			Case Else
				FilePath = newFilePath
				' For a path ending in Quotes.xml, the title becomes "Epigraphs:  Quotes".
				Text = "Epigraphs:  " & IO.Path.GetFileNameWithoutExtension(newFilePath)
		End Select
	End Sub

#End Region

#Region " Properties "

	''' <summary>
	''' An empty value means the list is not tied to a file.
	''' </summary>
	Private _filePath As String = String.Empty

	Public Property FilePath As String
		Get
			Return _filePath
		End Get
		Set(ByVal value As String)
			_filePath = value
		End Set
	End Property

	Private _undoRedo As New EpigraphsUndoRedo

	Public Property UndoRedo As EpigraphsUndoRedo
		Get
			Return _undoRedo
		End Get
		Set(ByVal value As EpigraphsUndoRedo)
			_undoRedo = value
		End Set
	End Property

#End Region

#Region "Buttons: Macintosh or Window format"

	Private Sub RadButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonOK.Click
	End Sub

	Private Sub RadButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadButtonCancel.Click
	End Sub

#End Region

#Region " Ribbon Bar Subroutines"

	Private Sub PrepareRibbonBar()

		' A width of 0 leaves the width unlimited while the ribbon's height is capped at 90
		' pixels.
		RadRibbonBar1.RibbonBarElement.MaxSize = New Size(0, 90)

		Dim ribbonGroup As RadRibbonBarGroup = Nothing
		Dim ribbonTab As RibbonTab
		For Each ribbonTab In RadRibbonBar1.CommandTabs
			For Each uiElement As RadItem In ribbonTab.Items
				If TypeOf uiElement Is RadRibbonBarGroup Then
					ribbonGroup = CType(uiElement, RadRibbonBarGroup)
					' Every group on every tab is capped at 72 pixels high and gets 4 pixels of
					' padding on each side.
					ribbonGroup.MaxSize = New Size(0, 72)
					ribbonGroup.Padding = New Padding(4, 0, 4, 0)
				End If
			Next
		Next

		'By default, the Save is disabled
		RadButtonElementSave.IsEnabled = False

		RemoveRibbonGroupBorders()
		RemoveRibbonGroupCaptions()
		AddScreenTipsAndShortcuts()

	End Sub

#End Region

End Class
End Namespace
