' Restyles an Office 2007 screen tip at 9.75 points in the given font's family, with gray text, a
' bold caption, padding and a solid white background.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Module RadExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Sub PrepareRadScreenTip(myScreenTip As RadOffice2007ScreenTipElement, myFont As Font)
        myScreenTip.Font = New Font(myFont.FontFamily, 9.75!, myFont.Style)
        Dim minWidth As Integer
        Dim desiredStringHeight As Integer
        Dim testStringLength As Integer = myScreenTip.MainTextLabel.Text.Length
        ' Text under 200 characters gets a 250 wide label and longer text 350; the label's fixed
        ' height is the text's wrapped height at that width, so a 150-character tip is measured at
        ' width 250.
        If testStringLength < 200 Then
            minWidth = 250
        Else
            minWidth = 350
        End If
        desiredStringHeight = StringUtilities.GetStringHeight(myScreenTip.MainTextLabel.Text, myScreenTip.Font, minWidth)
        myScreenTip.MainTextLabel.AutoSize = False
        myScreenTip.MainTextLabel.AutoSizeMode = RadAutoSizeMode.FitToAvailableSize
        myScreenTip.MainTextLabel.Size = New System.Drawing.Size(minWidth, desiredStringHeight)
        myScreenTip.MainTextLabel.TextWrap = True
        myScreenTip.MainTextLabel.ForeColor = Color.FromArgb(70, 70, 70)
        myScreenTip.CaptionLabel.ForeColor = Color.FromArgb(70, 70, 70)
        myScreenTip.MainTextLabel.Font = New Font(myFont.FontFamily, 9.75!, myFont.Style)
        myScreenTip.CaptionLabel.Font = New Font(myFont.FontFamily, 9.75!, System.Drawing.FontStyle.Bold)
        myScreenTip.Padding = New Padding(6, 2, 6, 8)
        myScreenTip.ScreenTipFill.GradientStyle = Telerik.WinControls.GradientStyles.Solid
        myScreenTip.BackColor = Color.White

    End Sub

End Module
