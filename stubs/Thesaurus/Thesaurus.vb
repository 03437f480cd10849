' Stand-in for the Keyoti Thesaurus library (namespace Keyoti.Thesaurus.Windows): finds the
' synonyms of the word at the caret of a text box in thesaurus.txt, a small word list that ships
' beside the program (one group a line: a word, then its synonyms, separated by commas), offers
' them as menu items and in a dialog, and puts the chosen one in place of the word.
' Designer-only settings are plain properties.
Imports System.ComponentModel
Imports System.IO

Namespace Global.Keyoti.Thesaurus.Windows

    Public Interface IDialogFormProvider
        Function GetDialogForm() As ThesaurusDialog
    End Interface

    Public Class DefaultDialogFormProvider
        Implements IDialogFormProvider

        Public Function GetDialogForm() As ThesaurusDialog Implements IDialogFormProvider.GetDialogForm
            Return New ThesaurusDialog() With {.ThesaurusControl = New ThesaurusControl()}
        End Function
    End Class

    Public Class DefaultThesaurusControlProvider
    End Class

    Public Class Thesaurus
        Inherits Component

        Private _dialogForm As ThesaurusDialog
        Private _dialogFormProvider As IDialogFormProvider = New DefaultDialogFormProvider()

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property TextBoxBase As TextBoxBase
        Public Property TextBoxBases As TextBoxBase()
        Public Property ThesaurusControlProvider As DefaultThesaurusControlProvider
        Public Property ThirdPartyTextComponent As Object
        Public Property ThirdPartyTextComponents As Object()

        Public Property DialogFormProvider As IDialogFormProvider
            Get
                Return _dialogFormProvider
            End Get
            Set(value As IDialogFormProvider)
                _dialogFormProvider = value
                _dialogForm = Nothing
            End Set
        End Property

        ' The dialog the next ShowDialog opens; callers may set its position and font first.
        Public ReadOnly Property DialogForm As ThesaurusDialog
            Get
                If _dialogForm Is Nothing OrElse _dialogForm.IsDisposed Then
                    _dialogForm = If(_dialogFormProvider, New DefaultDialogFormProvider()).GetDialogForm()
                    If _dialogForm.ThesaurusControl Is Nothing Then _dialogForm.ThesaurusControl = New ThesaurusControl()
                End If
                Return _dialogForm
            End Get
        End Property

        ' Element 0 is the word around the caret ("" when there is none), element 1 its start.
        Public Function GetWord(caret As Integer, text As String) As Object()
            If caret < 0 OrElse caret > text.Length Then Throw New ArgumentOutOfRangeException("caret")
            Dim start As Integer = caret
            Do While start > 0 AndAlso IsWordChar(text(start - 1))
                start -= 1
            Loop
            Dim [end] As Integer = caret
            Do While [end] < text.Length AndAlso IsWordChar(text([end]))
                [end] += 1
            Loop
            Return New Object() {text.Substring(start, [end] - start), start}
        End Function

        ' One menu item a synonym of the word at the caret; Nothing when there are none.
        Public Function GetSuggestionToolStripItems() As ToolStripItem()
            If TextBoxBase Is Nothing Then Return Nothing
            Dim found() As Object = GetWord(TextBoxBase.SelectionStart, TextBoxBase.Text)
            Dim word As String = CStr(found(0))
            Dim start As Integer = CInt(found(1))
            Dim synonyms As List(Of String) = ThesaurusData.Synonyms(word)
            If synonyms.Count = 0 Then Return Nothing
            Dim box As TextBoxBase = TextBoxBase
            Return synonyms.Select(Function(s) CType(New ToolStripMenuItem(s, Nothing, Sub() ReplaceWord(box, start, word.Length, s)), ToolStripItem)).ToArray()
        End Function

        ' Opens the dialog on the selected text or the word at the caret; Replace puts the chosen
        ' synonym in its place.
        Public Sub ShowDialog()
            Dim dialog As ThesaurusDialog = DialogForm
            Dim box As TextBoxBase = TextBoxBase
            Dim word As String = String.Empty
            Dim start As Integer
            If box IsNot Nothing Then
                If box.SelectionLength > 0 Then
                    word = box.SelectedText
                    start = box.SelectionStart
                Else
                    Dim found() As Object = GetWord(box.SelectionStart, box.Text)
                    word = CStr(found(0))
                    start = CInt(found(1))
                End If
            End If
            dialog.ThesaurusControl.CanReplace = box IsNot Nothing
            dialog.ThesaurusControl.LookUp(word)
            Dim owner As Form = If(box Is Nothing, Nothing, box.FindForm())
            If dialog.ShowDialog(owner) = DialogResult.OK AndAlso box IsNot Nothing Then
                Dim replacement As String = dialog.ThesaurusControl.ReplacementWord
                If replacement <> String.Empty Then ReplaceWord(box, start, word.Length, replacement)
            End If
            dialog.Dispose()
            _dialogForm = Nothing
        End Sub

        Private Shared Sub ReplaceWord(box As TextBoxBase, start As Integer, length As Integer, replacement As String)
            box.Select(start, length)
            box.SelectedText = replacement
        End Sub

        Friend Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetter(c) OrElse c = "'"c OrElse c = "-"c
        End Function
    End Class

    Public Class ThesaurusDialog
        Inherits Form

        Private _thesaurusControl As ThesaurusControl

        Public Sub New()
            Text = "Thesaurus"
            ClientSize = New Size(420, 300)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
        End Sub

        ' The control that looks words up; it is docked in the dialog when it is not there yet.
        Public Property ThesaurusControl As ThesaurusControl
            Get
                Return _thesaurusControl
            End Get
            Set(value As ThesaurusControl)
                _thesaurusControl = value
                If value IsNot Nothing AndAlso Not Controls.Contains(value) Then
                    value.Dock = DockStyle.Fill
                    Controls.Add(value)
                End If
                If value IsNot Nothing Then
                    AcceptButton = value.ReplaceButton
                    CancelButton = value.CancelButton
                End If
            End Set
        End Property
    End Class

    ' Look-up box, synonyms list, replacement box, Replace and Cancel buttons.
    Public Class ThesaurusControl
        Inherits UserControl

        Private ReadOnly _wordBox As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly _lookUpButton As New Button With {.Text = "&Look Up", .AutoSize = True, .Dock = DockStyle.Right}
        Private ReadOnly _synonymsList As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
        Private ReadOnly _replacementBox As New TextBox With {.Dock = DockStyle.Fill}

        Public ReadOnly Property ReplaceButton As New Button With {.Text = "&Replace", .DialogResult = DialogResult.OK, .AutoSize = True}
        Public ReadOnly Property CancelButton As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .AutoSize = True}

        Public Sub New()
            Dim top As New Panel With {.Dock = DockStyle.Top, .Height = 28, .Padding = New Padding(6, 4, 6, 0)}
            top.Controls.Add(_wordBox)
            top.Controls.Add(_lookUpButton)
            top.Controls.Add(New Label With {.Text = "Look up:", .AutoSize = True, .Dock = DockStyle.Left, .Padding = New Padding(0, 4, 4, 0)})
            Dim replaceRow As New Panel With {.Dock = DockStyle.Bottom, .Height = 28, .Padding = New Padding(6, 4, 6, 0)}
            replaceRow.Controls.Add(_replacementBox)
            replaceRow.Controls.Add(New Label With {.Text = "Replace with:", .AutoSize = True, .Dock = DockStyle.Left, .Padding = New Padding(0, 4, 4, 0)})
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Padding = New Padding(6)}
            buttons.Controls.Add(CancelButton)
            buttons.Controls.Add(ReplaceButton)
            Dim middle As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(6)}
            middle.Controls.Add(_synonymsList)
            Controls.Add(middle)
            Controls.Add(replaceRow)
            Controls.Add(buttons)
            Controls.Add(top)
            AddHandler _lookUpButton.Click, Sub() LookUp(_wordBox.Text)
            AddHandler _synonymsList.SelectedIndexChanged, Sub() _replacementBox.Text = CStr(_synonymsList.SelectedItem)
            AddHandler _synonymsList.DoubleClick, Sub() If _synonymsList.SelectedItem IsNot Nothing Then LookUp(CStr(_synonymsList.SelectedItem))
        End Sub

        Public Property CanReplace As Boolean
            Get
                Return ReplaceButton.Enabled
            End Get
            Set(value As Boolean)
                ReplaceButton.Enabled = value
            End Set
        End Property

        Public ReadOnly Property ReplacementWord As String
            Get
                Return _replacementBox.Text.Trim()
            End Get
        End Property

        Public Sub LookUp(word As String)
            word = If(word, String.Empty).Trim()
            _wordBox.Text = word
            _synonymsList.Items.Clear()
            For Each synonym As String In ThesaurusData.Synonyms(word)
                _synonymsList.Items.Add(synonym)
            Next
            If _synonymsList.Items.Count > 0 Then
                _synonymsList.SelectedIndex = 0
            Else
                _replacementBox.Text = String.Empty
            End If
        End Sub
    End Class

    ' The groups of thesaurus.txt, read once from the program folder.
    Friend NotInheritable Class ThesaurusData
        Private Shared _groups As List(Of String())

        ' Every other word of the groups that hold the word, capitalised as the word is.
        Public Shared Function Synonyms(word As String) As List(Of String)
            Dim result As New List(Of String)
            If String.IsNullOrEmpty(word) Then Return result
            For Each group As String() In Groups()
                If Not group.Contains(word, StringComparer.OrdinalIgnoreCase) Then Continue For
                For Each other As String In group
                    If String.Equals(other, word, StringComparison.OrdinalIgnoreCase) Then Continue For
                    If Char.IsUpper(word(0)) Then other = Char.ToUpper(other(0)) & other.Substring(1)
                    If Not result.Contains(other) Then result.Add(other)
                Next
            Next
            Return result
        End Function

        Private Shared Function Groups() As List(Of String())
            If _groups Is Nothing Then
                _groups = New List(Of String())
                Dim filePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "thesaurus.txt")
                If File.Exists(filePath) Then
                    For Each line As String In File.ReadAllLines(filePath)
                        Dim words() As String = line.Split(","c).Select(Function(w) w.Trim()).Where(Function(w) w <> String.Empty).ToArray()
                        If words.Length > 1 Then _groups.Add(words)
                    Next
                End If
            End If
            Return _groups
        End Function
    End Class

End Namespace
