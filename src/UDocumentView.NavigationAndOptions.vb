' Holds the view state of one document (its data, pages, display, zoom and undo stack) and drives
' page navigation, the docked options bar and saving or loading options for sections and elements.
' Toolbar buttons, the go-to box and HandleKeyUp all end in methods that set CurrentPageIndex,
' call DrawPage and then UpdateNavigationState, which refreshes the position label and button
' states. Options are written as XML files in the application data folder, named after the section
' type or element name. m_isLoading stays True until the Load handler has restored docking and
' theme, so the Resize handler does not store a width before then.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region " Class-Level Declarations "

    ''' <summary>
    ''' Cleared only at the end of UDocument_Load; until then Bar1_Resize does not copy the bar
    ''' width into AppSettings, so the width applied by LoadDocking is not written back while the
    ''' control is being set up.
    ''' </summary>
    Private m_isLoading As Boolean = True
    Private m_scrollPosition As New Point

    Private _fileName As String = "File Name"
    Private _filePath As String = String.Empty

    Private _documentData As New DocData.DocumentData

    Private _documentPages As New DocumentPages
    Private _documentDisplay As New DocumentDisplay


    ''' <summary>
    ''' Default only; the constructor replaces it with AppSettings.DocumentZoom.
    ''' </summary>
    Private _zoom As Integer = 70
    Private _boundsWidth As Integer = 850
    Private _boundsHeight As Integer = 1100

    Private _undoRedo As New UndoRedo


#End Region


#Region " Properties "


    Friend Property DocumentIsChanged() As Boolean
        Get
            Return _documentIsChanged
        End Get
        Set(ByVal value As Boolean)
            _documentIsChanged = value
        End Set
    End Property


    Public Property ID() As Long
        Get
            Return _id
        End Get
        Set(ByVal value As Long)
            _id = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
        End Set
    End Property


    Public Property OpeningSavedDocument() As Boolean
        Get
            Return _openingSavedDocument
        End Get
        Set(ByVal value As Boolean)
            _openingSavedDocument = value

        End Set
    End Property

    Public Property DocumentData() As DocumentData
        Get
            Return _documentData
        End Get
        Set(ByVal Value As DocumentData)
            _documentData = Value
        End Set
    End Property

    Public Property CurrentPageIndex() As Integer
        Get
            Return _currentPageIndex
        End Get
        Set(ByVal value As Integer)
            _currentPageIndex = value
        End Set
    End Property

    Public Property DocumentPages() As DocumentPages
        Get
            Return _documentPages
        End Get
        Set(ByVal value As DocumentPages)
            _documentPages = value
        End Set
    End Property


    Public Property DocumentDisplay() As DocumentDisplay
        Get
            Return _documentDisplay
        End Get
        Set(ByVal value As DocumentDisplay)
            _documentDisplay = value
        End Set
    End Property

    Public Property Zoom() As Integer
        Get
            Return _zoom
        End Get
        Set(ByVal value As Integer)
            _zoom = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the paper width from the page print settings, not _boundsWidth, so a
    ''' value passed to the setter is stored but never read back through this property.
    ''' </summary>
    Public Property BoundsWidth() As Integer
        Get
            Return DocumentPages.PrintSettings.PaperWidth
        End Get
        Set(ByVal value As Integer)
            _boundsWidth = value
        End Set
    End Property


    ''' <summary>
    ''' Same as BoundsWidth: the getter reads the paper height from the print settings, and the
    ''' setter only stores into _boundsHeight.
    ''' </summary>
    Public Property BoundsHeight() As Integer
        Get
            Return DocumentPages.PrintSettings.PaperHeight
        End Get
        Set(ByVal value As Integer)
            _boundsHeight = value
        End Set
    End Property

    Public Property UndoRedo() As UndoRedo
        Get
            Return _undoRedo
        End Get
        Set(ByVal value As UndoRedo)
            _undoRedo = value
        End Set
    End Property

    Public Property BlockUndoAdd() As Boolean
        Get
            Return _blockUndoAdd
        End Get
        Set(ByVal value As Boolean)
            _blockUndoAdd = value
        End Set
    End Property

#End Region


