Public Class FormAbout
    '======================================================================================
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim f As Font = SystemFonts.MessageBoxFont
        ' Keeps the message-box font family and style but fixes the size at 9 points.
        Me.Font = New Font(f.Name, 9.0F, f.Style)
    End Sub

    '======================================================================================
    Private Sub FSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These label fonts are set in Load, replacing the font the labels would otherwise take
        ' from the form.
        LabelApplicationName.Font = FontUtilities.GetSafeFont("Segoe UI", 22.0F, FontStyle.Regular)
        LabelVersion.Font = FontUtilities.GetSafeFont("Segoe UI", 10.5F, FontStyle.Regular)
        LabelCopyright.Font = FontUtilities.GetSafeFont("Segoe UI", 8.25F, FontStyle.Regular)
        LabelCopyright.ForeColor = Color.Gray


        ' Select Case True takes the first edition flag that is True, so if several are set the
        ' earlier case wins; with none set it falls back to Basic Facts.
        Select Case True
            Case MyGlobalVariables.BasicFacts
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Facts Edition"
            Case MyGlobalVariables.Professional
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional Edition"
            Case MyGlobalVariables.Site
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional Edition: Site"
            Case MyGlobalVariables.Enterprise
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional Edition: Enterprise"
            Case MyGlobalVariables.Basic
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Edition"
            Case MyGlobalVariables.Starter
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Starter Edition"
            Case Else
                LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Facts Edition"
        End Select
        LabelVersion.Text = String.Format(Globalization.CultureInfo.CurrentCulture, "Version {0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        LabelCopyright.Text = My.Application.Info.Copyright
    End Sub

    '======================================================================================
    Private Sub GenerateGUID()
    End Sub
End Class
