Imports DevComponents.DotNetBar
Namespace AdvancedOps
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProblemPatternChecker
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonCheckTemplate = New DevComponents.DotNetBar.ButtonX()
        Me.RadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.RadLabel1 = New ZallaLor.MathResourceStudio7.MyRadLabel()
        CType(Me.RadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(464, 171)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(109, 27)
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonOk.TabIndex = 2
        Me.ButtonOk.Text = "&OK"
        '
        'ButtonCheckTemplate
        '
        Me.ButtonCheckTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCheckTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCheckTemplate.Image = Global.ZallaLor.MathResourceStudio7.My.Resources.Resources.TickGreen16
        Me.ButtonCheckTemplate.Location = New System.Drawing.Point(349, 171)
        Me.ButtonCheckTemplate.Name = "ButtonCheckTemplate"
        Me.ButtonCheckTemplate.Size = New System.Drawing.Size(109, 27)
        Me.ButtonCheckTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCheckTemplate.TabIndex = 1
        Me.ButtonCheckTemplate.Text = "Check Again"
        '
        'RadPanel1
        '
        Me.RadPanel1.BackColor = System.Drawing.Color.Transparent
        Me.RadPanel1.Controls.Add(Me.PictureBox1)
        Me.RadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadPanel1.Location = New System.Drawing.Point(8, 78)
        Me.RadPanel1.Name = "RadPanel1"
        Me.RadPanel1.RootElement.EnableElementShadow = False
        Me.RadPanel1.Size = New System.Drawing.Size(568, 75)
        Me.RadPanel1.TabIndex = 7
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Padding = New System.Windows.Forms.Padding(8)
        Me.PictureBox1.Size = New System.Drawing.Size(568, 75)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'RadLabel1
        '
        Me.RadLabel1.AutoSize = False
        Me.RadLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadLabel1.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.RadLabel1.Location = New System.Drawing.Point(8, 4)
        Me.RadLabel1.Name = "RadLabel1"
        Me.RadLabel1.Padding = New System.Windows.Forms.Padding(10)
        Me.RadLabel1.Size = New System.Drawing.Size(568, 74)
        Me.RadLabel1.TabIndex = 0
        Me.RadLabel1.Text = "This is a sample of how your question will appear when the pattern elements are r" &
    "eplaced with values based on the current exercise set options."
        '
        'ProblemPatternChecker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(584, 211)
        Me.Controls.Add(Me.RadPanel1)
        Me.Controls.Add(Me.RadLabel1)
        Me.Controls.Add(Me.ButtonCheckTemplate)
        Me.Controls.Add(Me.ButtonOk)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProblemPatternChecker"
        Me.Padding = New System.Windows.Forms.Padding(8, 4, 8, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview"
        CType(Me.RadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCheckTemplate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents RadLabel1 As MyRadLabel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents RadPanel1 As MyRadPanel
End Class
End Namespace
