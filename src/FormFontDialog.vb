Imports System.Drawing.Text
Imports Telerik.WinControls.UI

Public Class FormFontDialog
#Region "Variables"
    Private m_blockOnFormLoad As Boolean
    Private _myFont As Font
    Private m_previewFont As Font
#End Region
#Region "Properties"
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
        End Set
    End Property
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="FormFontDialog" /> class.
    ''' </summary>
    Public Sub New()
        ' This call is required by Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        ' The designer's Segoe UI 9 is replaced with the system message box font, so the dialog
        ' and its screen tip follow the user's display settings.
        Me.Font = New Font(messageBoxFont.Name, messageBoxFont.Size, messageBoxFont.Style)
        BackColor = Color.White
    End Sub
#End Region
#Region "Form Events"
    ''' <summary>
    ''' Handles the Load event of the FormFontDialog form.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub FormFontFormat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filling the lists fires SelectedIndexChanged. While this flag is set, those handlers do
        ' nothing, and LoadFonts draws the sample once at the end.
        m_blockOnFormLoad = True

        AddScreenTipsAndShortcuts()

        LoadFonts()

        m_blockOnFormLoad = False
    End Sub

    ''' <summary>
    ''' Handles the FormClosing event of the FormFontDialog form.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Windows.Forms.FormClosingEventArgs" /> instance containing the event data.</param>
    Private Sub FormFontFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Validate data if OK was clicked to ensure user entered a valid font size before closing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            'Validate font size 4-144
            If Not FontSizeOk() Then
                ' The form stays open so the user can correct the size. Only OK is checked, so
                ' Cancel always closes.
                e.Cancel = True
            End If
        End If
    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Adds the screen tips and shortcuts.
    ''' </summary>
    Private Sub AddScreenTipsAndShortcuts()
        'Help
        Dim myScreenTip As RadOffice2007ScreenTipElement = Nothing
        myScreenTip = New RadOffice2007ScreenTipElement

        myScreenTip.CaptionLabel.Text = "Make Font Changes"
        myScreenTip.MainTextLabel.Text = "Select your desired font typeface, size, and style and then preview the result before clicking OK to apply your change."

        ' This uses the form's font, which the constructor has already set to the message box
        ' font.
        myScreenTip.PrepareRadScreenTip(Font)
        RadLabelHelp.LabelElement.ScreenTip = myScreenTip
    End Sub

    ''' <summary>
    ''' Loads the fonts.
    ''' </summary>
    Private Sub LoadFonts()
        Dim myRadItem As RadListDataItem = Nothing
        Dim myFontFamily As System.Drawing.FontFamily
        Dim ffc As FontCollection
        Dim tempFont As Font = Nothing
        Dim g As Graphics = CreateGraphics()

        ffc = New InstalledFontCollection()
        For Each myFontFamily In ffc.Families
            myRadItem = New RadListDataItem
            myRadItem.Text = myFontFamily.Name
            ' Each family name is shown in its own typeface at 12 points.
            myRadItem.Font = FontUtilities.GetFontWithSafeStyle(myFontFamily.Name, 12, FontStyle.Regular)
            Me.DropDownListFont.Items.Add(myRadItem)
        Next
        ffc.Dispose()
        g.Dispose()

        ' If the caller set no font before showing the dialog, it starts from a sans-serif default
        ' at 12 points.
        If MyFont Is Nothing Then
            MyFont = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        Me.DropDownListFont.Text = MyFont.FontFamily.Name
        Call GetFontStyles(MyFont.FontFamily.Name)
        ' Style.ToString must match the item texts built in GetFontStyles. Bold plus Italic gives
        ' "Bold, Italic". A style outside those four texts finds no match.
        Me.DropDownListStyle.SelectedIndex = Me.DropDownListStyle.FindStringExact(MyFont.Style.ToString)
        ' Items are appended without clearing, so this must run only once per dialog.
        Call GetFontSizes()
        ' The list holds whole sizes, so a fractional size is rounded to an integer. CInt rounds
        ' halves to even: 10.5 becomes 10 and 11.5 becomes 12.
        Me.DropDownListSize.Text = CStr(CInt(MyFont.Size))

        Call ShowSample()
    End Sub

    ''' <summary>
    ''' Gets the font styles.
    ''' </summary>
    ''' <param name="fontName">Name of the font.</param>
    Private Sub GetFontStyles(ByVal fontName As String)
        Dim fontFamily As FontFamily = Nothing
        Dim dropDownText As String
        Dim restoredStyle As Boolean

        Try
            ' The current style is read before the list is cleared, so it can be kept when the new
            ' family also offers it.
            dropDownText = Me.DropDownListStyle.Text

            Dim f As Integer
            Dim myListItem As RadListDataItem = Nothing

            Me.DropDownListStyle.Items.Clear()
            ' This throws if no installed family has this name. Finally only disposes, so the
            ' exception still reaches the caller.
            fontFamily = New FontFamily(fontName)

            'Check for Regular, Italic, Bold, Bold Italic
            If fontFamily.IsStyleAvailable(FontStyle.Regular) Then
                myListItem = New RadListDataItem
                myListItem.Text = FontStyle.Regular.ToString
                Me.DropDownListStyle.Items.Add(myListItem)
            End If
            If fontFamily.IsStyleAvailable(FontStyle.Italic) Then
                myListItem = New RadListDataItem
                myListItem.Text = FontStyle.Italic.ToString
                Me.DropDownListStyle.Items.Add(myListItem)
            End If
            If fontFamily.IsStyleAvailable(FontStyle.Bold) Then
                myListItem = New RadListDataItem
                myListItem.Text = FontStyle.Bold.ToString
                Me.DropDownListStyle.Items.Add(myListItem)
            End If
            If fontFamily.IsStyleAvailable(FontStyle.Italic) And fontFamily.IsStyleAvailable(FontStyle.Bold) Then
                myListItem = New RadListDataItem
                ' This text must equal the "Bold, Italic" case in GetFontStyleFromString and
                ' FontStyle.ToString, or the style will be read back as Regular.
                myListItem.Text = FontStyle.Bold.ToString & ", " & FontStyle.Italic.ToString
                Me.DropDownListStyle.Items.Add(myListItem)
            End If

            For f = 0 To Me.DropDownListStyle.Items.Count - 1
                If Me.DropDownListStyle.Items(f).ToString() = dropDownText Then
                    Me.DropDownListStyle.SelectedIndex = Me.DropDownListStyle.FindStringExact(dropDownText)
                    restoredStyle = True
                    Exit For
                End If
            Next

            ' If the family lacks the previous style, the first available one is chosen. If it
            ' offers none of the four, nothing is selected and the sample falls back to Regular.
            If Not restoredStyle Then
                If Me.DropDownListStyle.Items.Count > 0 Then
                    Me.DropDownListStyle.SelectedIndex = 0
                End If
            End If
        Finally
            If fontFamily IsNot Nothing Then
                fontFamily.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Gets the font sizes.
    ''' </summary>
    Private Sub GetFontSizes()
        ' These are only suggestions. Any typed size of up to three digits is accepted here, and
        ' the 4 to 144 range is enforced only when OK is clicked.
        Me.DropDownListSize.Items.Add(CStr(8))
        Me.DropDownListSize.Items.Add(CStr(9))
        Me.DropDownListSize.Items.Add(CStr(10))
        Me.DropDownListSize.Items.Add(CStr(11))
        Me.DropDownListSize.Items.Add(CStr(12))
        Me.DropDownListSize.Items.Add(CStr(13))
        Me.DropDownListSize.Items.Add(CStr(14))
        Me.DropDownListSize.Items.Add(CStr(15))
        Me.DropDownListSize.Items.Add(CStr(16))
        Me.DropDownListSize.Items.Add(CStr(18))
        Me.DropDownListSize.Items.Add(CStr(20))
        Me.DropDownListSize.Items.Add(CStr(22))
        Me.DropDownListSize.Items.Add(CStr(24))
        Me.DropDownListSize.Items.Add(CStr(26))
        Me.DropDownListSize.Items.Add(CStr(28))
        Me.DropDownListSize.Items.Add(CStr(36))
        Me.DropDownListSize.Items.Add(CStr(48))
        Me.DropDownListSize.Items.Add(CStr(72))
    End Sub

    ''' <summary>
    ''' Shows the sample.
    ''' </summary>
    Private Sub ShowSample()
        Dim fs As System.Drawing.FontStyle = GetFontStyleFromString(Me.DropDownListStyle.Text)
        Dim ds As Decimal
        ' A blank or unparsable size previews at 12 points. FontSizeOk still rejects it on OK.
        If Not Decimal.TryParse(Me.DropDownListSize.Text, ds) Then
            ds = 12
        End If
        Dim fn As String = Me.DropDownListFont.Text
        Dim f As Font = Nothing
        Dim ownsFont As Boolean
        Try
            ' The Font constructor throws ArgumentException when the family does not support the
            ' requested style.
            f = New Font(fn, System.Convert.ToSingle(ds), fs)
            ownsFont = True
        Catch ex As System.ArgumentException
            f = FontUtilities.GetFontWithSafeStyle(fn, System.Convert.ToSingle(ds), fs)
        End Try
        Me.LabelPreview.Font = f
        ' MyFont follows every preview, so after OK the caller reads the font last shown in the
        ' sample.
        Me.MyFont = f
        If m_previewFont IsNot Nothing Then
            m_previewFont.Dispose()
        End If
        m_previewFont = If(ownsFont, f, Nothing)
    End Sub

    ''' <summary>
    ''' Gets the font style from string.
    ''' </summary>
    ''' <param name="styleName">Name of the style.</param>
    ''' <returns>FontStyle.</returns>
    Private Shared Function GetFontStyleFromString(ByVal styleName As String) As System.Drawing.FontStyle
        ' Any text other than these four, including an empty style list, gives Regular.
        Select Case styleName
            Case "Regular"
                Return System.Drawing.FontStyle.Regular
            Case "Bold"
                Return System.Drawing.FontStyle.Bold
            Case "Italic"
                Return System.Drawing.FontStyle.Italic
            Case "Bold, Italic"
                Return System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
            Case Else
                Return System.Drawing.FontStyle.Regular
        End Select
    End Function
