''' <summary>
''' A window to deal with headers and footers. 
''' </summary>
Public Class FormHeaderFooter

    ''' <summary>
    ''' The property grid that shows the header or footer properties.
    ''' </summary>
    Public WithEvents MyPropertyGrid As HeaderFooterPropertyGridCollection = New HeaderFooterPropertyGridCollection
    ''' <summary>
    ''' A hack to lock the dialog for ok button handling.
    ''' </summary>
    Friend LockDialog As Boolean
    ''' <summary>
    ''' The serial number.
    ''' </summary>
    Private m_serialNumber As String = String.Empty
    ''' <summary>
    ''' The version number.
    ''' </summary>
    Private m_versionNumber As String = String.Empty
    ''' <summary>
    ''' The total number of pages in the document.
    ''' </summary>
    Private m_totalPages As Integer

#Region "Properties"
    Public Property FilePath As String = "My File Path"
    Public Property FileName As String = "My File Name"
    Public Property IsDocument As Boolean
    ''' <summary>
    ''' Chooses which of the paired header and footer members every method uses. LoadHeader sets it
    ''' True and LoadFooter sets it False.
    ''' </summary>
    Public Property IsHeader As Boolean
    ''' <summary>
    ''' Layout objects that BuildHeaderFooter fills in from the matching properties object. Only the
    ''' one chosen by IsHeader is built and drawn.
    ''' </summary>
    Public Property MyHeader As Header = New Header
    Public Property MyFooter As Footer = New Footer
    ''' <summary>
    ''' LoadHeader, LoadFooter and the apply-defaults button replace these with the result of Clone.
    ''' All edits in the dialog act on that result, and the caller reads it back through these
    ''' properties.
    ''' </summary>
    Public Property MyHeaderProperties As HeaderProperties = New HeaderProperties
    Public Property MyFooterProperties As FooterProperties = New FooterProperties
#End Region

#Region "Constructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Keeps the system message box font's face and style but fixes the form at 9 points. The
        ' tooltip font keeps the system size.
        Dim baseFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(baseFont.Name, 9, baseFont.Style)
        SuperTooltip1.DefaultFont = New Font(baseFont.Name, baseFont.Size, baseFont.Style)
        ' Add any initialization after the InitializeComponent() call.
        Me.PanelPropertyGrid.Controls.Add(Me.MyPropertyGrid)
        ' The options panel background uses the workspace canvas colour.
        Me.ItemPanelOptions.BackgroundStyle.BackColor = FormWorkspace.MetroColors.MetroPartColors.CanvasColor
    End Sub
#End Region

#Region "Form Methods"
    ''' <summary>
    ''' Restores the size and position that FormClosing saved, adapts the layout for a footer, hooks
    ''' the grid's edit event and draws the first preview. Load runs when the form is shown, so
    ''' LoadHeader or LoadFooter has to be called before that; otherwise IsHeader is still False and
    ''' the form opens as a footer.
    ''' </summary>
    Private Sub FormHeaderFooter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Width
        Me.Height = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Height
        Me.Left = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Left
        Me.Top = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Top

        ' For a footer, the picture box panel gets 12 pixels of padding on the left, right and
        ' bottom and none on top. Its border gets 1 pixel on the same three sides. A header keeps
        ' the designer padding.
        If IsHeader = False Then
            Me.Text = "Footer"
            Me.PanelPictureBox.Padding = New Windows.Forms.Padding(12, 0, 12, 12)
            Me.PanelPictureBoxBorder.Padding = New Windows.Forms.Padding(1, 0, 1, 1)
        End If

        Me.CheckBoxItemSaveOptions.Checked = FormWorkspace.AppSettings.MakeDefaultHeaderFooterOnClose

        Me.KeyPreview = True 'this allows you to capture key strokes

        ' Grid edit requests go to OnEdit. Grid refreshes are wired by Handles to
        ' MyPropertyGridOnRefresh, and both paths end in BuildHeaderFooter.
        AddHandler Me.MyPropertyGrid.OnEdit, AddressOf OnEdit

        'this function sets the values of the MyHeader and MyFooter objects
        BuildHeaderFooter()
    End Sub

    ''' <summary>
    ''' Saves the window geometry and the checkbox state. It also stores a clone of the edited field
    ''' font as the application-wide header/footer font. This runs whichever way the form closes.
    ''' </summary>
    Private Sub FormHeaderFooter_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Width = Me.Width
        FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Height = Me.Height
        FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Left = Me.Left
        FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Top = Me.Top

        FormWorkspace.AppSettings.MakeDefaultHeaderFooterOnClose = Me.CheckBoxItemSaveOptions.Checked

        ' Takes the font from whichever properties object this dialog edited.
        If IsHeader = True Then
            FormWorkspace.AppSettings.MyDocumentFonts.FontHeaderFooter = FontUtilities.GetFontClone(MyHeaderProperties.Fields.FieldFont)
        Else
            FormWorkspace.AppSettings.MyDocumentFonts.FontHeaderFooter = FontUtilities.GetFontClone(MyFooterProperties.Fields.FieldFont)
        End If
    End Sub

    ''' <summary>
    ''' Loads the header form with the selected properties.
    ''' </summary>
    ''' <param name="properties"></param>
    Public Sub LoadHeader(properties As HeaderProperties, myFilePath As String, myFileName As String, serialNumber As String, totalPages As Integer, versionNumber As String)
        ' Stores the file and document values that BuildHeaderFooter later passes to Build. The
        ' grid receives the same object that MyHeaderProperties now holds.
        Me.FilePath = myFilePath
        Me.FileName = myFileName
        Me.IsHeader = True
        m_serialNumber = serialNumber
        m_versionNumber = versionNumber
        m_totalPages = totalPages
        ' Takes the result of Clone on the caller's object rather than keeping the caller's
        ' reference.
        Me.MyHeaderProperties = DirectCast(properties.Clone, HeaderProperties)
        MyPropertyGrid.LoadHeaderProperties(Me.MyHeaderProperties)
    End Sub

    ''' <summary>
    ''' Loads the footer form with the selected properties.
    ''' </summary>
    ''' <param name="properties"></param>
    Public Sub LoadFooter(properties As FooterProperties, myFilePath As String, myFileName As String, serialNumber As String, totalPages As Integer, versionNumber As String)
        ' Mirror of LoadHeader for the footer, including setting IsHeader to False.
        Me.FilePath = myFilePath
        Me.FileName = myFileName
        Me.IsHeader = False
        m_serialNumber = serialNumber
        m_versionNumber = versionNumber
        m_totalPages = totalPages
        Me.MyFooterProperties = DirectCast(properties.Clone, FooterProperties)
        MyPropertyGrid.LoadFooterProperties(Me.MyFooterProperties)
    End Sub

    ''' <summary>
    ''' Rebuilds the active layout from the current properties. The width is 20 pixels less than the
    ''' picture box. A header starts at y 0 and a footer at 20 pixels above the bottom. For example,
    ''' a 500 by 200 box gives a header at (0, 0) and a footer at (0, 180), both 480 wide. The page
    ''' number is fixed at 1 and the total comes from the load call. The preview is then repainted.
    ''' </summary>
    Private Sub BuildHeaderFooter()
        If IsHeader = True Then
            Me.MyHeader.Build(0, 0, Me.PictureBox1.Width - 20, Me.MyHeaderProperties, Me.FilePath, Me.FileName, m_serialNumber, m_versionNumber)
            Me.MyHeader.SetPageNumber(1)
            Me.MyHeader.SetTotalPageCount(m_totalPages)
        Else 'if footer
            Me.MyFooter.Build(0, Me.PictureBox1.Height - 20, Me.PictureBox1.Width - 20, Me.MyFooterProperties, Me.FilePath, Me.FileName, m_serialNumber, m_versionNumber)
            Me.MyFooter.SetPageNumber(1)
            Me.MyFooter.SetTotalPageCount(m_totalPages)
        End If

        DrawDisplay()
    End Sub

    ''' <summary>
    ''' Only presses on button edit element 1 are handled. The property name picks the font or
    ''' picture editor, and any other name is ignored.
    ''' </summary>
    Private Sub OnEdit(ByVal sender As Object, ByVal e As EditEventArgsExtended)
        If e.PropertyId = Enumerations.PropertyIdEnumeration.ButtonEditElement1 Then
            Select Case e.PropertyName
                Case "EditFieldFont"
                    If IsHeader = True Then
                        EditHeaderFont()
                    Else
                        EditFooterFont()
                    End If
                Case "ImageFileName"
                    If IsHeader = True Then
                        EditHeaderPicture()
                    Else
                        EditFooterPicture()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The font dialog starts from the current field font. Only OK replaces it, returns focus to
    ''' this form and rebuilds the preview. Cancel leaves everything unchanged, and Using disposes
    ''' the dialog either way.
    ''' </summary>
    Private Sub EditHeaderFont()
        Using fnt As New FormFontDialog
            fnt.MyFont = Me.MyHeaderProperties.Fields.FieldFont
            Dim dlogRslt As DialogResult = fnt.ShowDialog
            If dlogRslt = Windows.Forms.DialogResult.OK Then
                Me.MyHeaderProperties.Fields.FieldFont = fnt.MyFont
                Me.Focus()
                BuildHeaderFooter()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same flow as EditHeaderFont, but for the footer properties.
    ''' </summary>
    Private Sub EditFooterFont()
        Using fnt As New FormFontDialog
            fnt.MyFont = Me.MyFooterProperties.Fields.FieldFont
            Dim dlogRslt As DialogResult = fnt.ShowDialog
            If dlogRslt = Windows.Forms.DialogResult.OK Then
                Me.MyFooterProperties.Fields.FieldFont = fnt.MyFont
                Me.Focus()
                BuildHeaderFooter()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' If no image is stored, a clone of the Coloring1 resource is saved into the header properties
    ''' first. That default stays even if the editor is cancelled. The editor works on a clone of
    ''' the stored image, so the stored image changes only on OK with a non-Nothing result.
    ''' </summary>
    Private Sub EditHeaderPicture()
        Using pic As New DesignElements.FormPictureEditor
            'first check if there is a stored image. 
            'if not, use the default image
            If Me.MyHeaderProperties.Picture.Image Is Nothing Then
                Me.MyHeaderProperties.Picture.Image = ImageUtilities.GetClonedImage(My.Resources.Coloring1)
            End If
            pic.ImageFileName = Me.MyHeaderProperties.Picture.ImageFileName
            pic.ModifiedOriginalImage = ImageUtilities.GetClonedImage(Me.MyHeaderProperties.Picture.Image)
            Dim dlogRslt As DialogResult = pic.ShowDialog
            If dlogRslt = Windows.Forms.DialogResult.OK Then
                If pic.ModifiedOriginalImage IsNot Nothing Then
                    Me.MyHeaderProperties.Picture.ImageFileName = pic.ImageFileName
                    Me.MyHeaderProperties.Picture.Image = pic.ModifiedOriginalImage
                    BuildHeaderFooter()
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Footer counterpart of EditHeaderPicture. Here the editor's HasImage flag decides whether the
    ''' file name and image are taken after OK.
    ''' </summary>
    Private Sub EditFooterPicture()
        Using pic As New DesignElements.FormPictureEditor
            'first check if there is a stored image. 
            'if not, use the default image
            If Me.MyFooterProperties.Picture.Image Is Nothing Then
                Me.MyFooterProperties.Picture.Image = ImageUtilities.GetClonedImage(My.Resources.Coloring1)
            End If
            pic.ImageFileName = Me.MyFooterProperties.Picture.ImageFileName
            pic.ModifiedOriginalImage = ImageUtilities.GetClonedImage(Me.MyFooterProperties.Picture.Image)
            Dim dlogRslt As DialogResult = pic.ShowDialog
            If dlogRslt = Windows.Forms.DialogResult.OK Then
                If pic.HasImage = True Then
                    Me.MyFooterProperties.Picture.ImageFileName = pic.ImageFileName
                    Me.MyFooterProperties.Picture.Image = pic.ModifiedOriginalImage
                    BuildHeaderFooter()
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Draws the built layout onto a fresh white bitmap the size of the picture box. A new bitmap
    ''' replaces the old one on every call, so the preview always matches the current box size.
    ''' </summary>
    Private Sub DrawDisplay()
        Dim g As Drawing.Graphics
        Dim strFormat As New StringFormat
        Me.PictureBox1.Image = New Bitmap(Me.PictureBox1.Width, Me.PictureBox1.Height)
        g = Graphics.FromImage(Me.PictureBox1.Image)
        g.Clear(Color.White)

        ' GenericTypographic replaces the StringFormat created above. NoClip lets text that runs
        ' past its layout rectangle still be drawn.
        strFormat = StringFormat.GenericTypographic
        strFormat.FormatFlags = StringFormatFlags.NoClip
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
        ' TextContrast accepts 0 to 12, so 0 is the lowest gamma correction setting for the
        ' antialiased text.
        g.TextContrast = 0

        If Me.IsHeader = True Then
            Me.MyHeader.Draw(g, 1, -10, -10, strFormat, False)
        Else
            Me.MyFooter.Draw(g, 1, -10, -10, strFormat, False)
        End If

        ' Drawing into the bitmap does not invalidate the control, so Refresh is needed to show
        ' the new image.
        Me.PictureBox1.Refresh()
        If g IsNot Nothing Then g.Dispose()
        If strFormat IsNot Nothing Then strFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Any value change reported by the grid rebuilds and redraws the preview.
    ''' </summary>
    Private Sub MyPropertyGridOnRefresh(sender As Object, e As MyEventArgs) Handles MyPropertyGrid.OnRefresh
        BuildHeaderFooter()
    End Sub

    ''' <summary>
    ''' When the checkbox is ticked, OK also stores the current settings as defaults, the same as
    ''' the make-default button.
    ''' </summary>
    Private Sub ButtonOkClick(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        If CheckBoxItemSaveOptions.Checked = True Then
            MakeDefault()
        End If
    End Sub

    Private Sub ToolStripButtonCollapseAllClick(sender As Object, e As System.EventArgs)
        'set all properties to be collapsed
        Me.MyPropertyGrid.ExpandAllProperties(False)
    End Sub

    Private Sub ToolStripButtonExpandAllClick(sender As Object, e As System.EventArgs)
        'set all properties to be expanded
        Me.MyPropertyGrid.ExpandAllProperties(True)
    End Sub

    ''' <summary>
    ''' The layout width depends on the picture box size, so the preview is rebuilt once the user
    ''' finishes resizing rather than at each intermediate size.
    ''' </summary>
    Private Sub FormHeaderFooter_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        BuildHeaderFooter()
    End Sub

    ''' <summary>
    ''' Replaces the working properties with a clone of the stored defaults. The grid is cleared and
    ''' reloaded so it edits the new object, and then the preview is rebuilt.
    ''' </summary>
    Private Sub ButtonItemApplyOptions_Click(sender As Object, e As System.EventArgs) Handles ButtonItemApplyOptions.Click
        'User is constantly changing options. If they want a particular configuration saved they need to click make default first then continue editing the header and footer properties.
        'when they click apply default, the last default set up will be restored

        If IsHeader = True Then
            MyHeaderProperties = DirectCast(FormWorkspace.AppSettings.DefaultDocumentHeaderProperties.Clone, HeaderProperties)
            Me.MyPropertyGrid.Clear()
            Me.MyPropertyGrid.LoadHeaderProperties(MyHeaderProperties)
        Else
            MyFooterProperties = DirectCast(FormWorkspace.AppSettings.DefaultDocumentFooterProperties.Clone, FooterProperties)
            Me.MyPropertyGrid.Clear()
            Me.MyPropertyGrid.LoadFooterProperties(MyFooterProperties)
        End If
        BuildHeaderFooter()
    End Sub

    Private Sub ButtonMakeDefault_Click(sender As Object, e As System.EventArgs) Handles ButtonItemSaveOptions.Click
        MakeDefault()
    End Sub

    ''' <summary>
    ''' Stores a clone, so further edits in this dialog do not alter the saved defaults until this
    ''' runs again.
    ''' </summary>
    Private Sub MakeDefault()
        'set the default header properties.
        If IsHeader = True Then
            FormWorkspace.AppSettings.DefaultDocumentHeaderProperties = DirectCast(MyHeaderProperties.Clone, HeaderProperties)
        Else
            FormWorkspace.AppSettings.DefaultDocumentFooterProperties = DirectCast(MyFooterProperties.Clone, FooterProperties)
        End If
    End Sub

    ''' <summary>
    ''' Collapses every property group in the grid.
    ''' </summary>
    Private Sub ButtonItemCollapseAll_Click(sender As Object, e As System.EventArgs) Handles ButtonItemCollapseAll.Click
        'set all properties to be collapsed
        Me.MyPropertyGrid.ExpandAllProperties(False)
    End Sub

    ''' <summary>
    ''' Expands every property group in the grid.
    ''' </summary>
    Private Sub ButtonItemExpandAll_Click(sender As Object, e As System.EventArgs) Handles ButtonItemExpandAll.Click
        'set all properties to be expanded
        Me.MyPropertyGrid.ExpandAllProperties(True)
    End Sub
#End Region

End Class
