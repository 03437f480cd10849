Namespace AdvancedOps

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatternsEditor
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckedListBoxPatterns = New System.Windows.Forms.CheckedListBox()
        Me.TextBoxPattern = New System.Windows.Forms.TextBox()
        Me.ButtonAdd = New System.Windows.Forms.Button()
        Me.ButtonRemove = New System.Windows.Forms.Button()
        Me.ButtonPreview = New System.Windows.Forms.Button()
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CheckedListBoxPatterns
        '
        Me.CheckedListBoxPatterns.Location = New System.Drawing.Point(12, 12)
        Me.CheckedListBoxPatterns.Name = "CheckedListBoxPatterns"
        Me.CheckedListBoxPatterns.Size = New System.Drawing.Size(330, 244)
        Me.CheckedListBoxPatterns.TabIndex = 0
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.Location = New System.Drawing.Point(12, 266)
        Me.TextBoxPattern.Name = "TextBoxPattern"
        Me.TextBoxPattern.Size = New System.Drawing.Size(330, 23)
        Me.TextBoxPattern.TabIndex = 1
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Location = New System.Drawing.Point(354, 264)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(100, 27)
        Me.ButtonAdd.TabIndex = 2
        Me.ButtonAdd.Text = "&Add"
        '
        'ButtonRemove
        '
        Me.ButtonRemove.Location = New System.Drawing.Point(354, 12)
        Me.ButtonRemove.Name = "ButtonRemove"
        Me.ButtonRemove.Size = New System.Drawing.Size(100, 27)
        Me.ButtonRemove.TabIndex = 3
        Me.ButtonRemove.Text = "&Remove"
        '
        'ButtonPreview
        '
        Me.ButtonPreview.Location = New System.Drawing.Point(354, 45)
        Me.ButtonPreview.Name = "ButtonPreview"
        Me.ButtonPreview.Size = New System.Drawing.Size(100, 27)
        Me.ButtonPreview.TabIndex = 4
        Me.ButtonPreview.Text = "&Preview"
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Location = New System.Drawing.Point(354, 95)
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(100, 27)
        Me.ButtonOpen.TabIndex = 5
        Me.ButtonOpen.Text = "&Open..."
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(354, 128)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(100, 27)
        Me.ButtonSave.TabIndex = 6
        Me.ButtonSave.Text = "&Save As..."
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(260, 305)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 7
        Me.ButtonOk.Text = "&OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(354, 305)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(100, 27)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "&Cancel"
        '
        'PatternsEditor
        '
        Me.AcceptButton = Me.ButtonOk
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(466, 344)
        Me.Controls.Add(Me.CheckedListBoxPatterns)
        Me.Controls.Add(Me.TextBoxPattern)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.ButtonRemove)
        Me.Controls.Add(Me.ButtonPreview)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PatternsEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Patterns"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckedListBoxPatterns As System.Windows.Forms.CheckedListBox
    Friend WithEvents TextBoxPattern As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents ButtonPreview As System.Windows.Forms.Button
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class

End Namespace