#End Region
#Region "DropDownListFont Control Events"
    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the DropDownListFont control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub DropDownListFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListFont.SelectedIndexChanged
        If Not m_blockOnFormLoad Then
            Call GetFontStyles(Me.DropDownListFont.Text)
            Call ShowSample()
        End If
    End Sub
#End Region

#Region "DropDownListStyle Control Events"
    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the DropDownListStyle control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub DropDownListStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListStyle.SelectedIndexChanged
        If Not m_blockOnFormLoad Then
            Call ShowSample()
        End If
    End Sub
#End Region
#Region "DropDownListSize Control Events"
    ''' <summary>
    ''' Handles the KeyPress event of the DropDownListSize control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs" /> instance containing the event data.</param>
    Private Sub DropDownListSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DropDownListSize.KeyPress
        ' Only digits and control keys such as Backspace get through, so no decimal point can be
        ' typed. Char.IsNumber also admits non-ASCII numerals, which Decimal.TryParse may reject
        ' on OK.
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Handles the Leave event of the DropDownListSize control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub DropDownListSize_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListSize.Leave
        If Not m_blockOnFormLoad Then
            If Me.DropDownListSize.Text.Trim = String.Empty Then
                ' An emptied size box is reset to 12 when focus leaves it.
                Me.DropDownListSize.Text = "12"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the DropDownListSize control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub DropDownListSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListSize.SelectedIndexChanged
        If Not m_blockOnFormLoad Then
            Call ShowSample()
        End If
    End Sub

    ''' <summary>
    ''' Font size validation.
    ''' </summary>
    ''' <returns>Boolean.</returns>
    Private Function FontSizeOk() As Boolean
        Dim d As Decimal
        If Not Decimal.TryParse(Me.DropDownListSize.Text, d) Then
            Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
            ' Focus returns to the size box so the user can correct the value straight away.
            Me.DropDownListSize.Focus()
            Return False
        End If

        If d < 4 Or d > 144 Then
            Utilities.ShowWarningMessage("Font size must be between 4 and 144.")
            Me.DropDownListSize.Focus()
            Return False
        End If

        Return True
    End Function
#End Region
#Region "Hack"
    Private Sub DropDownListFont_PopupClosed(ByVal sender As System.Object, ByVal args As Telerik.WinControls.UI.RadPopupClosedEventArgs) Handles DropDownListFont.PopupClosed

    End Sub

    Private Sub DropDownListSize_PopupClosed(ByVal sender As System.Object, ByVal args As Telerik.WinControls.UI.RadPopupClosedEventArgs) Handles DropDownListSize.PopupClosed

    End Sub

    Private Sub DropDownListStyle_PopupClosed(ByVal sender As System.Object, ByVal args As Telerik.WinControls.UI.RadPopupClosedEventArgs) Handles DropDownListStyle.PopupClosed

    End Sub
#End Region
End Class
