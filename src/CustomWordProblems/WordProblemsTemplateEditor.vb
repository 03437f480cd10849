' Declares the controls and per-form state of the word problem template editor window, which
' inherits Form: an edit context menu, a ribbon with file commands, three panels, OK and Cancel
' buttons, and three DotNetBar buttons. Dispose releases the designer's component container before
' handing off to the base form.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace CustomWordProblems

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class WordProblemsTemplateEditor
        Inherits System.Windows.Forms.Form

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Each control field is WithEvents, so Handles clauses on methods of this class attach to
        ''' whichever instance the field holds, and assigning a new control to the field moves those
        ''' handlers to it.
        ''' </summary>
        Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents RadRibbonBar1 As Telerik.WinControls.UI.RadRibbonBar
        Friend WithEvents RibbonTab1 As Telerik.WinControls.UI.RibbonTab
        Friend WithEvents RadRibbonBarGroup1 As Telerik.WinControls.UI.RadRibbonBarGroup
        Friend WithEvents RadButtonElementNew As MyRibbonButtonElement
        Friend WithEvents RadButtonElementOpen As MyRibbonButtonElement
        Friend WithEvents RadRibbonBarGroup2 As Telerik.WinControls.UI.RadRibbonBarGroup
        Friend WithEvents RadButtonElementSave As MyRibbonButtonElement
        Friend WithEvents RadButtonElementSaveAs As MyRibbonButtonElement
        Friend WithEvents RadRibbonBarGroup4 As Telerik.WinControls.UI.RadRibbonBarGroup
        Friend WithEvents RadButtonElementReloadDefault As MyRibbonButtonElement
        Friend WithEvents MyRadPanel1 As MyRadPanel
        Friend WithEvents MyRadPanel2 As MyRadPanel
        Friend WithEvents MyRadPanel3 As MyRadPanel
        Friend WithEvents RadButtonCancel As ZallaLor.MathResourceStudio7.MyRadButton
        Friend WithEvents RadButtonOK As ZallaLor.MathResourceStudio7.MyRadButton
        Friend WithEvents ButtonObject2 As DevComponents.DotNetBar.ButtonX
        Friend WithEvents ButtonAnswerObject2 As DevComponents.DotNetBar.ButtonX
        Friend WithEvents ButtonFormulaNum As DevComponents.DotNetBar.ButtonX

#Region "private fields"

        ''' <summary>
        ''' Starts at 0 for each new form, just as the Boolean flags below start False.
        ''' </summary>
        Private m_currentItemTop As Int32

        Private m_documentIsChanged As Boolean
        Private m_blockGridEvents As Boolean

#End Region

        Private _favorNonFractionalAnswers As Boolean

        Private _textBoxFont As System.Drawing.Font

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The container is disposed only on an explicit Dispose call; when disposing is False,
            ' as during finalization, the managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' Runs in both cases, so the base form always releases its own resources.
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
