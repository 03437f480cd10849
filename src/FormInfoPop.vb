''' <summary>
''' Uses the system message-box font instead of the designer's Segoe UI 9 pt.
''' </summary>
Public Class FormInfoPop


    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, f.Size, f.Style)

    End Sub

    Private Sub FormInfoPop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
