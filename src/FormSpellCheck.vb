' Runs an interactive spell-check dialog over a rich text box, stepping through misspelled words
' one at a time with a RapidSpell checker. CheckString is the central step: it re-checks the whole
' text from m_StartPosition and either applies a remembered change-all replacement without asking
' and recurses, or highlights the bad word in red and fills the suggestion list. Each button
' handler turns the current highlight black, moves m_StartPosition past the handled word, and
' calls CheckString again. The ignore list and change-all list are shared through
' SpellingUtilities. CheckedText starts as the input and is overwritten with the edited text when
' no bad word remains, at which point DialogResult is set to OK.
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Windows.Forms
Imports Keyoti.RapidSpell

Public Class FormSpellCheck
    'Variables
    Private m_BadWord As Keyoti.RapidSpell.BadWord
    Private m_NewWord As String
    ''' <summary>
    ''' Character offset in TextBoxCheck.Text where the next pass starts looking for bad words;
    ''' handlers move it past the word just handled, and Resume resets it to 0.
    ''' </summary>
    Private m_StartPosition As Integer

    Public Sub New(ByVal textToBeChecked As String)
        InitializeComponent()
        'Ensure UI font is applied
        Dim oFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but forces a 9 point size.
        Me.Font = New Font(oFont.Name, 9.0!, oFont.Style)

        TextBoxCheck.Text = textToBeChecked
        ' CheckedText holds the unchanged input until a finished check replaces it.
        Me.CheckedText = textToBeChecked

    End Sub

    Public Property Spellchecker() As Keyoti.RapidSpell.RapidSpellChecker
        Get
            Return _spellchecker
        End Get
        Set(ByVal Value As Keyoti.RapidSpell.RapidSpellChecker)
            _spellchecker = Value
        End Set
    End Property
    Private _spellchecker As New Keyoti.RapidSpell.RapidSpellChecker

    Private Sub FormSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ForeColor = FontUtilities.GetTextStyleColor()
        ' Checking starts on Load, so the first bad word is already highlighted when the dialog
        ' appears.
        CheckString()

    End Sub

    Private Sub CheckString()
        Dim i As Integer
        Dim Suggestions As New ArrayList
        Dim newbadword As ChangeAllItem

        m_NewWord = String.Empty
        ' Reassigned on every pass so words ignored through the shared list, including Ignore All
        ' in this dialog, are skipped.
        Spellchecker.IgnoreList = SpellingUtilities.IgnoreList
        ' The whole text is re-checked each pass because replacements shift character offsets;
        ' SetPosition then skips the part already handled.
        Spellchecker.Check(TextBoxCheck.Text)
        Spellchecker.SetPosition(m_StartPosition)
        m_BadWord = Spellchecker.NextBadWord
        If (m_BadWord Is Nothing) Then
            Me.CheckedText = TextBoxCheck.Text
            DialogResult = DialogResult.OK
        Else
            ' A bad word matching a remembered change-all entry is replaced silently instead of
            ' being shown to the user.
            For Each newbadword In SpellingUtilities.ChangeAllList
                If newbadword.BadWord = m_BadWord.GetWord() Then
                    'change without asking
                    Me.ChangeSelectionColor(Color.Black)

                    ' ChangeSelectionColor left the bad word selected, so assigning SelectedText
                    ' replaces exactly that word.
                    TextBoxCheck.SelectedText = newbadword.NewWord
                    ' Example: a bad word at offset 10 replaced by "their" (length 5) gives 10 + 5
                    ' - 1 = 14, the last character of the replacement.
                    m_StartPosition = Spellchecker.CurrentBadWord.StartPosition + newbadword.NewWord.Length - 1

                    ' Recurses once per silently replaced word; recursion stops at the first bad
                    ' word not in the change-all list or when none remain.
                    CheckString()
                    Exit Sub
                End If
            Next

            TextBoxCheck.Focus()
            ChangeSelectionColor(Color.Red)

            ' The caret moves to the end of the word with an empty selection, so the red word is
            ' shown without being left selected.
            TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.EndPosition
            TextBoxCheck.SelectionLength = 0
            TextBoxCheck.Focus()

            Try
                Suggestions.Clear()
                ' FindSuggestions returns a new list, so the Clear above only empties the previous
                ' one.
                Suggestions = Spellchecker.FindSuggestions()
                ListBoxSuggestions.Enabled = True
                ListBoxSuggestions.Items.Clear()

                If Suggestions.Count > 0 Then
                    For i = 0 To (Suggestions.Count - 1)
                        ListBoxSuggestions.Items.Add(Suggestions(i))
                    Next
                End If
                If ListBoxSuggestions.Items.Count > 0 Then
                    ListBoxSuggestions.SelectedIndex = 0
                End If
            Catch ex As Keyoti.RapidSpell.NoCurrentBadWordException
                Exceptions.Handle(ex)
            End Try
            TextBoxCheck.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selects the current bad word's span (checker start position, length of m_BadWord) and
    ''' colours it; the selection is left in place for callers that replace it.
    ''' </summary>
    Private Sub ChangeSelectionColor(ByVal color As Color)
        TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length
        TextBoxCheck.SelectionColor = color
    End Sub

    Private Sub ButtonIgnoreClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIgnore.Click
        TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length
        TextBoxCheck.SelectionColor = Color.Black

        ' Resuming from the word's end skips only this occurrence; later occurrences are still
        ' flagged.
        m_StartPosition = Spellchecker.CurrentBadWord.EndPosition
        CheckString()
    End Sub

    Private Sub ButtonIgnoreAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIgnoreAll.Click
        TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length
        TextBoxCheck.SelectionColor = Color.Black

        ' The word goes into both lists, but CheckString reassigns the checker's list from the
        ' shared one on every pass, so the shared entry is what carries forward.
        Spellchecker.IgnoreList.Add(m_BadWord.GetWord())
        SpellingUtilities.IgnoreList.Add(m_BadWord.GetWord())

        m_StartPosition = Spellchecker.CurrentBadWord.EndPosition
        CheckString()
    End Sub

    Private Sub ButtonChangeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChange.Click
        ' ListBoxSuggestions.Text is the selected suggestion and is empty when the list has none,
        ' in which case the text is left unchanged.
        m_NewWord = ListBoxSuggestions.Text

        If m_NewWord <> String.Empty Then
            TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
            TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length
            TextBoxCheck.SelectionColor = Color.Black

            TextBoxCheck.SelectedText = m_NewWord
        End If
        m_StartPosition = Spellchecker.CurrentBadWord.StartPosition + m_NewWord.Length - 1
        CheckString()
    End Sub

    Private Sub ButtonChangeAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChangeAll.Click
        m_NewWord = ListBoxSuggestions.Text
        If (Not m_NewWord = String.Empty) Then
            TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
            TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length
            TextBoxCheck.SelectionColor = Color.Black

            TextBoxCheck.SelectedText = m_NewWord

            ' The bad-word/replacement pair is remembered so CheckString replaces later
            ' occurrences without asking.
            Dim newChangeAllItem As ChangeAllItem = New ChangeAllItem()
            newChangeAllItem.BadWord = m_BadWord.GetWord()
            newChangeAllItem.NewWord = m_NewWord
            SpellingUtilities.ChangeAllList.Add(newChangeAllItem)
        End If
        m_StartPosition = Spellchecker.CurrentBadWord.StartPosition + m_NewWord.Length - 1
        CheckString()
    End Sub

    Private Sub ListBoxSuggestionsSelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxSuggestions.SelectedValueChanged
        m_NewWord = ListBoxSuggestions.Text
    End Sub

    Private Sub ButtonCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    'Ensure that if the user selects text, uses formatting, etc. that
    'the entire contents of spell-check text box turn to black so that 
    'it won't look confusing - because what kept staying in that text box
    'was confusing at best
    Private Sub TextBoxCheckKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxCheck.KeyDown
        Dim currentPos As Integer

        ' KeyDown fires for any key, including navigation keys, before the key takes effect; the
        ' whole text is recoloured black and the caret restored to where it was.
        currentPos = TextBoxCheck.SelectionStart
        TextBoxCheck.SelectionStart = 0
        TextBoxCheck.SelectionLength = TextBoxCheck.Text.Length
        TextBoxCheck.SelectionColor = Color.Black
        ' Collapsing the selection before restoring SelectionStart leaves a plain caret rather
        ' than the whole text selected.
        TextBoxCheck.SelectionLength = 0
        TextBoxCheck.SelectionStart = currentPos

        'Disable buttons because after a person's editing, all must be ignored.
        'Did think of just making it where they no longer effect the bad word,
        'but problem is that a person could then correct the text to the 
        'original badword - if appears twice or more or on purpose, etc.
        'So, disabling all the buttons except RESUME button. Until a person endorses
        'what's in text box, they cannot continue editing spell check text                
        Me.ButtonIgnore.Enabled = False
        Me.ButtonIgnoreAll.Enabled = False
        Me.ButtonAdd.Enabled = False
        Me.ButtonChange.Enabled = False
        Me.ButtonChangeAll.Enabled = False
        Me.ButtonResume.Enabled = True

    End Sub

    Private Sub ButtonAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Dim strWord As String

        strWord = m_BadWord.GetWord()
        ' Adding the word to the user dictionary makes the checker accept it on the following
        ' passes.
        Spellchecker.UserDictionary.AddWord(strWord)

        TextBoxCheck.SelectionStart = Spellchecker.CurrentBadWord.StartPosition
        TextBoxCheck.SelectionLength = m_BadWord.GetWord().Length
        TextBoxCheck.SelectionColor = Color.Black

        m_StartPosition = Spellchecker.CurrentBadWord.EndPosition
        CheckString()
    End Sub

    Private Sub ButtonResumeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResume.Click
        Me.ButtonIgnore.Enabled = True
        Me.ButtonIgnoreAll.Enabled = True
        Me.ButtonAdd.Enabled = True
        Me.ButtonChange.Enabled = True
        Me.ButtonChangeAll.Enabled = True
        Me.ButtonResume.Enabled = False

        ' Checking restarts from the beginning because the user's edits may have changed any part
        ' of the text.
        m_StartPosition = 0
        CheckString()

    End Sub

    Public Property CheckedText() As String
        Get
            Return _checkedText
        End Get
        Set(ByVal Value As String)
            _checkedText = Value
        End Set
    End Property
    Private _checkedText As String

    Public Property DataGrid() As System.Windows.Forms.DataGridView
        Get
            Return _dataGrid
        End Get
        Set(ByVal Value As System.Windows.Forms.DataGridView)
            _dataGrid = Value
        End Set
    End Property
    Private _dataGrid As System.Windows.Forms.DataGridView

    Private Sub ButtonOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOptions.Click
        Dim nameOfDictionaryAtStart As String
        Dim resultOfPref As DialogResult

        ' The dictionary name is captured before the preferences dialog so a change of dictionary
        ' can be detected afterwards.
        nameOfDictionaryAtStart = FormWorkspace.AppSettings.SpellingDictionaryName

        resultOfPref = FormWorkspace.ShowPreferences(True)

        If resultOfPref = Windows.Forms.DialogResult.OK Then
            'if you change your dictionary, this must be triggered so that everything
            'works properly

            If nameOfDictionaryAtStart <> FormWorkspace.AppSettings.SpellingDictionaryName Then
                ' Only when the dictionary changed are the checker's dictionary path and language
                ' parser reloaded; the current red highlight is then cleared and the text
                ' re-checked from m_StartPosition with the new dictionary.
                Me.Spellchecker.DictFilePath = SpellingUtilities.DictionaryFilePath
                Me.Spellchecker.LanguageParser = SpellingUtilities.LanguageType
                'in case the simple spell-check formatting wasn't committed, and it's
                'not, keep this important method here
                ChangeSelectionColor(Color.Black)
                CheckString()
            End If
        End If
    End Sub
End Class
