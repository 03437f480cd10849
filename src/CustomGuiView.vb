' Hosts the spell-check dialog as a Windows Forms form that fulfils the IDialogView contract, so
' the checking engine drives it through property setters and receives user actions through the
' handler passed to RegisterEvents. Most members forward directly to a child control or to the
' Form base class. The real logic sits in the query pane. SetQuery loads the sentence with the
' suspect word highlighted and records how many characters come before and after it; the selection
' and key handlers then confine editing to that word, and GetQueryCorrection reads back what the
' word has become. SetQuery must run before the other two, because they depend on the offsets it
' stores.
Imports System.ComponentModel
Imports Keyoti.RapidSpell.DialogViews

Public Class CustomGuiView
    Implements IDialogView

    ''' <summary>
    ''' Number of characters of fixed context before the editable word, so it is also the index
    ''' where the word starts.
    ''' </summary>
    Private editableStart As Integer

    ''' <summary>
    ''' Number of fixed context characters after the editable word, counted from the end of the
    ''' text. Counting from the end keeps this value correct while typing changes the word's length.
    ''' </summary>
    Private editableEndFromEnd As Integer

    Public Sub New()
        InitializeComponent()

        ' Keeps the system message-box font family and style but forces a 9-point size, whatever
        ' the system size is.
        Dim messageFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(messageFont.Name, 9, messageFont.Style)

    End Sub

    ''' <summary>
    ''' Gives the form fixed dialog behaviour on load, with no resizing and no minimize, maximize or
    ''' caption help box.
    ''' </summary>
    Private Sub CustomGuiView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = False
        Me.MinimizeBox = False
        Me.MaximizeBox = False
    End Sub

    Public Property QueryTextBoxMultiline As Boolean Implements IDialogView.QueryTextBoxMultiline
        Get
            Return queryWordPane.Multiline
        End Get

        Set(ByVal value As Boolean)
            queryWordPane.Multiline = value
        End Set
    End Property

    ''' <summary>
    ''' Marshals the delegate to the form's UI thread only once a window handle exists. Before the
    ''' handle is created, or after it is destroyed, the call is silently skipped rather than
    ''' raising an exception.
    ''' </summary>
    Public Sub UIThreadInvoke(d As [Delegate]) Implements IDialogView.UIThreadInvoke
        If [IsHandleCreated] Then
            Me.Invoke(d)
        End If
    End Sub

    Public Sub UIThreadInvoke(d As [Delegate], parameters() As Object) Implements IDialogView.UIThreadInvoke
        If [IsHandleCreated] Then
            Me.Invoke(d, parameters)
        End If
    End Sub

    ''' <summary>
    ''' The Shadows members from here on map the interface onto the Form behaviour they hide, so
    ''' callers holding either an IDialogView or the form get the same result.
    ''' </summary>
    Public Shadows Property Location As Point Implements IDialogView.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As Point)
            MyBase.Location = value
        End Set
    End Property

    Public Shadows Sub Close() Implements IDialogView.Close
        MyBase.Close()
    End Sub

    Public Overloads Sub Dispose() Implements IDialogView.Dispose
        MyBase.Dispose()
    End Sub

    Public Shadows ReadOnly Property IsDisposed As Boolean Implements IDialogView.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    Public Shadows Sub Show() Implements IDialogView.Show
        MyBase.Show()
    End Sub

    Public Shadows Property Visible As Boolean Implements IDialogView.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' If owner is not an IWin32Window, TryCast yields Nothing and the dialog opens without an
    ''' explicit owner.
    ''' </summary>
    Public Shadows Function ShowDialog(owner As Object) As DialogResult Implements IDialogView.ShowDialog
        Return MyBase.ShowDialog(TryCast(owner, IWin32Window))
    End Function

    Public Shadows Function ShowDialog() As DialogResult Implements IDialogView.ShowDialog
        Return MyBase.ShowDialog()
    End Function

    Public Shadows Function Focus() As Boolean Implements IDialogView.Focus
        Return MyBase.Focus()
    End Function

    Public Function ShowMessageBox(message As String, title As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult Implements IDialogView.ShowMessageBox
        Return System.Windows.Forms.DialogResult.None
    End Function

    Public Property UndoButtonEnabled As Boolean Implements IDialogView.UndoButtonEnabled
        Get
            Return undoButton.Enabled
        End Get

        Set(ByVal value As Boolean)
            undoButton.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Null parts are rejected up front, so the length arithmetic below and in the handlers never
    ''' sees Nothing.
    ''' </summary>
    Friend Sub SetQuery(beforeSentence As String, word As String, afterSentence As String) Implements IDialogView.SetQuery
        If beforeSentence Is Nothing Then
            Throw New ArgumentNullException("beforeSentence")
        End If
        If word Is Nothing Then
            Throw New ArgumentNullException("word")
        End If

        If afterSentence Is Nothing Then
            Throw New ArgumentNullException("afterSentence")
        End If

        ' The offsets are stored before the text is replaced, so any SelectionChanged raised by
        ' the replacement is already clamped against the new sentence. Example: before "The ",
        ' word "quikc", after " fox." gives start 4 and end offset 5 in a 14-character text.
        Me.editableStart = beforeSentence.Length
        Me.editableEndFromEnd = afterSentence.Length

        ' The pane always holds the whole sentence, so the user sees the word in context.
        queryWordPane.Text = String.Concat(beforeSentence, word, afterSentence)

        ' Colours and emboldens only the word's own characters, here positions 4 to 8 of the
        ' example.
        queryWordPane.Select(Me.editableStart, word.Length)
        queryWordPane.SelectionColor = Me.HighlightFontColor
        queryWordPane.SelectionFont = New Font(queryWordPane.SelectionFont, Me.HighlightFontStyle)

        ' Collapses the selection to a caret at the start of the word and scrolls it into view.
        ' The resulting SelectionChanged makes the highlight formatting apply to newly typed text.
        queryWordPane.Select(Me.editableStart, 0)
        queryWordPane.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Returns the text left between the two fixed context parts, whatever its new length.
    ''' </summary>
    Public Function GetQueryCorrection() As String
        ' Length is total length minus both context lengths. Example: if the word is edited to
        ' "quick!", the text is 15 long and the result is Substring(4, 15 - 5 - 4 = 6) = "quick!".
        Return queryWordPane.Text.Substring(Me.editableStart, queryWordPane.TextLength - Me.editableEndFromEnd - Me.editableStart)
    End Function

    ''' <summary>
    ''' Formatting applied to the editable word by SetQuery and to every selection or caret inside
    ''' it.
    ''' </summary>
    Public Property HighlightFontColor As Color = Color.Red
    Public Property HighlightFontStyle As FontStyle = FontStyle.Bold

    ''' <summary>
    ''' Keeps the caret and any selection inside the editable word, so clicks, arrow keys or
    ''' drag-selection cannot reach the surrounding context.
    ''' </summary>
    Private Sub queryWordPane_SelectionChanged(sender As Object, e As EventArgs) Handles queryWordPane.SelectionChanged
        ' A caret in the leading context is pushed to the word's start. In the example, a click at
        ' index 2 moves to index 4.
        If queryWordPane.SelectionStart < Me.editableStart Then
            queryWordPane.SelectionStart = Me.editableStart
        End If

        ' A caret in the trailing context is pulled back to just after the word. In the
        ' 14-character example, a caret at 12 leaves 2 characters after it, fewer than 5, so it
        ' moves to 9.
        If queryWordPane.TextLength - queryWordPane.SelectionStart < Me.editableEndFromEnd Then
            queryWordPane.SelectionStart = queryWordPane.TextLength - Me.editableEndFromEnd
        End If

        ' A selection whose end runs into the trailing context is shortened to end at the word's
        ' end. Example: start 6 and length 7 ends at 13, so the length becomes 14 - 5 - 6 = 3.
        If queryWordPane.TextLength - (queryWordPane.SelectionStart + queryWordPane.SelectionLength) < Me.editableEndFromEnd Then
            queryWordPane.SelectionLength = queryWordPane.TextLength - Me.editableEndFromEnd - queryWordPane.SelectionStart
        End If

        ' With an empty selection this sets the formatting for text typed at the caret, so
        ' replacement characters carry the highlight too.
        queryWordPane.SelectionColor = Me.HighlightFontColor
        queryWordPane.SelectionFont = New Font(queryWordPane.SelectionFont, Me.HighlightFontStyle)
    End Sub

    ''' <summary>
    ''' Together with the selection clamping, stops keystrokes from deleting the context on either
    ''' side of the word.
    ''' </summary>
    Private Sub queryWordPane_KeyDown(sender As Object, e As KeyEventArgs) Handles queryWordPane.KeyDown
        ' Backspace is blocked only at the word's start with nothing selected. With a selection,
        ' it deletes just the selected characters, which the clamping keeps inside the word.
        If e.KeyCode = Keys.Back AndAlso queryWordPane.SelectionStart = Me.editableStart AndAlso queryWordPane.SelectionLength = 0 Then
            e.SuppressKeyPress = True
        End If
        ' Delete is blocked when the caret is at the word's end, where it would remove the first
        ' trailing context character.
        If e.KeyCode = Keys.Delete AndAlso queryWordPane.TextLength - queryWordPane.SelectionStart = Me.editableEndFromEnd Then
            e.SuppressKeyPress = True
        End If
        ' Enter is swallowed so no line break is inserted into the sentence.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Public Property NotInDictionaryLabelText As String Implements IDialogView.NotInDictionaryLabelText
        Get
            Return notInDictionaryLabel.Text
        End Get

        Set(ByVal value As String)
            notInDictionaryLabel.Text = value
        End Set
    End Property

    Public Sub SuggestionsListDeselect() Implements IDialogView.SuggestionsListDeselect
        suggestionsList.SelectedIndex = -1
    End Sub

    Public Property SuggestionsListEnabled As Boolean Implements IDialogView.SuggestionsListEnabled
        Get
            Return suggestionsList.Enabled
        End Get

        Set(ByVal value As Boolean)
            suggestionsList.Enabled = value
        End Set
    End Property

    Public Property SuggestionsLabelEnabled As Boolean Implements IDialogView.SuggestionsLabelEnabled
        Get
            Return suggestionsLabel.Enabled
        End Get

        Set(ByVal value As Boolean)
            suggestionsLabel.Enabled = value
        End Set
    End Property

    Public Property IgnoreButtonText As String Implements IDialogView.IgnoreButtonText
        Get
            Return ignoreButton.Text
        End Get

        Set(ByVal value As String)
            ignoreButton.Text = value
        End Set
    End Property

    Public Property IgnoreAllButtonText As String Implements IDialogView.IgnoreAllButtonText
        Get
            Return ignoreAllButton.Text
        End Get

        Set(ByVal value As String)
            ignoreAllButton.Text = value
        End Set
    End Property

    Public Property AddButtonText As String Implements IDialogView.AddButtonText
        Get
            Return addButton.Text
        End Get

        Set(ByVal value As String)
            addButton.Text = value
        End Set
    End Property

    Public Property ChangeButtonText As String Implements IDialogView.ChangeButtonText
        Get
            Return changeButton.Text
        End Get

        Set(ByVal value As String)
            changeButton.Text = value
        End Set
    End Property

    Public Property ChangeAllButtonText As String Implements IDialogView.ChangeAllButtonText
        Get
            Return changeAllButton.Text
        End Get

        Set(ByVal value As String)
            changeAllButton.Text = value
        End Set
    End Property

    Public Property CancelButtonText As String Implements IDialogView.CancelButtonText
        Get
            Return cancelCheckButton.Text
        End Get

        Set(ByVal value As String)
            cancelCheckButton.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The suggestion-finder members return fixed values (an empty string or False) and ignore
    ''' assignments, because this form has no such check box.
    ''' </summary>
    Public Property SuggestionFinderCheckBoxText As String Implements IDialogView.SuggestionFinderCheckBoxText
        Get
            Return String.Empty
        End Get

        Set(ByVal value As String)
            'Not supported by custom gui'
        End Set
    End Property

    Public Property IgnoreAllButtonEnabled As Boolean Implements IDialogView.IgnoreAllButtonEnabled
        Get
            Return ignoreAllButton.Enabled
        End Get

        Set(ByVal value As Boolean)
            ignoreAllButton.Enabled = value
        End Set
    End Property

    Public Property ChangeAllButtonEnabled As Boolean Implements IDialogView.ChangeAllButtonEnabled
        Get
            Return changeAllButton.Enabled
        End Get

        Set(ByVal value As Boolean)
            changeAllButton.Enabled = value
        End Set
    End Property

    Public Property AddButtonEnabled As Boolean Implements IDialogView.AddButtonEnabled
        Get
            Return addButton.Enabled
        End Get

        Set(ByVal value As Boolean)
            addButton.Enabled = value
        End Set
    End Property

    Public Property IgnoreButtonEnabled As Boolean Implements IDialogView.IgnoreButtonEnabled
        Get
            Return ignoreButton.Enabled
        End Get

        Set(ByVal value As Boolean)
            ignoreButton.Enabled = value
        End Set
    End Property

    Public Property ChangeButtonEnabled As Boolean Implements IDialogView.ChangeButtonEnabled
        Get
            Return changeButton.Enabled
        End Get

        Set(ByVal value As Boolean)
            changeButton.Enabled = value
        End Set
    End Property

    Public Property SuggestionFinderCheckBoxEnabled As Boolean Implements IDialogView.SuggestionFinderCheckBoxEnabled
        Get
            Return False
        End Get

        Set(ByVal value As Boolean)
            'Not supported by custom gui'
        End Set
    End Property

    Public Property AddButtonVisible As Boolean Implements IDialogView.AddButtonVisible
        Get
            Return addButton.Visible
        End Get

        Set(ByVal value As Boolean)
            addButton.Visible = value
        End Set
    End Property

    Public Sub IgnoreButtonSelect() Implements IDialogView.IgnoreButtonSelect
        ignoreButton.Select()
    End Sub

    Public Sub SuggestionsListClear() Implements IDialogView.SuggestionsListClear
        ' Clears the current selection, the same as SuggestionsListDeselect.
        suggestionsList.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Gives Nothing when no item is selected or when the selected item is not a String.
    ''' </summary>
    Public ReadOnly Property SuggestionsListSelectedItem As String Implements IDialogView.SuggestionsListSelectedItem
        Get
            Return TryCast(suggestionsList.SelectedItem, String)
        End Get
    End Property

    ''' <summary>
    ''' Binds through DataSource, so the list shows whatever collection the engine supplies. Reading
    ''' the property returns that same object.
    ''' </summary>
    Public Property SuggestionsListItems As Object Implements IDialogView.SuggestionsListItems
        Get
            Return suggestionsList.DataSource
        End Get

        Set(ByVal value As Object)
            suggestionsList.DataSource = value
        End Set
    End Property

    Public Property SuggestionsLabelText As String Implements IDialogView.SuggestionsLabelText
        Get
            Return suggestionsLabel.Text
        End Get

        Set(ByVal value As String)
            suggestionsLabel.Text = value
        End Set
    End Property

    Public Property SuggestionFinderCheckBoxChecked As Boolean Implements IDialogView.SuggestionFinderCheckBoxChecked
        Get
            'not supported by custom gui'
            Return False
        End Get
        Set(ByVal value As Boolean)
            'not supported by custom gui'
        End Set
    End Property

    ''' <summary>
    ''' Maps the dialog title onto the form's caption text.
    ''' </summary>
    Public Property Title As String Implements IDialogView.Title
        Get
            Return Me.Text
        End Get

        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property ShowOptionsButton As Boolean Implements IDialogView.ShowOptionsButton
        Get
            Return optionsButton.Visible
        End Get
        Set(ByVal value As Boolean)
            optionsButton.Visible = value
        End Set
    End Property

    Public Property ShowUndoButton As Boolean Implements IDialogView.ShowUndoButton
        Get
            Return undoButton.Visible
        End Get
        Set(ByVal value As Boolean)
            undoButton.Visible = value
        End Set
    End Property

    Public Property OptionsButtonText As String Implements IDialogView.OptionsButtonText
        Get
            Return optionsButton.Text
        End Get
        Set(ByVal value As String)
            optionsButton.Text = value
        End Set
    End Property

    Public Property UndoButtonText As String Implements IDialogView.UndoButtonText
        Get
            Return undoButton.Text
        End Get
        Set(value As String)
            undoButton.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Connects each control event to the matching handler method, including the form's Load and
    ''' Closing events. Calling this twice with the same handler attaches each handler twice.
    ''' </summary>
    Public Sub RegisterEvents(handler As IDialogViewEventHandler) Implements IDialogView.RegisterEvents
        AddHandler queryWordPane.Enter, New EventHandler(AddressOf handler.DialogView_QueryTextBoxEnter)
        AddHandler Me.Load, New EventHandler(AddressOf handler.DialogView_Load)
        AddHandler ignoreButton.Click, New EventHandler(AddressOf handler.DialogView_IgnoreButtonClick)
        AddHandler ignoreAllButton.Click, New EventHandler(AddressOf handler.DialogView_IgnoreAllButtonClick)
        AddHandler addButton.Click, New EventHandler(AddressOf handler.DialogView_AddButtonClick)
        AddHandler changeButton.Click, New EventHandler(AddressOf handler.DialogView_ChangeButtonClick)
        AddHandler changeAllButton.Click, New EventHandler(AddressOf handler.DialogView_ChangeAllButtonClick)
        AddHandler cancelCheckButton.Click, New EventHandler(AddressOf handler.DialogView_CancelButtonClick)
        AddHandler queryWordPane.TextChanged, New EventHandler(AddressOf handler.DialogView_QueryTextBoxTextChanged)
        AddHandler suggestionsList.DoubleClick, New EventHandler(AddressOf handler.DialogView_SuggestionsListDoubleClick)
        AddHandler Me.Closing, New CancelEventHandler(AddressOf handler.DialogView_Closing)
        AddHandler optionsButton.Click, New EventHandler(AddressOf handler.DialogView_OptionsButtonClick)
        AddHandler undoButton.Click, New EventHandler(AddressOf handler.DialogView_UndoButtonClick)


    End Sub

    ''' <summary>
    ''' Mirrors RegisterEvents event for event. RemoveHandler with a freshly built delegate still
    ''' detaches, because delegates to the same method on the same target compare equal.
    ''' </summary>
    Public Sub UnregisterEvents(handler As IDialogViewEventHandler) Implements IDialogView.UnregisterEvents
        RemoveHandler queryWordPane.Enter, New EventHandler(AddressOf handler.DialogView_QueryTextBoxEnter)
        RemoveHandler Me.Load, New EventHandler(AddressOf handler.DialogView_Load)
        RemoveHandler ignoreButton.Click, New EventHandler(AddressOf handler.DialogView_IgnoreButtonClick)
        RemoveHandler ignoreAllButton.Click, New EventHandler(AddressOf handler.DialogView_IgnoreAllButtonClick)
        RemoveHandler addButton.Click, New EventHandler(AddressOf handler.DialogView_AddButtonClick)
        RemoveHandler changeButton.Click, New EventHandler(AddressOf handler.DialogView_ChangeButtonClick)
        RemoveHandler changeAllButton.Click, New EventHandler(AddressOf handler.DialogView_ChangeAllButtonClick)
        RemoveHandler cancelCheckButton.Click, New EventHandler(AddressOf handler.DialogView_CancelButtonClick)
        RemoveHandler queryWordPane.TextChanged, New EventHandler(AddressOf handler.DialogView_QueryTextBoxTextChanged)
        RemoveHandler suggestionsList.DoubleClick, New EventHandler(AddressOf handler.DialogView_SuggestionsListDoubleClick)
        RemoveHandler Me.Closing, New CancelEventHandler(AddressOf handler.DialogView_Closing)
        RemoveHandler optionsButton.Click, New EventHandler(AddressOf handler.DialogView_OptionsButtonClick)
        RemoveHandler undoButton.Click, New EventHandler(AddressOf handler.DialogView_UndoButtonClick)

    End Sub

    ''' <summary>
    ''' Cancelling the event stops the default context-help cursor, and the spell-checker help topic
    ''' opens instead.
    ''' </summary>
    Private Sub CustomGuiView_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        e.Cancel = True

        Help.ShowHelp(Me, Application.StartupPath & My.Forms.FormWorkspace.HelpFile, "SpellChecker.htm")
    End Sub

    ''' <summary>
    ''' Opens the same help topic when help is requested, for example with F1.
    ''' </summary>
    Private Sub CustomGuiView_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, Application.StartupPath & My.Forms.FormWorkspace.HelpFile, "SpellChecker.htm")
    End Sub

End Class
