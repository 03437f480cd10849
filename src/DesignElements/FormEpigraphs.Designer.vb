Imports ZallaLor.MathResourceStudio7.DesignRibbon
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace DesignElements
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormEpigraphs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridViewSpellingManager1 As Keyoti.RapidSpell.Grid.DataGridView_AYT_Manager
    Friend WithEvents RapidSpellAsYouTypeGrid As Keyoti.RapidSpell.RapidSpellAsYouType
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Thesaurus1 As Keyoti.Thesaurus.Windows.Thesaurus
    Friend WithEvents RapidSpellDialog1 As Keyoti.RapidSpell.RapidSpellDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SuperTooltip1 As MySuperTooltip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RapidSpellDialogCoupler1 As Keyoti.RapidSpell.RapidSpellAYTDialogCoupler
    Friend WithEvents TextBoxSelection As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents DataGridView1 As MyDataGridView
    Friend WithEvents ColumnIndex As DevComponents.DotNetBar.Controls.DataGridViewLabelXColumn
    Friend WithEvents ColumnEpigraph As Keyoti.RapidSpell.Grid.AYTDataGridViewTextBoxColumn
    Friend WithEvents RadRibbonBar1 As Telerik.WinControls.UI.RadRibbonBar
    Friend WithEvents RibbonTab1 As Telerik.WinControls.UI.RibbonTab
    Friend WithEvents RadRibbonBarGroup1 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementOpen As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarButtonGroup1 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadButtonElementNew As MyRibbonButtonElement
    Friend WithEvents RadButtonElementSave As MyRibbonButtonElement
    Friend WithEvents RadButtonElementSaveAs As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup2 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadRibbonBarGroup4 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementRandomSelection As MyRibbonButtonElement
    Friend WithEvents RadButtonElementPaste As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarButtonGroup2 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadButtonElementCut As MyRibbonButtonElement
    Friend WithEvents RadButtonElementCopy As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup3 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadRibbonBarButtonGroup3 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadButtonElementInsertRow As MyRibbonButtonElement
    Friend WithEvents RadButtonElementDeleteRow As MyRibbonButtonElement
    Friend WithEvents RadButtonElementImport As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup5 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementSpelling As MyRibbonButtonElement
    Friend WithEvents RadButtonElementThesaurus As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup6 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadRibbonBarButtonGroup4 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadButtonElementUndo As MyRibbonButtonElement
    Friend WithEvents RadButtonElementRedo As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup7 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadButtonElementOptions As MyRibbonButtonElement
    Friend WithEvents RadRibbonBarGroup8 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadRibbonBarButtonGroup5 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadButtonElementPrint As MyRibbonButtonElement
    Friend WithEvents RadButtonElementPrintPreview As MyRibbonButtonElement
    Friend WithEvents MyRadPanel1 As MyRadPanel
    Friend WithEvents MyRadPanel2 As MyRadPanel
    Friend WithEvents MyRadPanel3 As MyRadPanel
    Friend WithEvents RadButtonCancel As MyRadButton
    Friend WithEvents RadButtonOK As MyRadButton
    Friend WithEvents RapidSpellAsYouTypeSelectionTextBox As Keyoti.RapidSpell.RapidSpellAsYouType
    Friend WithEvents RapidSpellAsYouTypeGridTextEntry As Keyoti.RapidSpell.RapidSpellAsYouType


    Private m_rowIsAdded As Boolean
    Private m_newRowIndex As Integer

    Private m_documentChanged As Boolean
    Private m_epigraphs As TCollection(Of Epigraph)

    Private WithEvents m_currentTextBox As TextBoxBase

End Class
End Namespace
