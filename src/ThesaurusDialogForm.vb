' Shows a thesaurus dialog that swaps in a custom thesaurus control, binds Escape to that
' control's cancel button on load, and opens the same help topic from the title-bar help button or
' F1.
Imports System.ComponentModel

Public Class ThesaurusDialogForm
    Inherits Keyoti.Thesaurus.Windows.ThesaurusDialog

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ThesaurusControl = CustomThesaurusControl1
    End Sub

#Region "Form Events"
    Private Sub ThesaurusDialogForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CancelButton = Me.ThesaurusControl.CancelButton
    End Sub

    Private Sub ThesaurusDialogForm_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        ' Cancelling skips the default pointer-style context help.
        e.Cancel = True
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & My.Forms.FormWorkspace.HelpFile, "Thesaurus.htm")
    End Sub

    Private Sub ThesaurusDialogForm_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & My.Forms.FormWorkspace.HelpFile, "Thesaurus.htm")
    End Sub
#End Region

End Class