#Region " Constructor "

    ''' <summary>
    ''' Each font is built from the system message box font, so the control follows the OS UI font.
    ''' The options bar is the exception and uses size 14. These steps come after
    ''' InitializeComponent because the designer creates the controls they touch.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim messageBoxFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)

        Me.SuperTooltip1.DefaultFont = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        Me.BarOptions.Font = New Font(messageBoxFont.Name, 14, messageBoxFont.Style)

        Me.PanelDocumentViewDocumentBase.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        Me.PanelDocumentViewDocumentBase.Style.BackColor1.Color = Color.FromArgb(245, 245, 245)

        Me.ItemPanelOptions.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)

        ' The save-options checkbox and the zoom are seeded from application settings before the
        ' property grid is set up.
        Me.CheckBoxItemSaveOptions.Checked = FormWorkspace.AppSettings.SaveElementOptionsOnClose
        Me.Zoom = FormWorkspace.AppSettings.DocumentZoom


        Me.MyPropertyGrid1.Setup()

    End Sub

#End Region


#Region " Theme Colors "


    ''' <summary>
    ''' Order matters: docking width is restored first, then theme colors, and only then is
    ''' m_isLoading cleared so later resizes are persisted.
    ''' </summary>
    Private Sub UDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.LoadDocking()

        Me.UpdateThemeColors()

        m_isLoading = False

    End Sub

    Public Sub UpdateThemeColors()

    End Sub


#End Region


#Region " Navigation "

    Private Sub ButtonItemNavigateFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemNavigateFirst.Click
        NavigateFirst()
    End Sub

    Private Sub ButtonItemNavigatePrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemNavigatePrevious.Click
        NavigatePrevious()
    End Sub

    Private Sub ButtonItemNavigateNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemNavigateNext.Click
        NavigateNext()
    End Sub

    Private Sub ButtonItemNavigateLast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemNavigateLast.Click
        NavigateLast()
    End Sub

    Private Sub ButtonItemGoTo_Click(sender As Object, e As EventArgs) Handles ButtonItemGoTo.Click
        GoToValue()
    End Sub

    Private Sub TextBoxItemGoTo_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBoxItemGoTo.KeyUp
        If e.KeyCode = Keys.Enter Then
            GoToValue()
        End If
    End Sub

    ''' <summary>
    ''' Any text that parses as an integer, including zero or negative values, is passed on and
    ''' clamped by GoToPage. The message appears only for text that is not an integer.
    ''' </summary>
    Private Sub GoToValue()

        Dim goToValue As Integer

        If Integer.TryParse(TextBoxItemGoTo.Text, goToValue) Then
            GoToPage(goToValue)
        Else
            Utilities.ShowInfoMessage("Go to value must be an integer number greater than zero.")

        End If

    End Sub

    ''' <summary>
    ''' Converts the 1-based page number typed by the user to a 0-based index and clamps it to
    ''' 0..Count-1. For example, 12 with 5 pages gives 11, clamped to 4, and 0 or -5 gives 0. With
    ''' no pages the upper clamp runs last and yields -1.
    ''' </summary>
    Private Sub GoToPage(ByVal goToValue As Integer)

        Dim pageIndex As Integer

        pageIndex = goToValue - 1
        If pageIndex < 0 Then
            pageIndex = 0
        End If

        If pageIndex > DocumentPages.Pages.Count - 1 Then
            pageIndex = DocumentPages.Pages.Count - 1
        End If

        NavigateToPage(pageIndex)


    End Sub


    ''' <summary>
    ''' Unlike the Navigate methods, this always redraws, even when the index is unchanged.
    ''' </summary>
    Private Sub NavigateToPage(pageIndex As Integer)
        CurrentPageIndex = pageIndex
        DrawPage(CurrentPageIndex)
        UpdateNavigationState()
    End Sub

    ''' <summary>
    ''' Each Navigate method does nothing at its boundary, so pressing First on page 1 neither
    ''' redraws nor touches the button state.
    ''' </summary>
    Public Sub NavigateFirst()
        If CurrentPageIndex > 0 Then
            CurrentPageIndex = 0
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    Public Sub NavigatePrevious()
        If CurrentPageIndex > 0 Then
            CurrentPageIndex = CurrentPageIndex - 1
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    ''' <summary>
    ''' With 3 pages, index 2 is the last page, so the guard fails there and the call has no effect.
    ''' </summary>
    Public Sub NavigateNext()
        If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then
            CurrentPageIndex = CurrentPageIndex + 1
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub

    Public Sub NavigateLast()
        If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then
            CurrentPageIndex = DocumentPages.Pages.Count - 1
            DrawPage(CurrentPageIndex)
            UpdateNavigationState()
        End If
    End Sub


    ''' <summary>
    ''' The label shows the 1-based position, so index 2 of 5 pages reads "3 of 5". With fewer than
    ''' two pages all four buttons are disabled. Otherwise all are enabled, then First and Previous
    ''' are turned off on the first page and Next and Last on the last page. With one page both of
    ''' those cases would apply, which is why that case is handled separately.
    ''' </summary>
    Private Sub UpdateNavigationState()

        '======================= Update Page information =======================
        Me.LabelItemNavigatePosition.Text = CStr(CurrentPageIndex + 1) + " of " + CStr(DocumentPages.Pages.Count)

        '======================= Update Button state=======================
        If DocumentPages.Pages.Count < 2 Then
            'Disable buttons
            Me.ButtonItemNavigateFirst.Enabled = False
            Me.ButtonItemNavigatePrevious.Enabled = False
            Me.ButtonItemNavigateNext.Enabled = False
            Me.ButtonItemNavigateLast.Enabled = False
        Else
            'Enable buttons
            Me.ButtonItemNavigateFirst.Enabled = True
            Me.ButtonItemNavigatePrevious.Enabled = True
            Me.ButtonItemNavigateNext.Enabled = True
            Me.ButtonItemNavigateLast.Enabled = True

            If CurrentPageIndex = 0 Then
                Me.ButtonItemNavigateFirst.Enabled = False
                Me.ButtonItemNavigatePrevious.Enabled = False
            End If

            If CurrentPageIndex = DocumentPages.Pages.Count - 1 Then
                Me.ButtonItemNavigateNext.Enabled = False
                Me.ButtonItemNavigateLast.Enabled = False
            End If

        End If

        ' Repaints the navigation panel so the new label text and enabled states show at once.
        Me.ItemPanelNavigation.Refresh()

    End Sub

    ''' <summary>
    ''' Entry point for keys forwarded from elsewhere. Right, Left, Home and End map to the four
    ''' navigation methods, and any other key is ignored.
    ''' </summary>
    Friend Sub HandleKeyUp(ByVal e As KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Right
                NavigateNext()
            Case Keys.Left
                NavigatePrevious()
            Case Keys.Home
                NavigateFirst()
            Case Keys.End
                NavigateLast()
        End Select

    End Sub

#End Region


#Region " Docking "

    ''' <summary>
    ''' Restores the options bar width saved by Bar1_Resize in a previous session.
    ''' </summary>
    Public Sub LoadDocking()
        Me.DockContainerItem1.Width = FormWorkspace.AppSettings.BarOptionsWidth
    End Sub

    Private Sub Bar1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarOptions.GotFocus
        ' Resets the cursor to the default arrow when the options bar gains focus. The MouseDown
        ' handler below does the same.
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Bar1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BarOptions.MouseDown
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Persists the width on every resize after loading, so the next LoadDocking restores it.
    ''' </summary>
    Private Sub Bar1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarOptions.Resize
        If m_isLoading = False Then
            FormWorkspace.AppSettings.BarOptionsWidth = Me.DockContainerItem1.Width
        End If
    End Sub

    ''' <summary>
    ''' When the bar is in auto-hide mode, a click inside it slides it closed again.
    ''' </summary>
    Private Sub Bar1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BarOptions.MouseClick
        If BarOptions.AutoHide Then
            BarOptions.AutoHideVisible = False
        End If
    End Sub


