Imports Telerik.WinControls

Public Class FormGlobalMisc


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim DialogFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box typeface and style, fixing the size at 9 points.
        Me.Font = New Font(DialogFont.Name, 9, DialogFont.Style)

        ' Headings get 12 points.
        Me.MyRadLabelAnswerBanks.Font = New Font(DialogFont.Name, 12, DialogFont.Style)
        Me.MyRadLabelTitles.Font = New Font(DialogFont.Name, 12, DialogFont.Style)

    End Sub

    Private Sub FormGlobalMisc_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
