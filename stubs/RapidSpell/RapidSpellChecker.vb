' Stand-in for the Keyoti RapidSpell library's checker (namespace Keyoti.RapidSpell): checks the
' words of a text against a plain word list (one word a line, found beside the program under the
' name DictFilePath gives) and a user dictionary file, and suggests words of the list that are
' close in edit distance. With no word list found, no word is flagged.
Imports System.IO

Namespace Global.Keyoti.RapidSpell

    Public Enum LanguageType
        English
        French
        German
        Spanish
        Italian
        Dutch
        Portuguese_Modern
    End Enum

    Public Enum OperationScope
        CurrentField
    End Enum

    Public Enum SuggestionsMethodType
        Hybrid
    End Enum

    Public Enum UnderlineStyle
        Curly
    End Enum

    Public Class NoCurrentBadWordException
        Inherits Exception

        Public Sub New()
            MyBase.New("There is no current bad word.")
        End Sub
    End Class

    Public Class BadWord
        Private ReadOnly _word As String

        Public Sub New(word As String, startPosition As Integer)
            _word = word
            Me.StartPosition = startPosition
        End Sub

        Public ReadOnly Property StartPosition As Integer

        Public ReadOnly Property EndPosition As Integer
            Get
                Return StartPosition + _word.Length
            End Get
        End Property

        Public Function GetWord() As String
            Return _word
        End Function
    End Class

    ' Words the user added; AddWord appends them to the user dictionary file when one is set.
    Public Class UserDictionary
        Friend ReadOnly Words As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Friend FilePath As String

        Public Sub AddWord(word As String)
            If String.IsNullOrEmpty(word) OrElse Not Words.Add(word) Then Exit Sub
            If String.IsNullOrEmpty(FilePath) Then Exit Sub
            Dim folder As String = Path.GetDirectoryName(FilePath)
            If folder <> String.Empty Then Directory.CreateDirectory(folder)
            File.AppendAllText(FilePath, word & Environment.NewLine)
        End Sub
    End Class

    Public Class RapidSpellChecker
        ' Word lists already read, by full path; the program makes a new checker for each check.
        Private Shared ReadOnly LoadedLists As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)

        Private _dictFilePath As String
        Private _words As HashSet(Of String)
        Private _text As String = String.Empty
        Private _position As Integer
        Private _includeUserDictionaryInSuggestions As Boolean = True

        ''' <summary>
        ''' LanguageParser is stored but never read in this stub, where words are split only on
        ''' letters, digits and inner apostrophes; the library uses it to choose how text is parsed.
        ''' </summary>
        Public Property LanguageParser As LanguageType
        Public Property IgnoreList As New ArrayList
        Public ReadOnly Property UserDictionary As New UserDictionary
        Public ReadOnly Property CurrentBadWord As BadWord

        Public Property DictFilePath As String
            Get
                Return _dictFilePath
            End Get
            Set(value As String)
                _dictFilePath = value
                _words = LoadWordList(value)
            End Set
        End Property

        Public Sub SetUserDictionary(filePath As String)
            UserDictionary.FilePath = filePath
            UserDictionary.Words.Clear()
            If Not String.IsNullOrEmpty(filePath) AndAlso File.Exists(filePath) Then
                For Each line As String In File.ReadAllLines(filePath)
                    If line.Trim() <> String.Empty Then UserDictionary.Words.Add(line.Trim())
                Next
            End If
        End Sub

        Public Sub SetIncludeUserDictionaryInSuggestions(include As Boolean)
            _includeUserDictionaryInSuggestions = include
        End Sub

        Public Sub Check(text As String)
            _text = If(text, String.Empty)
            _position = 0
            _CurrentBadWord = Nothing
        End Sub

        Public Sub SetPosition(position As Integer)
            _position = Math.Max(0, position)
        End Sub

        ' The next word at or after the position that is in neither dictionary nor the ignore list.
        Public Function NextBadWord() As BadWord
            _CurrentBadWord = Nothing
            Dim i As Integer = _position
            Do While i < _text.Length
                If Not IsWordChar(_text(i)) Then
                    i += 1
                    Continue Do
                End If
                Dim start As Integer = i
                Do While i < _text.Length AndAlso (IsWordChar(_text(i)) OrElse (IsApostrophe(_text(i)) AndAlso i + 1 < _text.Length AndAlso IsWordChar(_text(i + 1))))
                    i += 1
                Loop
                Dim word As String = _text.Substring(start, i - start)
                If Not IsCorrect(word) Then
                    _CurrentBadWord = New BadWord(word, start)
                    _position = i
                    Return _CurrentBadWord
                End If
            Loop
            _position = _text.Length
            Return Nothing
        End Function

        ' Up to ten words within edit distance 2 of the current bad word: nearest first, then
        ' swapped letters, then common words before names.
        Public Function FindSuggestions() As ArrayList
            If CurrentBadWord Is Nothing Then Throw New NoCurrentBadWordException()
            Dim bad As String = CurrentBadWord.GetWord()
            Dim lowerBad As String = bad.ToLowerInvariant()
            Dim sortedBad As String = New String(lowerBad.OrderBy(Function(c) c).ToArray())
            Dim found As New List(Of Tuple(Of Integer, Boolean, Boolean, String))
            Dim candidates As IEnumerable(Of String) = If(_words, New HashSet(Of String))
            If _includeUserDictionaryInSuggestions Then candidates = candidates.Concat(UserDictionary.Words)
            For Each candidate As String In candidates
                If Math.Abs(candidate.Length - bad.Length) > 2 Then Continue For
                If candidate.EndsWith("'s", StringComparison.Ordinal) AndAlso Not bad.Contains("'") Then Continue For
                Dim lowerCandidate As String = candidate.ToLowerInvariant()
                Dim distance As Integer = EditDistance(lowerBad, lowerCandidate)
                If distance > 2 Then Continue For
                Dim swapped As Boolean = New String(lowerCandidate.OrderBy(Function(c) c).ToArray()) = sortedBad
                found.Add(Tuple.Create(distance, Not swapped, candidate <> lowerCandidate, candidate))
            Next
            Dim suggestions As New ArrayList
            For Each entry In found.OrderBy(Function(f) f.Item1).ThenBy(Function(f) f.Item2).ThenBy(Function(f) f.Item3).ThenBy(Function(f) f.Item4, StringComparer.OrdinalIgnoreCase)
                Dim suggestion As String = entry.Item4
                If Char.IsUpper(bad(0)) Then suggestion = Char.ToUpper(suggestion(0)) & suggestion.Substring(1)
                If Not suggestions.Contains(suggestion) Then suggestions.Add(suggestion)
                If suggestions.Count = 10 Then Exit For
            Next
            Return suggestions
        End Function

        Private Function IsCorrect(word As String) As Boolean
            If _words Is Nothing Then Return True
            If word.Any(Function(c) Char.IsDigit(c)) Then Return True
            word = word.Replace(ChrW(&H2019), "'"c)
            If IgnoreList IsNot Nothing AndAlso IgnoreList.Contains(word) Then Return True
            Return _words.Contains(word) OrElse UserDictionary.Words.Contains(word)
        End Function

        Private Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c)
        End Function

        Private Shared Function IsApostrophe(c As Char) As Boolean
            Return c = "'"c OrElse c = ChrW(&H2019)
        End Function

        ' A bare file name is looked for in the program folder, then in its Dictionaries folder.
        Private Shared Function LoadWordList(fileName As String) As HashSet(Of String)
            If String.IsNullOrEmpty(fileName) Then Return Nothing
            Dim baseFolder As String = AppDomain.CurrentDomain.BaseDirectory
            Dim fullPath As String = Nothing
            For Each candidate As String In {fileName, Path.Combine(baseFolder, fileName), Path.Combine(baseFolder, "Dictionaries", fileName)}
                If Path.IsPathRooted(candidate) AndAlso File.Exists(candidate) Then
                    fullPath = candidate
                    Exit For
                End If
            Next
            If fullPath Is Nothing Then Return Nothing
            SyncLock LoadedLists
                Dim words As HashSet(Of String) = Nothing
                If Not LoadedLists.TryGetValue(fullPath, words) Then
                    words = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each line As String In File.ReadAllLines(fullPath)
                        If line.Trim() <> String.Empty Then words.Add(line.Trim())
                    Next
                    LoadedLists(fullPath) = words
                End If
                Return words
            End SyncLock
        End Function

        ' Optimal string alignment distance: insertions, deletions, substitutions, transpositions.
        Private Shared Function EditDistance(a As String, b As String) As Integer
            Dim d(a.Length, b.Length) As Integer
            For i As Integer = 0 To a.Length
                d(i, 0) = i
            Next
            For j As Integer = 0 To b.Length
                d(0, j) = j
            Next
            For i As Integer = 1 To a.Length
                For j As Integer = 1 To b.Length
                    Dim cost As Integer = If(a(i - 1) = b(j - 1), 0, 1)
                    d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + cost)
                    If i > 1 AndAlso j > 1 AndAlso a(i - 1) = b(j - 2) AndAlso a(i - 2) = b(j - 1) Then
                        d(i, j) = Math.Min(d(i, j), d(i - 2, j - 2) + 1)
                    End If
                Next
            Next
            Return d(a.Length, b.Length)
        End Function
    End Class

End Namespace
