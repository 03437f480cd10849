' An options dialog for the epigraph editor: on Load it copies the editor font, the two auto
' spell-check switches, the dictionary name and the minimum-character value from
' FormWorkspace.AppSettings into its controls. The font button swaps MyFont through
' FormFontDialog, and OK writes every value back and reloads the spelling dictionary. MyFont is
' the state shared by Load, the font button and OK, so the caller must set it before the form
' loads, because Load reads its Name.
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Imports Keyoti.RapidSpell

Namespace DesignElements
Public Class FormEpigraphEditorOptions

    Private _myfont As Font
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'size the font correctly
        Dim systemFont As Drawing.Font
        systemFont = System.Drawing.SystemFonts.MessageBoxFont
        ' The dialog text takes the face, size and style of the system message-box font.
        Me.Font = New Font(systemFont.Name, systemFont.Size, systemFont.Style)


        For Each titem As SuperTabItem In Me.SuperTabControl1.Tabs

            ' Tab captions keep the system face but use a fixed 11.25 point size, not the system
            ' size.
            titem.TabFont = New Font(systemFont.Name, 11.25, systemFont.Style)
            titem.SelectedTabFont = New Font(systemFont.Name, 11.25, systemFont.Style)

        Next


    End Sub

    Public Property MyFont() As Font
        Get
            Return _myfont
        End Get
        Set(value As Font)
            _myfont = value
        End Set
    End Property

    Private Sub FormWordListEditorOptions_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.HelpButtonClicked
        ' Cancelling keeps the form out of its pointer help mode and opens the help topic directly
        ' instead.
        e.Cancel = True
        ' The path is a plain concatenation, so FormWorkspace.HelpFile must start with its own
        ' path separator.
        Help.ShowHelp(Me, Application.StartupPath() & FormWorkspace.HelpFile, "EpigraphOptions.htm")
    End Sub

    Private Sub FormEpigraphEditorOptions_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, Application.StartupPath() & FormWorkspace.HelpFile, "EpigraphOptions.htm")
    End Sub


    Private Sub FormWordListEditorOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' This is written in the current culture, the same culture OK uses to parse it back.
        Me.ComboBoxMinChars.Text = FormWorkspace.AppSettings.MagicDistillerMinChars.ToString(Globalization.CultureInfo.CurrentCulture)
        Me.TextBoxFont.Text = MyFont.Name
        Me.TextBoxFont.Font = MyFont

        Me.CheckBoxAutoCheckTextEntry.Checked = FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsTextEntry
        Me.CheckBoxAutoCheckGrid.Checked = FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsDataGrid

        LoadDictionaries()
    End Sub

    Public Sub LoadDictionaries()

        Dim _DictionaryNames As ArrayList = SpellingUtilities.GetAvailableSpellCheckDictionaries()
        Me.ComboBoxDictionaries.DataSource = _DictionaryNames

        'set up the spell box
        If SpellingUtilities.IsValidDictionary(FormWorkspace.AppSettings.SpellingDictionaryName) Then
            ' If the saved name is not a valid dictionary, the combo keeps whatever item the data
            ' binding selected.
            Me.ComboBoxDictionaries.Text = FormWorkspace.AppSettings.SpellingDictionaryName
        End If

    End Sub

    Private Sub ButtonFont_Click(sender As Object, e As EventArgs) Handles ButtonFont.Click
        Using f As New FormFontDialog

            f.MyFont = MyFont
            ' MyFont changes only on OK, so cancelling the font dialog leaves the current font in
            ' place.
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                MyFont = f.MyFont
                Me.TextBoxFont.Text = MyFont.Name
                Me.TextBoxFont.Font = MyFont
            End If

        End Using
    End Sub


    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        FormWorkspace.AppSettings.MyDocumentFonts.DefaultEditorFont = MyFont
        FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsTextEntry = Me.CheckBoxAutoCheckTextEntry.Checked
        FormWorkspace.AppSettings.AutoSpellCheckerEpigraphsDataGrid = Me.CheckBoxAutoCheckGrid.Checked
        ' The name is saved as typed, without the validity check that Load applies.
        FormWorkspace.AppSettings.SpellingDictionaryName = Me.ComboBoxDictionaries.Text
        Dim minChars As Integer
        ' If the text does not parse, the old minimum is kept while the other settings are still
        ' saved.
        If Integer.TryParse(Me.ComboBoxMinChars.Text, Globalization.NumberStyles.Integer, Globalization.CultureInfo.CurrentCulture, minChars) Then
            FormWorkspace.AppSettings.MagicDistillerMinChars = minChars
        End If
        ' Reloading here makes a changed dictionary name take effect at once.
        SpellingUtilities.LoadSpellCheckDictionary()
    End Sub
End Class
End Namespace
