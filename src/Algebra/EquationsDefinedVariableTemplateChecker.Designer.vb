Namespace Algebra
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EquationsDefinedVariableTemplateChecker
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents RadLabel2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel1 As MyRadLabel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ButtonCheckTemplate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        RadLabel2 = New Telerik.WinControls.UI.RadLabel()
        RadLabel1 = New MyRadLabel()
        PictureBox1 = New PictureBox()
        ButtonCheckTemplate = New DevComponents.DotNetBar.ButtonX()
        ButtonOk = New DevComponents.DotNetBar.ButtonX()
        CType(RadLabel2, ComponentModel.ISupportInitialize).BeginInit()
        CType(RadLabel1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' RadLabel2
        ' 
        RadLabel2.AutoSize = False
        RadLabel2.Dock = DockStyle.Top
        RadLabel2.Location = New Point(8, 67)
        RadLabel2.Name = "RadLabel2"
        RadLabel2.Size = New Size(568, 34)
        RadLabel2.TabIndex = 8
        ' 
        ' RadLabel1
        ' 
        RadLabel1.AutoSize = False
        RadLabel1.Dock = DockStyle.Top
        RadLabel1.ImageAlignment = ContentAlignment.MiddleRight
        RadLabel1.Location = New Point(8, 4)
        RadLabel1.Name = "RadLabel1"
        RadLabel1.Padding = New Padding(10)
        RadLabel1.Size = New Size(568, 63)
        RadLabel1.TabIndex = 9
        RadLabel1.Text = "This is a sample of how your question will appear when the pattern elements are replaced with values based on the current exercise set options."
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackColor = Color.White
        PictureBox1.Dock = DockStyle.Top
        PictureBox1.Location = New Point(8, 101)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Padding = New Padding(8)
        PictureBox1.Size = New Size(568, 75)
        PictureBox1.TabIndex = 10
        PictureBox1.TabStop = False
        ' 
        ' ButtonCheckTemplate
        ' 
        ButtonCheckTemplate.AccessibleRole = AccessibleRole.PushButton
        ButtonCheckTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        ButtonCheckTemplate.Image = My.Resources.Resources.TickGreen16
        ButtonCheckTemplate.Location = New Point(347, 187)
        ButtonCheckTemplate.Name = "ButtonCheckTemplate"
        ButtonCheckTemplate.Size = New Size(109, 27)
        ButtonCheckTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        ButtonCheckTemplate.TabIndex = 11
        ButtonCheckTemplate.Text = "Check Again"
        ' 
        ' ButtonOk
        ' 
        ButtonOk.AccessibleRole = AccessibleRole.PushButton
        ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        ButtonOk.DialogResult = DialogResult.OK
        ButtonOk.Location = New Point(462, 187)
        ButtonOk.Name = "ButtonOk"
        ButtonOk.Size = New Size(109, 27)
        ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        ButtonOk.TabIndex = 12
        ButtonOk.Text = "&OK"
        ' 
        ' EquationsDefinedVariableTemplateChecker
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.White
        ClientSize = New Size(584, 226)
        Controls.Add(ButtonCheckTemplate)
        Controls.Add(ButtonOk)
        Controls.Add(PictureBox1)
        Controls.Add(RadLabel2)
        Controls.Add(RadLabel1)
        Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "EquationsDefinedVariableTemplateChecker"
        Padding = New Padding(8, 4, 8, 0)
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Preview"
        CType(RadLabel2, ComponentModel.ISupportInitialize).EndInit()
        CType(RadLabel1, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

End Class
End Namespace
