''' <summary>
''' Lets the user pick a color with a live preview on a sample label and a panel. The caller sets
''' MyColor before showing the dialog. Load copies it into the picker and the preview, and each
''' picker change repaints the preview. Closing writes the picker's color back only when
''' DialogResult is OK, so cancelling keeps the caller's color.
''' </summary>
Public Class FormColorDialog
    Public Property MyColor As Color = Color.Black
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim SystemFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message box font's face and style but fixes the size at 9 points.
        Me.Font = New Font(SystemFont.Name, 9.0!, SystemFont.Style)

        Dim font As Font = FontUtilities.GetSafeFont("Verdana", 14.0!, FontStyle.Regular)
        LabelSampleText.Font = font
    End Sub

    Private Sub FormColorDialog_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ColorPickerButton1.SelectedColor = MyColor
        ShowSample(MyColor)
        Me.ForeColor = FontUtilities.GetTextStyleColor()
    End Sub

    Private Sub FormColorDialog_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.MyColor = ColorPickerButton1.SelectedColor
        End If
    End Sub
    Private Sub ShowSample(ByVal color As Color)
        LabelSampleText.ForeColor = color
        PanelExBorderColor.Style.BackColor1.Color = color
        PanelExBorderColor.Style.BackColor2.Color = color
    End Sub

    Private Sub ColorPickerButton1_SelectedColorChanged(sender As Object, e As System.EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        ShowSample(ColorPickerButton1.SelectedColor)
    End Sub

End Class
