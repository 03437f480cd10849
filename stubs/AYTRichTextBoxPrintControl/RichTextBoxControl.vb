' Stand-in for the AYTRichTextBoxPrintControl library's RichTextBoxControl: a plain RichTextBox.
' The extras that only the designer sets are plain properties.

Namespace Global.ZallaLor.AYTRichTextBoxPrintControl

    Public Class RichTextBoxControl
        Inherits RichTextBox

        Public Property ContextMenuDefault As ContextMenu
        Public Property ShowCutCopyPasteContextMenu As Boolean
        Public Property ShowCutCopyPasteContextMenuStrip As Boolean
        Public Property UnderlineYOffset As Integer
        Public Property UseAccurateBaselineOffsetMethod As Boolean
        Public Property UseUndoCompatibleTextAccess As Boolean
    End Class

End Namespace