#End Region

#Region " Items "

    Private Sub ButtonItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCollapseAll.Click
        ' ExpandAllProperties(False) collapses every property in the grid, and True expands them.
        MyPropertyGrid1.ExpandAllProperties(False)
    End Sub

    Private Sub ButtonItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemExpandAll.Click
        MyPropertyGrid1.ExpandAllProperties(True)
    End Sub

    Private Sub ButtonItemSaveOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveOptions.Click
        SaveItemOptions()
    End Sub

    Private Sub ButtonItemLoadOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemLoadOptions.Click
        LoadItemOptions()
    End Sub

    Private Sub CheckBoxItemSaveOptions_Click(sender As Object, e As EventArgs) Handles CheckBoxItemSaveOptions.Click
        ' The setting is updated as soon as the box is clicked, and SaveAllItemOptions reads the
        ' box itself.
        FormWorkspace.AppSettings.SaveElementOptionsOnClose = CheckBoxItemSaveOptions.Checked
    End Sub

    ''' <summary>
    ''' Runs only when the save-options box is checked. For every section it writes the section
    ''' options, then each of its elements' options. Files are keyed by section type or element
    ''' name, so sections of the same type or elements with the same name overwrite each other and
    ''' the last one written remains. The Boolean results are ignored.
    ''' </summary>
    Public Sub SaveAllItemOptions()

        Dim section As Section

        If CheckBoxItemSaveOptions.Checked Then
            For Each section In DocumentData.Sections

                SaveSectionOptions(section)

                Dim element As Element

                For Each element In section.DataElements

                    SaveElementOptions(element)

                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Nothing happens without a selection. The active section is always fetched. If the selection
    ''' is a section, its options are saved; otherwise the options of that section's active element
    ''' are saved.
    ''' </summary>
    Public Sub SaveItemOptions()

        Dim section As Section

        If DocumentData.SelectedObject Is Nothing Then
            Return
        End If

        section = AcquireActiveDataSection()

        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then

            Me.SaveSectionOptions(section)

        Else

            Dim element As Element : element = section.AcquireActiveDataElement
            Me.SaveElementOptions(element)

        End If

    End Sub

    ''' <summary>
    ''' Mirrors SaveItemOptions with False as the second argument, then calls GenerateSet after
    ''' either branch.
    ''' </summary>
    Private Sub LoadItemOptions()

        Dim section As Section

        If DocumentData.SelectedObject Is Nothing Then
            Return
        End If

        section = AcquireActiveDataSection()

        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then

            Me.LoadSectionOptions(section, False)

        Else

            Dim element As Element : element = section.AcquireActiveDataElement
            Me.LoadElementOptions(element, False)

        End If

        Me.GenerateSet()

    End Sub

    ''' <summary>
    ''' Returns True only after the XML has been written and flushed. IO and access errors are
    ''' caught and leave the result False. The file holds a SectionOptions root with application
    ''' info, followed by an Options element filled by the section itself.
    ''' </summary>
    Friend Function SaveSectionOptions(ByVal section As Section) As Boolean

        Dim success As Boolean

        Dim tempFileName As String = String.Empty
        Dim tempFilePath As String = String.Empty
        Dim stream As FileStream = Nothing

        Try

            ' The file name is the section type name lowercased with the current culture, so the
            ' name can differ between cultures.
            tempFileName = "\" + section.SectionType.ToString.ToLower(CultureInfo.CurrentCulture) + ".xml"
            tempFilePath = FileUtilities.AcquireApplicationDataPath + tempFileName

            stream = FileUtilities.OpenFileStreamWrite(tempFilePath, False)
            ' An early Return still runs the Finally block, where stream is Nothing and nothing is
            ' disposed.
            If stream Is Nothing Then Return False

            Using writer As XmlWriter = XmlUtilities.GetNewXmlWriter(stream, Encoding.Unicode)

                writer.WriteStartElement("SectionOptions", "http://www.zallalor.com")

                XmlUtilities.WriteApplicationInfo(writer, "SectionOptions")

                writer.WriteStartElement("Options", "http://www.zallalor.com")
                section.WriteOptions(writer)
                writer.WriteEndElement()

                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()

                success = True

            End Using

        Catch ex As IO.IOException
            ' error writing from stream
        Catch ex As UnauthorizedAccessException
            ' error writing from stream
        Finally
            ' The stream is disposed here, apart from the writer, so it is also closed if creating
            ' the writer throws. An IO error on dispose is swallowed and does not change the
            ' result.
            Try
                If stream IsNot Nothing Then stream.Dispose()
            Catch ex As IO.IOException
                ' error disposing stream
            End Try

        End Try

        Return success

    End Function

    ''' <summary>
    ''' Follows the same write pattern as SaveSectionOptions, but the file is named after the
    ''' lowercased element name. The root is Options directly, with no SectionOptions wrapper or
    ''' application info, so element files have a different layout from section files.
    ''' </summary>
    Friend Function SaveElementOptions(ByVal element As Element) As Boolean

        Dim success As Boolean

        Dim tempFileName As String = String.Empty
        Dim tempFilePath As String = String.Empty
        Dim stream As FileStream = Nothing

        Try

            tempFileName = "\" + element.ElementName.ToLower(CultureInfo.CurrentCulture) + ".xml"
            tempFilePath = FileUtilities.AcquireApplicationDataPath + tempFileName

            stream = FileUtilities.OpenFileStreamWrite(tempFilePath, False)
            ' If no stream can be opened, the method returns False without writing.
            If stream Is Nothing Then Return False

            Using writer As XmlWriter = XmlUtilities.GetNewXmlWriter(stream, Encoding.Unicode)

                writer.WriteStartElement("Options", "http://www.zallalor.com")
                element.WriteOptions(writer)
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()

                success = True

            End Using

        Catch ex As IO.IOException
            ' error writing from stream
        Catch ex As UnauthorizedAccessException
            ' error writing from stream
        Finally
            Try
                If stream IsNot Nothing Then stream.Dispose()
            Catch ex As IO.IOException
                ' error disposing stream
            End Try

        End Try

        Return success

    End Function

#End Region

#Region " Controls"

#End Region


End Class
