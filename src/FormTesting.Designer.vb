<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTesting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.CheckBoxExerciseSets = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDesignElements = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGenerateAll = New System.Windows.Forms.CheckBox()
        Me.TextBoxGenerateAll = New System.Windows.Forms.TextBox()
        Me.CheckBoxDocuments = New System.Windows.Forms.CheckBox()
        Me.TextBoxDocuments = New System.Windows.Forms.TextBox()
        Me.CheckBoxSections = New System.Windows.Forms.CheckBox()
        Me.TextBoxSections = New System.Windows.Forms.TextBox()
        Me.TextBoxDesignElements = New System.Windows.Forms.TextBox()
        Me.TextBoxExerciseSets = New System.Windows.Forms.TextBox()
        Me.ComboBoxSetDelay = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxShuffleAll = New System.Windows.Forms.TextBox()
        Me.CheckBoxShuffleAll = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAnswerBanks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxError = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNoAnswerBanks = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(403, 375)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonCancel.TabIndex = 11
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(309, 375)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(87, 27)
        Me.ButtonOk.TabIndex = 10
        Me.ButtonOk.Text = "&OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'CheckBoxExerciseSets
        '
        Me.CheckBoxExerciseSets.AutoSize = True
        Me.CheckBoxExerciseSets.Location = New System.Drawing.Point(27, 144)
        Me.CheckBoxExerciseSets.Name = "CheckBoxExerciseSets"
        Me.CheckBoxExerciseSets.Size = New System.Drawing.Size(134, 19)
        Me.CheckBoxExerciseSets.TabIndex = 6
        Me.CheckBoxExerciseSets.Text = "Add All Exercise Sets"
        Me.CheckBoxExerciseSets.UseVisualStyleBackColor = True
        '
        'CheckBoxDesignElements
        '
        Me.CheckBoxDesignElements.AutoSize = True
        Me.CheckBoxDesignElements.Location = New System.Drawing.Point(27, 106)
        Me.CheckBoxDesignElements.Name = "CheckBoxDesignElements"
        Me.CheckBoxDesignElements.Size = New System.Drawing.Size(155, 19)
        Me.CheckBoxDesignElements.TabIndex = 4
        Me.CheckBoxDesignElements.Text = "Add All Design Elements"
        Me.CheckBoxDesignElements.UseVisualStyleBackColor = True
        '
        'CheckBoxGenerateAll
        '
        Me.CheckBoxGenerateAll.AutoSize = True
        Me.CheckBoxGenerateAll.Location = New System.Drawing.Point(27, 252)
        Me.CheckBoxGenerateAll.Name = "CheckBoxGenerateAll"
        Me.CheckBoxGenerateAll.Size = New System.Drawing.Size(159, 19)
        Me.CheckBoxGenerateAll.TabIndex = 8
        Me.CheckBoxGenerateAll.Text = "Generate All Exercise Sets"
        Me.CheckBoxGenerateAll.UseVisualStyleBackColor = True
        '
        'TextBoxGenerateAll
        '
        Me.TextBoxGenerateAll.Location = New System.Drawing.Point(210, 249)
        Me.TextBoxGenerateAll.MaxLength = 3
        Me.TextBoxGenerateAll.Name = "TextBoxGenerateAll"
        Me.TextBoxGenerateAll.Size = New System.Drawing.Size(53, 23)
        Me.TextBoxGenerateAll.TabIndex = 9
        Me.TextBoxGenerateAll.Text = "1"
        Me.TextBoxGenerateAll.WordWrap = False
        '
        'CheckBoxDocuments
        '
        Me.CheckBoxDocuments.AutoSize = True
        Me.CheckBoxDocuments.Enabled = False
        Me.CheckBoxDocuments.Location = New System.Drawing.Point(27, 28)
        Me.CheckBoxDocuments.Name = "CheckBoxDocuments"
        Me.CheckBoxDocuments.Size = New System.Drawing.Size(112, 19)
        Me.CheckBoxDocuments.TabIndex = 0
        Me.CheckBoxDocuments.Text = "Add Documents"
        Me.CheckBoxDocuments.UseVisualStyleBackColor = True
        '
        'TextBoxDocuments
        '
        Me.TextBoxDocuments.Enabled = False
        Me.TextBoxDocuments.Location = New System.Drawing.Point(213, 24)
        Me.TextBoxDocuments.MaxLength = 3
        Me.TextBoxDocuments.Name = "TextBoxDocuments"
        Me.TextBoxDocuments.Size = New System.Drawing.Size(49, 23)
        Me.TextBoxDocuments.TabIndex = 1
        Me.TextBoxDocuments.Text = "1"
        Me.TextBoxDocuments.WordWrap = False
        '
        'CheckBoxSections
        '
        Me.CheckBoxSections.AutoSize = True
        Me.CheckBoxSections.Enabled = False
        Me.CheckBoxSections.Location = New System.Drawing.Point(27, 67)
        Me.CheckBoxSections.Name = "CheckBoxSections"
        Me.CheckBoxSections.Size = New System.Drawing.Size(95, 19)
        Me.CheckBoxSections.TabIndex = 2
        Me.CheckBoxSections.Text = "Add Sections"
        Me.CheckBoxSections.UseVisualStyleBackColor = True
        '
        'TextBoxSections
        '
        Me.TextBoxSections.Enabled = False
        Me.TextBoxSections.Location = New System.Drawing.Point(213, 63)
        Me.TextBoxSections.MaxLength = 3
        Me.TextBoxSections.Name = "TextBoxSections"
        Me.TextBoxSections.Size = New System.Drawing.Size(49, 23)
        Me.TextBoxSections.TabIndex = 3
        Me.TextBoxSections.Text = "1"
        Me.TextBoxSections.WordWrap = False
        '
        'TextBoxDesignElements
        '
        Me.TextBoxDesignElements.Location = New System.Drawing.Point(213, 103)
        Me.TextBoxDesignElements.MaxLength = 3
        Me.TextBoxDesignElements.Name = "TextBoxDesignElements"
        Me.TextBoxDesignElements.Size = New System.Drawing.Size(49, 23)
        Me.TextBoxDesignElements.TabIndex = 5
        Me.TextBoxDesignElements.Text = "1"
        Me.TextBoxDesignElements.WordWrap = False
        '
        'TextBoxExerciseSets
        '
        Me.TextBoxExerciseSets.Location = New System.Drawing.Point(213, 141)
        Me.TextBoxExerciseSets.MaxLength = 3
        Me.TextBoxExerciseSets.Name = "TextBoxExerciseSets"
        Me.TextBoxExerciseSets.Size = New System.Drawing.Size(49, 23)
        Me.TextBoxExerciseSets.TabIndex = 7
        Me.TextBoxExerciseSets.Text = "1"
        Me.TextBoxExerciseSets.WordWrap = False
        '
        'ComboBoxSetDelay
        '
        Me.ComboBoxSetDelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSetDelay.FormattingEnabled = True
        Me.ComboBoxSetDelay.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.ComboBoxSetDelay.Location = New System.Drawing.Point(390, 140)
        Me.ComboBoxSetDelay.MaxLength = 2
        Me.ComboBoxSetDelay.Name = "ComboBoxSetDelay"
        Me.ComboBoxSetDelay.Size = New System.Drawing.Size(87, 23)
        Me.ComboBoxSetDelay.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(289, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 15)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Seconds delay:"
        '
        'TextBoxShuffleAll
        '
        Me.TextBoxShuffleAll.Location = New System.Drawing.Point(210, 288)
        Me.TextBoxShuffleAll.MaxLength = 3
        Me.TextBoxShuffleAll.Name = "TextBoxShuffleAll"
        Me.TextBoxShuffleAll.Size = New System.Drawing.Size(53, 23)
        Me.TextBoxShuffleAll.TabIndex = 15
        Me.TextBoxShuffleAll.Text = "1"
        Me.TextBoxShuffleAll.WordWrap = False
        '
        'CheckBoxShuffleAll
        '
        Me.CheckBoxShuffleAll.AutoSize = True
        Me.CheckBoxShuffleAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBoxShuffleAll.Location = New System.Drawing.Point(27, 291)
        Me.CheckBoxShuffleAll.Name = "CheckBoxShuffleAll"
        Me.CheckBoxShuffleAll.Size = New System.Drawing.Size(149, 19)
        Me.CheckBoxShuffleAll.TabIndex = 14
        Me.CheckBoxShuffleAll.Text = "Shuffle All Exercise Sets"
        Me.CheckBoxShuffleAll.UseVisualStyleBackColor = True
        '
        'CheckBoxAnswerBanks
        '
        Me.CheckBoxAnswerBanks.AutoSize = True
        Me.CheckBoxAnswerBanks.Location = New System.Drawing.Point(27, 213)
        Me.CheckBoxAnswerBanks.Name = "CheckBoxAnswerBanks"
        Me.CheckBoxAnswerBanks.Size = New System.Drawing.Size(131, 19)
        Me.CheckBoxAnswerBanks.TabIndex = 16
        Me.CheckBoxAnswerBanks.Text = "Show Answer Banks"
        Me.CheckBoxAnswerBanks.UseVisualStyleBackColor = True
        '
        'CheckBoxError
        '
        Me.CheckBoxError.AutoSize = True
        Me.CheckBoxError.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBoxError.Location = New System.Drawing.Point(27, 329)
        Me.CheckBoxError.Name = "CheckBoxError"
        Me.CheckBoxError.Size = New System.Drawing.Size(101, 19)
        Me.CheckBoxError.TabIndex = 17
        Me.CheckBoxError.Text = "Generate Error"
        Me.CheckBoxError.UseVisualStyleBackColor = True
        '
        'CheckBoxNoAnswerBanks
        '
        Me.CheckBoxNoAnswerBanks.AutoSize = True
        Me.CheckBoxNoAnswerBanks.Location = New System.Drawing.Point(45, 175)
        Me.CheckBoxNoAnswerBanks.Name = "CheckBoxNoAnswerBanks"
        Me.CheckBoxNoAnswerBanks.Size = New System.Drawing.Size(193, 19)
        Me.CheckBoxNoAnswerBanks.TabIndex = 18
        Me.CheckBoxNoAnswerBanks.Text = "Only Sets With No Answer Bank"
        Me.CheckBoxNoAnswerBanks.UseVisualStyleBackColor = True
        '
        'FormTesting
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(502, 414)
        Me.Controls.Add(Me.CheckBoxNoAnswerBanks)
        Me.Controls.Add(Me.CheckBoxError)
        Me.Controls.Add(Me.CheckBoxAnswerBanks)
        Me.Controls.Add(Me.TextBoxShuffleAll)
        Me.Controls.Add(Me.CheckBoxShuffleAll)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBoxSetDelay)
        Me.Controls.Add(Me.TextBoxExerciseSets)
        Me.Controls.Add(Me.TextBoxDesignElements)
        Me.Controls.Add(Me.TextBoxSections)
        Me.Controls.Add(Me.CheckBoxSections)
        Me.Controls.Add(Me.TextBoxDocuments)
        Me.Controls.Add(Me.CheckBoxDocuments)
        Me.Controls.Add(Me.TextBoxGenerateAll)
        Me.Controls.Add(Me.CheckBoxGenerateAll)
        Me.Controls.Add(Me.CheckBoxDesignElements)
        Me.Controls.Add(Me.CheckBoxExerciseSets)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTesting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Tests"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonCancel As Windows.Forms.Button
    Friend WithEvents ButtonOk As Windows.Forms.Button
    Friend WithEvents CheckBoxExerciseSets As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDesignElements As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGenerateAll As Windows.Forms.CheckBox
    Friend WithEvents TextBoxGenerateAll As Windows.Forms.TextBox
    Friend WithEvents CheckBoxDocuments As Windows.Forms.CheckBox
    Friend WithEvents TextBoxDocuments As Windows.Forms.TextBox
    Friend WithEvents CheckBoxSections As Windows.Forms.CheckBox
    Friend WithEvents TextBoxSections As Windows.Forms.TextBox
    Friend WithEvents TextBoxDesignElements As Windows.Forms.TextBox
    Friend WithEvents TextBoxExerciseSets As Windows.Forms.TextBox
    Friend WithEvents ComboBoxSetDelay As Windows.Forms.ComboBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents TextBoxShuffleAll As Windows.Forms.TextBox
    Friend WithEvents CheckBoxShuffleAll As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAnswerBanks As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxError As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNoAnswerBanks As System.Windows.Forms.CheckBox
End Class
