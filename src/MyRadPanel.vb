' Telerik panel themed as a plain RadPanel, with no element shadow, a transparent background and
' no visible border.
Imports Telerik.WinControls.UI
Public Class MyRadPanel
    Inherits RadPanel

    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(RadPanel).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    Public Sub New()
        MyBase.New()
        MyBase.RootElement.EnableElementShadow = False
        MyBase.BackColor = Color.Transparent
        ' FourBorders lets each side's width be set on its own, and all four are then zeroed.
        MyBase.PanelElement.PanelBorder.BoxStyle = Telerik.WinControls.BorderBoxStyle.FourBorders
        MyBase.PanelElement.PanelBorder.LeftWidth = 0.0F
        MyBase.PanelElement.PanelBorder.RightWidth = 0.0F
        MyBase.PanelElement.PanelBorder.TopWidth = 0.0F
        MyBase.PanelElement.PanelBorder.BottomWidth = 0.0F
    End Sub
End Class
