Namespace DesignElements
''' <summary>
''' The picture editor's options: default import size, default resolution and editor background.
''' </summary>
Public Class FormPictureEditorOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Default import size spins from 100 to 2000 pixels in steps of 50; raising Minimum to 100
    ''' lifts the control's starting Value from 0 to 100.
    ''' </summary>
    Friend WithEvents NumericUpDefaultSize As New NumericUpDown() With {.Minimum = 100, .Maximum = 2000, .Increment = 50, .Width = 80}
    Friend WithEvents ComboBoxResolution As New ComboBox() With {.Width = 100}
    Friend WithEvents CheckBoxApplyResToSaved As New CheckBox() With {.Text = "Apply the default resolution to saved images", .AutoSize = True}
    ''' <summary>
    ''' The five background choices share one FlowLayoutPanel in the constructor and are stacked top
    ''' to bottom in the order declared here.
    ''' </summary>
    Friend WithEvents RadRadioButtonLightGrey As New MyRadRadioButton() With {.Text = "Light grey", .AutoSize = True}
    Friend WithEvents RadRadioButtonDarkGrey As New MyRadRadioButton() With {.Text = "Dark grey", .AutoSize = True}
    Friend WithEvents RadRadioButtonGreen As New MyRadRadioButton() With {.Text = "Green", .AutoSize = True}
    Friend WithEvents RadRadioButtonBlue As New MyRadRadioButton() With {.Text = "Lavender", .AutoSize = True}
    Friend WithEvents RadRadioButtonRed As New MyRadRadioButton() With {.Text = "Rose", .AutoSize = True}

    Public Sub New()
        ' Takes the family and style of the system message-box font but fixes its size at 9
        ' points.
        Dim systemFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(systemFont.Name, 9, systemFont.Style)
        Me.Text = "Picture Editor Options"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        ' With AutoSize and GrowAndShrink, the dialog's size follows its layout rather than a
        ' fixed client size.
        Me.AutoSize = True
        Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.Padding = New Padding(12)

        ' Resolutions are plain text items, and none is selected until other code sets one.
        ComboBoxResolution.Items.AddRange(New Object() {"72 ppi", "96 ppi", "150 ppi", "220 ppi", "300 ppi"})

        Dim backgrounds As New GroupBox() With {.Text = "Editor background", .AutoSize = True, .Dock = DockStyle.Fill}
        Dim backgroundList As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Dock = DockStyle.Fill}
        backgroundList.Controls.AddRange(New Control() {RadRadioButtonLightGrey, RadRadioButtonDarkGrey, RadRadioButtonGreen, RadRadioButtonBlue, RadRadioButtonRed})
        backgrounds.Controls.Add(backgroundList)

        Dim buttonOk As New Button() With {.Text = "&OK", .DialogResult = DialogResult.OK}
        Dim buttonCancel As New Button() With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}
        ' RightToLeft flow puts the first control added, Cancel, at the right edge and OK to its
        ' left.
        Dim buttons As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Dock = DockStyle.Fill}
        buttons.Controls.AddRange(New Control() {buttonCancel, buttonOk})
        ' Enter presses OK and Escape presses Cancel; when the form is shown modally, each closes
        ' it with its own DialogResult.
        Me.AcceptButton = buttonOk
        Me.CancelButton = buttonCancel

        ' Two columns are filled in the order controls are added, so each label shares a row with
        ' its editor; the checkbox, background group and buttons each span both columns, which
        ' gives each a row of its own.
        Dim layout As New TableLayoutPanel() With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill}
        layout.Controls.Add(New Label() With {.Text = "Default import size (pixels)", .AutoSize = True, .Anchor = AnchorStyles.Left})
        layout.Controls.Add(NumericUpDefaultSize)
        layout.Controls.Add(New Label() With {.Text = "Default resolution", .AutoSize = True, .Anchor = AnchorStyles.Left})
        layout.Controls.Add(ComboBoxResolution)
        layout.Controls.Add(CheckBoxApplyResToSaved)
        layout.SetColumnSpan(CheckBoxApplyResToSaved, 2)
        layout.Controls.Add(backgrounds)
        layout.SetColumnSpan(backgrounds, 2)
        layout.Controls.Add(buttons)
        layout.SetColumnSpan(buttons, 2)
        Me.Controls.Add(layout)
    End Sub

End Class
End Namespace
