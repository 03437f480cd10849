' Telerik button that keeps the stock RadButton theme but paints its own fill and border from
' colors on FormWorkspace. The fill is white when enabled and the disabled color otherwise, and it
' is set both in the constructor and on each enabled change. Mouse enter drops the border and uses
' a lighter fill, mouse leave restores the white fill and one-pixel border, and mouse down
' recolors the border. The image, size and disabled-state properties are plain stored values.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Public Class MyRadButton
    Inherits RadButton

    Private _imageName As String = String.Empty
    Public Property ImageName() As String
        Get
            Return _imageName
        End Get
        Set(ByVal Value As String)
            _imageName = Value
        End Set
    End Property

    Private _imageSize As Integer = 16
    Public Property ImageSize() As Integer
        Get
            Return _imageSize
        End Get
        Set(ByVal Value As Integer)
            _imageSize = Value
        End Set
    End Property

    Public Overrides Property ThemeClassName As String
        Get
            ' Reports RadButton's type name so the theme engine styles this subclass as a plain
            ' RadButton; assignments are ignored.
            Return GetType(RadButton).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    Private _enabledImage As Image
    Public Property EnabledImage() As Image
        Get
            Return _enabledImage
        End Get
        Set(ByVal Value As Image)
            _enabledImage = Value
        End Set
    End Property

    Private _disabledImage As Image
    Public Property DisabledImage() As Image
        Get
            Return _disabledImage
        End Get
        Set(ByVal Value As Image)
            _disabledImage = Value
        End Set
    End Property
    Private _isDisabled As Boolean
    Public Property IsDisabled() As Boolean
        Get
            Return _isDisabled
        End Get
        Set(ByVal Value As Boolean)
            _isDisabled = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        If Me.Enabled = True Then
            MyBase.ButtonElement.ButtonFillElement.BackColor = Color.White
        Else
            MyBase.ButtonElement.ButtonFillElement.BackColor = FormWorkspace.MyThemeColorDisabled
        End If
        MyBase.ButtonElement.BorderElement.ForeColor = Color.GhostWhite
        MyBase.ButtonElement.BorderElement.Visibility = Telerik.WinControls.ElementVisibility.Visible
        MyBase.ButtonElement.BorderElement.Width = 1.0F
        ' This second assignment replaces the GhostWhite set above, so the border starts in the
        ' theme gray.
        MyBase.ButtonElement.BorderElement.ForeColor = FormWorkspace.MyThemeColorGray1
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        MyBase.ButtonElement.BorderElement.ForeColor = FormWorkspace.MyThemeColorHighlight1
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' Zero width hides the border while the pointer is over the button, and OnMouseLeave puts
        ' it back to 1.
        MyBase.ButtonElement.BorderElement.Width = 0.0F
        MyBase.ButtonElement.ButtonFillElement.BackColor = FormWorkspace.MetroBaseColorLightest
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        MyBase.ButtonElement.BorderElement.Width = 1.0F
        MyBase.ButtonElement.ButtonFillElement.BackColor = Color.White
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        If Me.Enabled = True Then
            MyBase.ButtonElement.ButtonFillElement.BackColor = Color.White
        Else
            MyBase.ButtonElement.ButtonFillElement.BackColor = FormWorkspace.MyThemeColorDisabled
        End If
    End Sub
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' Centers the image once the base control has been created.
        MyBase.ImageAlignment = ContentAlignment.MiddleCenter
    End Sub
End Class
