' Stand-in for the Keyoti RapidSpell library's spell-check dialog (RapidSpellDialog, its texts,
' the dialog view interfaces of Keyoti.RapidSpell.DialogViews, the presenter and the event args
' of Keyoti.RapidSpell.Event). Check() asks the program for its view through CreateDialogView
' and walks the text box's bad words in it, always modally: ignore, ignore all, add, change,
' change all, undo, cancel. The options button is not offered. Designer-only settings are plain
' properties.
Imports System.ComponentModel
Imports System.IO
Imports Keyoti.RapidSpell.DialogViews
Imports Keyoti.RapidSpell.Event

Namespace Global.Keyoti.RapidSpell.DialogViews

    Public Interface IDialogViewEventHandler
        Sub DialogView_Load(sender As Object, e As EventArgs)
        Sub DialogView_QueryTextBoxEnter(sender As Object, e As EventArgs)
        Sub DialogView_QueryTextBoxTextChanged(sender As Object, e As EventArgs)
        Sub DialogView_IgnoreButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_IgnoreAllButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_AddButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_ChangeButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_ChangeAllButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_CancelButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_OptionsButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_UndoButtonClick(sender As Object, e As EventArgs)
        Sub DialogView_SuggestionsListDoubleClick(sender As Object, e As EventArgs)
        Sub DialogView_Closing(sender As Object, e As CancelEventArgs)
    End Interface

    Public Interface IDialogView
        Property QueryTextBoxMultiline As Boolean
        Sub UIThreadInvoke(d As [Delegate])
        Sub UIThreadInvoke(d As [Delegate], parameters() As Object)
        Property Location As Point
        Sub Close()
        Sub Dispose()
        ReadOnly Property IsDisposed As Boolean
        Sub Show()
        Property Visible As Boolean
        Function ShowDialog(owner As Object) As DialogResult
        Function ShowDialog() As DialogResult
        Function Focus() As Boolean
        Function ShowMessageBox(message As String, title As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
        Property UndoButtonEnabled As Boolean
        Sub SetQuery(beforeSentence As String, word As String, afterSentence As String)
        Property NotInDictionaryLabelText As String
        Sub SuggestionsListDeselect()
        Property SuggestionsListEnabled As Boolean
        Property SuggestionsLabelEnabled As Boolean
        Property IgnoreButtonText As String
        Property IgnoreAllButtonText As String
        Property AddButtonText As String
        Property ChangeButtonText As String
        Property ChangeAllButtonText As String
        Property CancelButtonText As String
        Property SuggestionFinderCheckBoxText As String
        Property IgnoreAllButtonEnabled As Boolean
        Property ChangeAllButtonEnabled As Boolean
        Property AddButtonEnabled As Boolean
        Property IgnoreButtonEnabled As Boolean
        Property ChangeButtonEnabled As Boolean
        Property SuggestionFinderCheckBoxEnabled As Boolean
        Property AddButtonVisible As Boolean
        Sub IgnoreButtonSelect()
        Sub SuggestionsListClear()
        ReadOnly Property SuggestionsListSelectedItem As String
        Property SuggestionsListItems As Object
        Property SuggestionsLabelText As String
        Property SuggestionFinderCheckBoxChecked As Boolean
        Property Title As String
        Property ShowOptionsButton As Boolean
        Property ShowUndoButton As Boolean
        Property OptionsButtonText As String
        Property UndoButtonText As String
        Sub RegisterEvents(handler As IDialogViewEventHandler)
        Sub UnregisterEvents(handler As IDialogViewEventHandler)
    End Interface

End Namespace

Namespace Global.Keyoti.RapidSpell.Event

    Public Class CreateDialogViewEventArgs
        Inherits EventArgs

        Public Property NewView As IDialogView
    End Class

    Public Class SpellCheckEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Global.Keyoti.RapidSpell.Options

    Public Class UserOptions
        Public Enum StorageType
            CommonDocumentsFolder
        End Enum
    End Class

End Namespace

Namespace Global.Keyoti.RapidSpell

    Public Class RapidSpellDialog
        Inherits Component

        Public Event CreateDialogView(sender As Object, e As CreateDialogViewEventArgs)
        Public Event SpellCheckFinished(sender As Object, e As SpellCheckEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property DictFilePath As String
        Public Property LanguageParser As LanguageType
        Public Property UserDictionaryFile As String
        Public Property IncludeUserDictionaryInSuggestions As Boolean = True
        Public Property ShowContextSentence As Boolean = True
        Public Property ShowFinishedBoxAtEnd As Boolean = True
        Public Property TextBoxBaseToCheck As TextBoxBase
        Public Property Location As Point
        Public Property ShowOptionsButton As Boolean
        Public Property OptionsEnabled As Boolean
        Public Property ShowUndoButton As Boolean = True
        Public Property QueryTextBoxMultiline As Boolean = True
        Public ReadOnly Property Texts As New DialogTexts
        Public ReadOnly Property UserInterfaceFormPresenter As New UserInterfaceFormPresenter

        ' Settings the designer sets; this stand-in does not use them.
        Public Property AllOperationScope As OperationScope
        Public Property AllowAnyCase As Boolean
        Public Property AllowMixedCase As Boolean
        Public Property AlwaysShowDialog As Boolean
        Public Property BackColor As Color
        Public Property CheckCompoundWords As Boolean
        Public Property CheckDisabledTextBoxes As Boolean
        Public Property CheckFromStartOfTextOnMultiples As Boolean
        Public Property CheckReadOnlyTextBoxes As Boolean
        Public Property ConsiderationRange As Integer
        Public Property ControlBox As Boolean
        Public Property FindCapitalizedSuggestions As Boolean
        Public Property ForeColor As Color
        Public Property FormBorderStyle As FormBorderStyle
        Public Property GUILanguage As LanguageType
        Public Property Icon As Icon
        Public Property IgnoreCapitalizedWords As Boolean
        Public Property IgnoreIncorrectSentenceCapitalization As Boolean
        Public Property IgnoreInEnglishLowerCaseI As Boolean
        Public Property IgnoreURLsAndEmailAddresses As Boolean
        Public Property IgnoreWordsWithDigits As Boolean
        Public Property IgnoreXML As Boolean
        Public Property LookIntoHyphenatedText As Boolean
        Public Property MdiParent As Form
        Public Property MinimizeBox As Boolean
        Public Property Modal As Boolean
        Public Property ModalAutoDispose As Boolean
        Public Property ModalOwner As Object
        Public Property NumberSuggestionList As Boolean
        Public Property OptionsFileName As String
        Public Property OptionsStorageLocation As Options.UserOptions.StorageType
        Public Property SeparateHyphenWords As Boolean
        Public Property ShowInTaskbar As Boolean
        Public Property ShowOptionForCheckAsYouType As Boolean
        Public Property ShowOptionForMultipleUserDictionaries As Boolean
        Public Property SizeGripStyle As SizeGripStyle
        Public Property StartPosition As FormStartPosition
        Public Property SuggestionsMethod As SuggestionsMethodType
        Public Property SuggestSplitWords As Boolean
        Public Property ThirdPartyTextComponentToCheck As Object
        Public Property TopLevel As Boolean
        Public Property TopMost As Boolean
        Public Property V2Parser As Boolean
        Public Property WarnDuplicates As Boolean

        ' Checks TextBoxBaseToCheck; the view opens only when there is a bad word.
        Public Sub Check()
            Dim presenter As UserInterfaceFormPresenter = UserInterfaceFormPresenter
            presenter.Cancelled = False
            If TextBoxBaseToCheck Is Nothing Then Exit Sub

            Dim checker As New RapidSpellChecker()
            checker.DictFilePath = DictFilePath
            checker.LanguageParser = LanguageParser
            Try
                checker.SetUserDictionary(UserDictionaryFile)
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
            checker.SetIncludeUserDictionaryInSuggestions(IncludeUserDictionaryInSuggestions)
            checker.Check(TextBoxBaseToCheck.Text)
            If checker.NextBadWord() Is Nothing Then
                RaiseEvent SpellCheckFinished(Me, New SpellCheckEventArgs())
                Exit Sub
            End If

            Dim e As New CreateDialogViewEventArgs()
            RaiseEvent CreateDialogView(Me, e)
            Dim view As IDialogView = e.NewView
            ' When no CreateDialogView handler sets NewView, the check ends here with no dialog
            ' and no SpellCheckFinished event, whereas the library falls back to its own built-in
            ' dialog form.
            If view Is Nothing Then Exit Sub

            view.Title = Texts.DialogTitleText
            view.IgnoreButtonText = Texts.IgnoreButtonText
            view.IgnoreAllButtonText = Texts.IgnoreAllButtonText
            view.AddButtonText = Texts.AddButtonText
            view.ChangeButtonText = Texts.ChangeButtonText
            view.ChangeAllButtonText = Texts.ChangeAllButtonText
            view.CancelButtonText = Texts.CancelButtonText
            view.NotInDictionaryLabelText = Texts.NotInDictionaryLabelText
            view.SuggestionsLabelText = Texts.SuggestionsLabelText
            view.UndoButtonText = Texts.UndoButtonText
            view.OptionsButtonText = Texts.OptionsButtonText
            view.ShowOptionsButton = False
            view.ShowUndoButton = ShowUndoButton
            view.QueryTextBoxMultiline = QueryTextBoxMultiline
            Dim owner As Form = TextBoxBaseToCheck.FindForm()
            Dim viewControl As Control = TryCast(view, Control)
            If Location <> Point.Empty Then
                view.Location = Location
            ElseIf owner IsNot Nothing AndAlso viewControl IsNot Nothing Then
                view.Location = New Point(owner.Left + (owner.Width - viewControl.Width) \ 2, owner.Top + (owner.Height - viewControl.Height) \ 2)
            End If

            presenter.Start(Me, view, checker)
            view.RegisterEvents(presenter)
            presenter.ShowCurrent()
            view.ShowDialog(owner)
            Location = view.Location
            view.UnregisterEvents(UserInterfaceFormPresenter)
            If ShowFinishedBoxAtEnd AndAlso Not UserInterfaceFormPresenter.Cancelled Then
                view.ShowMessageBox(Texts.CheckCompletePopUpText, Texts.CheckCompletePopUpTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            RaiseEvent SpellCheckFinished(Me, New SpellCheckEventArgs())
            view.Dispose()
        End Sub

        Public Class DialogTexts
            Public Property AddButtonText As String = "Add"
            Public Property CancelButtonText As String = "Cancel"
            Public Property ChangeAllButtonText As String = "Change All"
            Public Property ChangeButtonText As String = "Change"
            Public Property CheckCompletePopUpText As String = "The spelling check is complete."
            Public Property CheckCompletePopUpTitle As String = "Spelling"
            Public Property DialogTitleText As String = "Spelling"
            Public Property IgnoreAllButtonText As String = "Ignore All"
            Public Property IgnoreButtonText As String = "Ignore"
            Public Property NoSuggestionsText As String = "No Suggestions."
            Public Property NotInDictionaryLabelText As String = "Not In Dictionary:"
            Public Property OptionsButtonText As String = "Options"
            Public Property SuggestionsLabelText As String = "Suggestions:"
            Public Property UndoButtonText As String = "Undo"
            ' Texts of windows this stand-in does not have; the designer sets them.
            Public Property CheckingSpellingText As String
            Public Property FindingSuggestionsLabelText As String
            Public Property FindSuggestionsLabelText As String
            Public Property FinishedCheckingSelectionPopUpText As String
            Public Property FinishedCheckingSelectionPopUpTitle As String
            Public Property InDictionaryLabelText As String
            Public Property LoadingDictionaryText As String
            Public Property OptionsFormAdvancedSettingsText As String
            Public Property OptionsFormAlwaysSuggestCorrectionsText As String
            Public Property OptionsFormBasicSettingsText As String
            Public Property OptionsFormCancelText As String
            Public Property OptionsFormCheckAsYouTypeText As String
            Public Property OptionsFormIgnoreImproperCaseText As String
            Public Property OptionsFormIgnoreInternetAddressesText As String
            Public Property OptionsFormIgnoreWordsInUppercaseText As String
            Public Property OptionsFormIgnoreWordsWithNumbersText As String
            Public Property OptionsFormOKText As String
            Public Property OptionsFormRecheckTextText As String
            Public Property OptionsFormSuggestFromMainDictionaryOnlyText As String
            Public Property OptionsFormTitleText As String
            Public Property OptionsFormUserDictionaryEditText As String
            Public Property RemoveDuplicateWordText As String
            Public Property ResumeButtonText As String
            Public Property UserDictionaryFormAddText As String
            Public Property UserDictionaryFormCancelText As String
            Public Property UserDictionaryFormContentsText As String
            Public Property UserDictionaryFormDeleteText As String
            Public Property UserDictionaryFormDictionaryLabelText As String
            Public Property UserDictionaryFormOKText As String
            Public Property UserDictionaryFormTitleText As String
            Public Property UserDictionaryFormWordLabelText As String
            Public Property UserDictionarySelectFormAddFileText As String
            Public Property UserDictionarySelectFormCancelText As String
            Public Property UserDictionarySelectFormChangeDefaultText As String
            Public Property UserDictionarySelectFormDeleteText As String
            Public Property UserDictionarySelectFormDictionaryLabelText As String
            Public Property UserDictionarySelectFormEditFileText As String
            Public Property UserDictionarySelectFormGroupBoxTitleText As String
            Public Property UserDictionarySelectFormNewFileText As String
            Public Property UserDictionarySelectFormOKText As String
            Public Property UserDictionarySelectFormRemoveFileText As String
            Public Property UserDictionarySelectFormTitleText As String
        End Class
    End Class

    ' Answers the view's buttons: moves through the bad words and edits the checked text box.
    Public Class UserInterfaceFormPresenter
        Implements IDialogViewEventHandler

        Private _dialog As RapidSpellDialog
        Private _view As IDialogView
        Private _checker As RapidSpellChecker
        Private _before As String = String.Empty
        Private _after As String = String.Empty
        Private _editedWord As String
        Private _finished As Boolean
        Private ReadOnly _changeAll As New Dictionary(Of String, String)
        Private ReadOnly _undo As New Stack(Of Tuple(Of Integer, String, String))

        Public Property Cancelled As Boolean

        Private ReadOnly Property TextBox As TextBoxBase
            Get
                Return _dialog.TextBoxBaseToCheck
            End Get
        End Property

        Friend Sub Start(dialog As RapidSpellDialog, view As IDialogView, checker As RapidSpellChecker)
            _dialog = dialog
            _view = view
            _checker = checker
            _finished = False
            _changeAll.Clear()
            _undo.Clear()
        End Sub

        ' Shows the checker's current bad word, after replacing the words chosen with Change All.
        Friend Sub ShowCurrent()
            Dim bad As BadWord = _checker.CurrentBadWord
            Do While bad IsNot Nothing AndAlso _changeAll.ContainsKey(bad.GetWord())
                Replace(bad, _changeAll(bad.GetWord()))
                bad = _checker.CurrentBadWord
            Loop
            If bad Is Nothing Then
                _finished = True
                If _view.Visible Then _view.Close()
                Exit Sub
            End If
            Dim text As String = TextBox.Text
            Dim sentenceStart As Integer = 0
            Dim sentenceEnd As Integer = text.Length
            If _dialog.ShowContextSentence Then
                Dim stops() As Char = (".!?" & vbCr & vbLf).ToCharArray()
                If bad.StartPosition > 0 Then sentenceStart = text.LastIndexOfAny(stops, bad.StartPosition - 1) + 1
                Dim stopAt As Integer = text.IndexOfAny(stops, bad.EndPosition)
                If stopAt >= 0 Then sentenceEnd = If(text(stopAt) = ControlChars.Cr OrElse text(stopAt) = ControlChars.Lf, stopAt, stopAt + 1)
            Else
                sentenceStart = bad.StartPosition
                sentenceEnd = bad.EndPosition
            End If
            _before = text.Substring(sentenceStart, bad.StartPosition - sentenceStart)
            _after = text.Substring(bad.EndPosition, sentenceEnd - bad.EndPosition)
            _view.SetQuery(_before, bad.GetWord(), _after)
            _editedWord = Nothing
            Dim suggestions As ArrayList = _checker.FindSuggestions()
            Dim hasSuggestions As Boolean = suggestions.Count > 0
            If Not hasSuggestions Then suggestions.Add(_dialog.Texts.NoSuggestionsText)
            _view.SuggestionsListItems = suggestions
            _view.SuggestionsListEnabled = hasSuggestions
            _view.ChangeButtonEnabled = hasSuggestions
            _view.ChangeAllButtonEnabled = hasSuggestions
            _view.IgnoreButtonEnabled = True
            _view.IgnoreAllButtonEnabled = True
            _view.AddButtonEnabled = True
            _view.UndoButtonEnabled = _undo.Count > 0
            _view.IgnoreButtonSelect()
        End Sub

        Private Sub MoveNext()
            _checker.NextBadWord()
            ShowCurrent()
        End Sub

        ' Puts newWord in place of the bad word and goes on checking after it.
        Private Sub Replace(bad As BadWord, newWord As String)
            _undo.Push(Tuple.Create(bad.StartPosition, bad.GetWord(), newWord))
            TextBox.Select(bad.StartPosition, bad.GetWord().Length)
            TextBox.SelectedText = newWord
            _checker.Check(TextBox.Text)
            _checker.SetPosition(bad.StartPosition + newWord.Length)
            _checker.NextBadWord()
        End Sub

        ' The word typed in the view's query box, else the chosen suggestion.
        Private Function ChosenWord() As String
            If _editedWord IsNot Nothing AndAlso _editedWord <> _checker.CurrentBadWord.GetWord() Then Return _editedWord
            If Not _view.SuggestionsListEnabled Then Return Nothing
            Return _view.SuggestionsListSelectedItem
        End Function

        Private Sub Change(all As Boolean)
            Dim bad As BadWord = _checker.CurrentBadWord
            Dim newWord As String = ChosenWord()
            If bad Is Nothing OrElse String.IsNullOrEmpty(newWord) Then Exit Sub
            If all Then _changeAll(bad.GetWord()) = newWord
            Replace(bad, newWord)
            ShowCurrent()
        End Sub

        Public Sub DialogView_QueryTextBoxTextChanged(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_QueryTextBoxTextChanged
            Dim box As Control = TryCast(sender, Control)
            If box Is Nothing Then Exit Sub
            Dim text As String = box.Text
            If text.Length < _before.Length + _after.Length Then Exit Sub
            _editedWord = text.Substring(_before.Length, text.Length - _before.Length - _after.Length)
            If _checker.CurrentBadWord IsNot Nothing AndAlso _editedWord <> _checker.CurrentBadWord.GetWord() Then
                _view.ChangeButtonEnabled = True
                _view.ChangeAllButtonEnabled = True
            End If
        End Sub

        Public Sub DialogView_IgnoreButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_IgnoreButtonClick
            MoveNext()
        End Sub

        Public Sub DialogView_IgnoreAllButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_IgnoreAllButtonClick
            If _checker.CurrentBadWord IsNot Nothing Then _checker.IgnoreList.Add(_checker.CurrentBadWord.GetWord())
            MoveNext()
        End Sub

        Public Sub DialogView_AddButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_AddButtonClick
            If _checker.CurrentBadWord IsNot Nothing Then _checker.UserDictionary.AddWord(_checker.CurrentBadWord.GetWord())
            MoveNext()
        End Sub

        Public Sub DialogView_ChangeButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_ChangeButtonClick
            Change(False)
        End Sub

        Public Sub DialogView_SuggestionsListDoubleClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_SuggestionsListDoubleClick
            Change(False)
        End Sub

        Public Sub DialogView_ChangeAllButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_ChangeAllButtonClick
            Change(True)
        End Sub

        ' Puts back the last changed word and shows it again.
        Public Sub DialogView_UndoButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_UndoButtonClick
            If _undo.Count = 0 Then Exit Sub
            Dim last As Tuple(Of Integer, String, String) = _undo.Pop()
            _changeAll.Remove(last.Item2)
            TextBox.Select(last.Item1, last.Item3.Length)
            TextBox.SelectedText = last.Item2
            _checker.Check(TextBox.Text)
            _checker.SetPosition(last.Item1)
            MoveNext()
        End Sub

        Public Sub DialogView_CancelButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_CancelButtonClick
            Cancelled = True
            _view.Close()
        End Sub

        Public Sub DialogView_Closing(sender As Object, e As CancelEventArgs) Implements IDialogViewEventHandler.DialogView_Closing
            If Not _finished Then Cancelled = True
        End Sub

        Public Sub DialogView_Load(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_Load
        End Sub

        Public Sub DialogView_QueryTextBoxEnter(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_QueryTextBoxEnter
        End Sub

        Public Sub DialogView_OptionsButtonClick(sender As Object, e As EventArgs) Implements IDialogViewEventHandler.DialogView_OptionsButtonClick
        End Sub
    End Class

End Namespace
