Public Class FormSplash

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Keeps the system message box font's family and style but fixes the size at 9 points, so
        ' controls that inherit the form font follow the system typeface.
        Dim DefaultFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(DefaultFont.Name, 9.0!, DefaultFont.Style)

    End Sub

    Private Sub FSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Get correct font... try Segoe UI
        LabelApplicationName.Font = FontUtilities.GetSafeFont("Segoe UI", 22, FontStyle.Regular)
        LabelVersion.Font = FontUtilities.GetSafeFont("Segoe UI", 10.5, FontStyle.Regular)
        LabelCopyright.Font = FontUtilities.GetSafeFont("Segoe UI", 8.25, FontStyle.Regular)
        LabelCopyright.ForeColor = Color.Gray

        'Display edition
        Select Case True
            ' Select Case True runs only the first Case whose flag is True, so order decides ties:
            ' with both Professional and Site set, the label reads "Professional Edition".
            Case MyGlobalVariables.BasicFacts
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Facts Edition"
            Case MyGlobalVariables.Professional
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional Edition"
            Case MyGlobalVariables.Site
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional Edition: Site"
            Case MyGlobalVariables.Enterprise
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Professional Edition: Enterprise"
            Case MyGlobalVariables.Basic
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Edition"
            Case MyGlobalVariables.Starter
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Starter Edition"
            Case MyGlobalVariables.DebugBuild
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Debug"
            ' With no flag set, the text matches the BasicFacts case.
            Case Else
                Me.LabelApplicationName.Text = My.Application.Info.ProductName & vbCrLf & " Basic Facts Edition"
        End Select

        'Display version
        Me.LabelVersion.Text = String.Format(System.Globalization.CultureInfo.CurrentCulture, "Version {0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
    End Sub
End Class
