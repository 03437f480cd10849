<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProblemTemplateChecker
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
    Me.RadLabel1 = New Telerik.WinControls.UI.RadLabel()
    Me.MyRadPanel1 = New ZallaLor.MathResourceStudio7.MyRadPanel()
    Me.TextBoxCheck = New System.Windows.Forms.RichTextBox()
    CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.MyRadPanel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ButtonOk
    '
    Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
    Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
    Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.ButtonOk.Location = New System.Drawing.Point(459, 269)
    Me.ButtonOk.Name = "ButtonOk"
    Me.ButtonOk.Size = New System.Drawing.Size(109, 27)
    Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
    Me.ButtonOk.TabIndex = 2
    Me.ButtonOk.Text = "&OK"
    '
    'ButtonCheckTemplate
    '
    Me.ButtonCheckTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
    Me.ButtonCheckTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
    Me.ButtonCheckTemplate.Image = My.Resources.TickGreen16
    Me.ButtonCheckTemplate.Location = New System.Drawing.Point(344, 269)
    Me.ButtonCheckTemplate.Name = "ButtonCheckTemplate"
    Me.ButtonCheckTemplate.Size = New System.Drawing.Size(109, 27)
    Me.ButtonCheckTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
    Me.ButtonCheckTemplate.TabIndex = 4
    Me.ButtonCheckTemplate.Text = "Check Again"
    '
    'RadLabel1
    '
    Me.RadLabel1.AutoSize = False
    Me.RadLabel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.RadLabel1.Location = New System.Drawing.Point(4, 4)
    Me.RadLabel1.Name = "RadLabel1"
    Me.RadLabel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
    Me.RadLabel1.Size = New System.Drawing.Size(576, 78)
    Me.RadLabel1.TabIndex = 5
    Me.RadLabel1.Text = "This is a sample of how your problem will appear when the tags are replaced with d" &
    "ata selected from the current exercise set value ranges and options."
    Me.RadLabel1.TextAlignment = System.Drawing.ContentAlignment.TopLeft
    '
    'MyRadPanel1
    '
    Me.MyRadPanel1.BackColor = System.Drawing.Color.Transparent
    Me.MyRadPanel1.Controls.Add(Me.TextBoxCheck)
    Me.MyRadPanel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.MyRadPanel1.Location = New System.Drawing.Point(4, 82)
    Me.MyRadPanel1.Name = "MyRadPanel1"
    Me.MyRadPanel1.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
    Me.MyRadPanel1.RootElement.EnableElementShadow = False
    Me.MyRadPanel1.Size = New System.Drawing.Size(576, 180)
    Me.MyRadPanel1.TabIndex = 7
    '
    'TextBoxCheck
    '
    Me.TextBoxCheck.BackColor = System.Drawing.Color.White
    Me.TextBoxCheck.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.TextBoxCheck.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TextBoxCheck.Location = New System.Drawing.Point(12, 0)
    Me.TextBoxCheck.Name = "TextBoxCheck"
    Me.TextBoxCheck.Size = New System.Drawing.Size(552, 180)
    Me.TextBoxCheck.TabIndex = 6
    Me.TextBoxCheck.Text = ""
    '
    'ProblemTemplateChecker
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(584, 311)
    Me.Controls.Add(Me.MyRadPanel1)
    Me.Controls.Add(Me.ButtonCheckTemplate)
    Me.Controls.Add(Me.ButtonOk)
    Me.Controls.Add(Me.RadLabel1)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ProblemTemplateChecker"
    Me.Padding = New System.Windows.Forms.Padding(4, 4, 4, 0)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Preview"
    CType(Me.RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.MyRadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.MyRadPanel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
  Friend WithEvents ButtonCheckTemplate As DevComponents.DotNetBar.ButtonX
  Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
  Friend WithEvents TextBoxCheck As RichTextBox
  Friend WithEvents MyRadPanel1 As MyRadPanel
End Class
