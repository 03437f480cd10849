' Module-wide spell-checking state and helpers built on the RapidSpell library. Display names for
' dictionaries map to dictionary file names and language parsers, and the Load functions apply the
' dictionary named in FormWorkspace.AppSettings.SpellingDictionaryName, plus the shared user
' dictionary, to a dialog, an as-you-type component or a checker. LoadSpellCheckDictionary builds
' the shared PreviewSpellChecker and must run first, because PreSpellCheck uses that checker
' directly and SpellCheckItem copies its dictionary path and parser into the modal spell-check
' form. SpellCheckItem reports the outcome as a SpellCheckResult.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows.Forms
Imports Keyoti.RapidSpell

Module SpellingUtilities
    Private _languageType As LanguageType
    ''' <summary>
    ''' Created when the module starts, then replaced by a new instance each time
    ''' LoadSpellCheckDictionary succeeds; anyone holding the old instance keeps the old settings.
    ''' </summary>
    Public PreviewSpellChecker As New RapidSpellChecker
    ''' <summary>
    ''' Module-level lists shared by every caller and kept for the life of the application;
    ''' ChangeAllList holds ChangeAllItem entries.
    ''' </summary>
    Public ChangeAllList As New ChangeAllCollection
    Public IgnoreList As New ArrayList
    Private _dictionaryFilePath As String = String.Empty
    Private _userDictionaryFilePath As String = String.Empty

    Public Function IsValidDictionary(dictionaryName As String) As Boolean
        ' Blank or whitespace-only names are rejected before the list is built.
        If dictionaryName.Trim = String.Empty Then Return False

        Dim myDictionaries As ArrayList = GetAvailableSpellCheckDictionaries()
        If myDictionaries.Count = 0 Then
            Utilities.ShowErrorMessage("A spelling dictionary file could not be located. Ensure at least one dictionary file is available in the dictionaries folder in the program folder.")
            Return False
        Else
            ' ArrayList.IndexOf matches with Equals, so the test is exact and case-sensitive:
            ' "French" is valid and "french" is not.
            If myDictionaries.IndexOf(dictionaryName) > -1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function GetSpellingLanguageParser(dictionaryName As String) As LanguageType
        ' Any name not listed falls back to the English parser. This mapping also accepts some
        ' names, such as "Italian" and "Dutch", that GetAvailableSpellCheckDictionaries does not
        ' offer.
        Select Case dictionaryName
            Case "English (U.S.)", "English (U.K.)", "English (U.S. + U.K.)", "Canadian", "Australian"
                Return LanguageType.English
            Case "French"
                Return LanguageType.French
            Case "German", "German (Traditional)", "German (Rechtschreibreform)"
                Return LanguageType.German
            Case "Spanish"
                Return LanguageType.Spanish
            Case "Italian"
                Return LanguageType.Italian
            Case "Dutch"
                Return LanguageType.Dutch
            Case "Portuguese", "Portuguese (PT)"
                Return LanguageType.Portuguese_Modern
            Case "Portuguese (BR)"
                Return LanguageType.Portuguese_Modern
            Case "Danish"
                Return LanguageType.French
            Case Else
                Return LanguageType.English
        End Select
    End Function

    ''' <summary>
    ''' Builds a new list on each call, so callers may change it freely; Sort orders it with the
    ''' default comparer before it is returned.
    ''' </summary>
    Public Function GetAvailableSpellCheckDictionaries() As ArrayList
        Dim myList As New ArrayList
        myList.Add("Australian")
        myList.Add("Canadian")
        myList.Add("Danish")
        myList.Add("English (U.S.)")
        myList.Add("English (U.K.)")
        myList.Add("English (U.S. + U.K.)")
        myList.Add("French")
        myList.Add("German (Traditional)")
        myList.Add("German (Rechtschreibreform)")
        myList.Add("Portuguese (PT)")
        myList.Add("Portuguese (BR)")
        myList.Add("Spanish")
        myList.Sort()
        Return myList
    End Function

    ''' <summary>
    ''' Returns only a file name, not a folder. Each name from GetAvailableSpellCheckDictionaries
    ''' has a case here, and any other name yields String.Empty.
    ''' </summary>
    Public Function GetDictionaryFileName(dictionaryName As String) As String
        Dim dictionaryFileName As String = String.Empty
        Select Case dictionaryName
            Case "English (U.S.)"
                dictionaryFileName = "DICT-EN-US-USEnglish.2.dict"
            Case "English (U.K.)"
                dictionaryFileName = "DICT-EN-UK-UKEnglish.2.dict"
            Case "English (U.S. + U.K.)"
                dictionaryFileName = "DICT-EN-G-UK+US.2.dict"
            Case "French"
                dictionaryFileName = "DICT-FR-FR-French.2.dict"
            Case "German (Traditional)"
                dictionaryFileName = "DICT-DE-DE-German.2.dict"
            Case "German (Rechtschreibreform)"
                dictionaryFileName = "DICT-DE-NDE-GermanRechtschreibreform.2.dict"
            Case "Spanish"
                dictionaryFileName = "DICT-ES-ES-Spanish.2.dict"
            Case "Danish"
                dictionaryFileName = "DICT-DA-DA-Danish.2.dict"
            Case "Australian"
                dictionaryFileName = "DICT-EN-AU-Australian.2.dict"
            Case "Canadian"
                dictionaryFileName = "DICT-EN-CA-Canadian.2.dict"
            Case "Portuguese (PT)"
                dictionaryFileName = "DICT-PT-PT-Portuguese.2.dict"
            Case "Portuguese (BR)"
                dictionaryFileName = "DICT-PT-BR-BrazilianPortuguese.2.dict"
        End Select
        Return dictionaryFileName
    End Function

    Public Function GetUserDictionaryFilePath() As String
        ' Every Load function uses this one path, so all spelling components share a single user
        ' dictionary under the application data folder.
        Return FileUtilities.AcquireApplicationDataPath() & "\user.dict"
    End Function

    ''' <summary>
    ''' Reads the dictionary setting afresh on each call and returns the same dialog it was given,
    ''' so a later change to the setting needs another call.
    ''' </summary>
    Public Function LoadRapidSpellDialogDictionary(myDialog As RapidSpellDialog) As RapidSpellDialog
        myDialog.DictFilePath = GetDictionaryFileName(FormWorkspace.AppSettings.SpellingDictionaryName)
        myDialog.LanguageParser = GetSpellingLanguageParser(FormWorkspace.AppSettings.SpellingDictionaryName)
        myDialog.UserDictionaryFile = GetUserDictionaryFilePath()
        myDialog.IncludeUserDictionaryInSuggestions = True
        Return myDialog
    End Function

    Public Function LoadRapidSpellAsYouTypeDictionary(mySpellAsYouType As RapidSpellAsYouType) As RapidSpellAsYouType
        mySpellAsYouType.DictFilePath = GetDictionaryFileName(FormWorkspace.AppSettings.SpellingDictionaryName)
        mySpellAsYouType.LanguageParser = GetSpellingLanguageParser(FormWorkspace.AppSettings.SpellingDictionaryName)
        mySpellAsYouType.UserDictionaryFile = GetUserDictionaryFilePath()
        mySpellAsYouType.IncludeUserDictionaryInSuggestions = True
        Return mySpellAsYouType
    End Function

    ''' <summary>
    ''' Configures the same settings as the other two Load functions, but RapidSpellChecker takes
    ''' the user dictionary and the suggestion flag through setter methods instead of properties.
    ''' </summary>
    Public Function LoadRapidSpellCheckerDictionary(myChecker As RapidSpellChecker) As RapidSpellChecker
        myChecker.DictFilePath = GetDictionaryFileName(FormWorkspace.AppSettings.SpellingDictionaryName)
        myChecker.LanguageParser = GetSpellingLanguageParser(FormWorkspace.AppSettings.SpellingDictionaryName)
        myChecker.SetUserDictionary(GetUserDictionaryFilePath())
        myChecker.SetIncludeUserDictionaryInSuggestions(True)
        Return myChecker
    End Function
    ''' <summary>
    ''' Returns True only when at least one bad word is found; Nothing or whitespace-only text
    ''' returns False without calling the checker.
    ''' </summary>
    Public Function PreSpellCheck(textToBePreChecked As String) As Boolean
        If textToBePreChecked Is Nothing Then Return False

        If textToBePreChecked.Trim = String.Empty Then Return False

        PreviewSpellChecker.Check(textToBePreChecked)
        ' Rewinds to the start of the text so NextBadWord searches from the first word.
        PreviewSpellChecker.SetPosition(0)
        Dim nextBadWord As BadWord = PreviewSpellChecker.NextBadWord()

        If nextBadWord Is Nothing Then Return False

        Return True
    End Function

    Public Function SpellCheckItem(textToBeChecked As String) As SpellCheckResult

        Dim mySpellCheckResult As New SpellCheckResult

        Using spellCheckForm As New FormSpellCheck(textToBeChecked)
            Try
                ' The form uses the preview checker's parser and dictionary, so
                ' LoadSpellCheckDictionary must already have run. A user dictionary that fails to
                ' load is ignored and the check goes ahead without it.
                spellCheckForm.Spellchecker.LanguageParser = PreviewSpellChecker.LanguageParser

                spellCheckForm.Spellchecker.DictFilePath = PreviewSpellChecker.DictFilePath
                Try
                    spellCheckForm.Spellchecker.SetUserDictionary(GetUserDictionaryFilePath())
                Catch ex As Exception
                    'do nothing
                End Try
                ' A saved Left of 0 counts as no saved position, and only the horizontal position
                ' is computed. As an example, a workspace at Left 100, 800 wide, with a 400-wide
                ' form gives 100 + (800 + 400) \ 2 = 700.
                If FormWorkspace.AppSettings.MyLocationSize.SpellCheckerLocation.Left = 0 Then
                    spellCheckForm.Left = FormWorkspace.Left + (FormWorkspace.Width + spellCheckForm.Width) \ 2
                Else
                    spellCheckForm.Left = FormWorkspace.AppSettings.MyLocationSize.SpellCheckerLocation.Left
                    spellCheckForm.Top = FormWorkspace.AppSettings.MyLocationSize.SpellCheckerLocation.Top
                End If
                Dim spellCheckItemDialogResult As DialogResult = spellCheckForm.ShowDialog()
                ' A blank result is not copied, so CheckedText keeps its String.Empty default and
                ' callers can treat it as no replacement text.
                If spellCheckForm.CheckedText.Trim <> String.Empty Then
                    mySpellCheckResult.CheckedText = spellCheckForm.CheckedText
                End If

                If spellCheckItemDialogResult = Windows.Forms.DialogResult.Cancel Then
                    mySpellCheckResult.Canceled = True
                End If
            Finally
                ' Saves the position even when an exception leaves the Try block. This runs before
                ' Using disposes the form, so Left and Top can still be read.
                FormWorkspace.AppSettings.MyLocationSize.SpellCheckerLocation.Left = spellCheckForm.Left
                FormWorkspace.AppSettings.MyLocationSize.SpellCheckerLocation.Top = spellCheckForm.Top
            End Try
        End Using
        Return mySpellCheckResult
    End Function

    Public Function LoadSpellCheckDictionary() As Boolean
        Dim myDictionaryName As String = FormWorkspace.AppSettings.SpellingDictionaryName
        If Not IsValidDictionary(myDictionaryName) Then Return False

        Dim myDictionaryFilePath As String = GetDictionaryFileName(myDictionaryName)
        Try
            ' Stores only the file name from GetDictionaryFileName. An UnauthorizedAccessException
            ' here returns False before the preview checker is replaced.
            DictionaryFilePath = myDictionaryFilePath
        Catch uae As UnauthorizedAccessException
            Return False
        End Try

        LanguageType = GetSpellingLanguageParser(myDictionaryName)

        PreviewSpellChecker = New RapidSpellChecker()

        PreviewSpellChecker.DictFilePath = DictionaryFilePath
        PreviewSpellChecker.LanguageParser = LanguageType
        ' Makes up to 11 attempts. An IOException waits 100 ms before the next attempt, an
        ' UnauthorizedAccessException retries at once, and the loop ends at the first path that is
        ' not Nothing. If every attempt fails, UserDictionaryFilePath keeps its earlier value.
        For x As Integer = 0 To 10
            Try
                UserDictionaryFilePath = GetUserDictionaryFilePath()
                If UserDictionaryFilePath IsNot Nothing Then Exit For
            Catch uae As UnauthorizedAccessException
                'do nothing
            Catch ioe As IOException
                Utilities.PauseForEvents(100)
            End Try
        Next
        Try
            ' A missing file or folder, or any other IOException, only leaves the checker without
            ' a user dictionary; loading still returns True.
            PreviewSpellChecker.SetUserDictionary(UserDictionaryFilePath)
        Catch fnfe As FileNotFoundException
            'do nothing
        Catch dnfe As DirectoryNotFoundException
            'do nothing
        Catch ioe As IOException
            'do nothing
        End Try
        If FormWorkspace.AppSettings.SpellingDictionaryName <> myDictionaryName Then
            FormWorkspace.AppSettings.SpellingDictionaryName = myDictionaryName
        End If
        Return True
    End Function

    ''' <summary>
    ''' Module-level properties set by LoadSpellCheckDictionary, which assigns them before copying
    ''' them into PreviewSpellChecker.
    ''' </summary>
    Public Property DictionaryFilePath() As String
        Get
            Return _dictionaryFilePath
        End Get
        Set(ByVal value As String)
            _dictionaryFilePath = value
        End Set
    End Property

    Public Property UserDictionaryFilePath() As String
        Get
            Return _userDictionaryFilePath
        End Get
        Set(ByVal value As String)
            _userDictionaryFilePath = value
        End Set
    End Property

    Public Property LanguageType() As LanguageType
        Get
            Return _languageType
        End Get
        Set(ByVal value As LanguageType)
            _languageType = value
        End Set
    End Property
End Module

''' <summary>
''' Canceled defaults to False and CheckedText to String.Empty, so a dialog that returns neither
''' still yields a usable result.
''' </summary>
Public Class SpellCheckResult
    Public Property Canceled() As Boolean
    Public Property CheckedText() As String = String.Empty
End Class

''' <summary>
''' One entry in ChangeAllList: an index, a key, the misspelled word and its replacement. Dispose
''' has nothing to release and only marks the item as disposed.
''' </summary>
Public Class ChangeAllItem : Implements IDisposable
    Public Property Index() As Integer
    Public Property Key() As String = String.Empty
    Public Property BadWord() As String = String.Empty
    Public Property NewWord() As String = String.Empty

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

Public Class ChangeAllCollection : Inherits Collection(Of ChangeAllItem) : Implements IDisposable
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes each item that is not Nothing and then empties the collection. This runs
        ' whatever the disposing flag is, and only on the first call.
        If Not Me.disposedValue Then

            For Each item As ChangeAllItem In Me
                If item IsNot Nothing Then item.Dispose()
            Next
            Me.Clear()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
