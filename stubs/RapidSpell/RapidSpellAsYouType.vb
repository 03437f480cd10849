' Stand-in for the Keyoti RapidSpell library's as-you-type checker, its dialog coupler and its
' DataGridView helpers (Keyoti.RapidSpell.Grid). These are plain: nothing is underlined as the
' user types and there are no as-you-type suggestions; the grid column's cells edit in an
' AYTTextEditingControl, which takes the program's context menu. Spell checking is done through
' RapidSpellDialog and RapidSpellChecker.
Imports System.ComponentModel

Namespace Global.Keyoti.RapidSpell

    Public Class RapidSpellAsYouType
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property CheckAsYouType As Boolean
        Public Property DictFilePath As String
        Public Property IncludeUserDictionaryInSuggestions As Boolean
        Public Property LanguageParser As LanguageType
        Public Property TextBoxBase As TextBoxBase
        Public Property UserDictionaryFile As String

        Public Sub ClearAllHighlights()
        End Sub

        Public Sub ForceCheckAll()
        End Sub

        Public Sub RemoveAllTextComponents()
            TextBoxBase = Nothing
        End Sub

        ' No suggestions: callers show their own "No suggestions" item for Nothing.
        Public Function GetSuggestionsToolStripItems() As ToolStripItem()
            Return Nothing
        End Function

        ' Settings the designer sets; this stand-in does not use them.
        Public Property AddMenuText As String
        Public Property AllowAnyCase As Boolean
        Public Property AllowMixedCase As Boolean
        Public Property AutoCorrectEnabled As Boolean
        Public Property CheckCompoundWords As Boolean
        Public Property CheckDisabledTextBoxes As Boolean
        Public Property CheckReadOnlyTextBoxes As Boolean
        Public Property ConsiderationRange As Integer
        Public Property ContextMenuStripEnabled As Boolean
        Public Property FindCapitalizedSuggestions As Boolean
        Public Property GUILanguage As LanguageType
        Public Property IgnoreAllMenuText As String
        Public Property IgnoreCapitalizedWords As Boolean
        Public Property IgnoreIncorrectSentenceCapitalization As Boolean
        Public Property IgnoreInEnglishLowerCaseI As Boolean
        Public Property IgnoreMenuText As String
        Public Property IgnoreURLsAndEmailAddresses As Boolean
        Public Property IgnoreWordsWithDigits As Boolean
        Public Property IgnoreXML As Boolean
        Public Property LookIntoHyphenatedText As Boolean
        Public Property OptionsEnabled As Boolean
        Public Property OptionsFileName As String
        Public Property OptionsStorageLocation As Options.UserOptions.StorageType
        Public Property RemoveDuplicateWordText As String
        Public Property SeparateHyphenWords As Boolean
        Public Property ShowAddMenuOption As Boolean
        Public Property ShowCutCopyPasteMenuOnTextBoxBase As Boolean
        Public Property ShowSuggestionsContextMenu As Boolean
        Public Property ShowSuggestionsWhenTextIsSelected As Boolean
        Public Property SuggestionsMethod As SuggestionsMethodType
        Public Property SuggestSplitWords As Boolean
        Public Property TextComponent As Object
        Public Property UnderlineColor As Color
        Public Property UnderlineStyle As UnderlineStyle
        Public Property UpdateAllTextBoxes As Boolean
        Public Property V2Parser As Boolean
        Public Property WarnDuplicates As Boolean
    End Class

    Public Class RapidSpellAYTDialogCoupler
        Inherits Component

        Public Property RapidSpellAsYouType As RapidSpellAsYouType
        Public Property RapidSpellDialog As RapidSpellDialog
    End Class

End Namespace

Namespace Global.Keyoti.RapidSpell.Grid

    Public Class DataGridView_AYT_Manager
        Inherits Component

        Public Property DataGridView As DataGridView
        Public Property ErrorGlyphSize As Integer
        Public Property RapidSpellAsYouType As RapidSpellAsYouType
        Public Property ShowErrorGlyph As Boolean
        Public Property ShowErrorUnderline As Boolean
    End Class

    Public Class AYTDataGridViewTextBoxColumn
        Inherits DataGridViewTextBoxColumn

        Public Sub New()
            CellTemplate = New AYTDataGridViewTextBoxCell()
        End Sub
    End Class

    Public Class AYTDataGridViewTextBoxCell
        Inherits DataGridViewTextBoxCell

        ' Mono's text box cell does not ask EditType: it edits in the control its editingControl
        ' field holds, making a plain one when the field is empty, and empties it after each edit.
        Public Sub New()
            UseAYTTextEditingControl()
        End Sub

        Public Overrides Sub DetachEditingControl()
            MyBase.DetachEditingControl()
            UseAYTTextEditingControl()
        End Sub

        Private Sub UseAYTTextEditingControl()
            GetType(DataGridViewTextBoxCell).GetField("editingControl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.SetValue(Me, New AYTTextEditingControl())
        End Sub

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(AYTTextEditingControl)
            End Get
        End Property
    End Class

    Public Class AYTTextEditingControl
        Inherits DataGridViewTextBoxEditingControl

        ' The menu the cell editor shows on a right click.
        Public Property ContextMenuStripDefault As ContextMenuStrip
            Get
                Return ContextMenuStrip
            End Get
            Set(value As ContextMenuStrip)
                ' Mono's text box shows its own menu before a ContextMenuStrip.
                ContextMenu = Nothing
                ContextMenuStrip = value
            End Set
        End Property
    End Class

End Namespace
