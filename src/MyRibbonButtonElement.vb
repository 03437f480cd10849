' Ribbon button element that takes the ribbon button style classes yet is themed as a
' RadButtonElement, and tracks its own IsEnabled flag apart from the base Enabled. Setting
' IsEnabled swaps the text color and image, and OnClick drops clicks while the flag is False.
Imports Telerik.WinControls.UI
Public Class MyRibbonButtonElement
    Inherits RadButtonElement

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

    Public Sub New()
        MyBase.Class = "RibbonBarButtonElement"
        MyBase.ButtonFillElement.Class = "ButtonInRibbonFill"
        MyBase.BorderElement.Class = "ButtonInRibbonBorder"
    End Sub

    Private _isEnabled As Boolean = True
    Public Property IsEnabled() As Boolean
        Get
            Return _isEnabled
        End Get
        Set(ByVal Value As Boolean)
            _isEnabled = Value
            If Me.EnabledImage Is Nothing Then
                ' The first set saves a clone of the current image as the enabled image, so an
                ' Image must already be assigned.
                Me.EnabledImage = DirectCast(MyBase.Image.Clone(), Image)
            End If

            If _isEnabled Then
                Me.ForeColor = Color.FromArgb(64, 64, 64)
                If Me.EnabledImage IsNot Nothing Then
                    MyBase.Image = Me.EnabledImage
                End If
            Else
                Me.ForeColor = Color.FromArgb(160, 160, 160)
                If Me.DisabledImage IsNot Nothing Then
                    MyBase.Image = Me.DisabledImage
                Else
                    ' With no disabled image given, one is made by ImageUtilities.SetImageOpacity
                    ' at 0.3 from the enabled image and cached, so later disables reuse it.
                    Me.DisabledImage = ImageUtilities.SetImageOpacity(Me.EnabledImage, 0.3F)
                    MyBase.Image = DirectCast(Me.DisabledImage.Clone(), Image)
                End If
            End If
        End Set
    End Property

    Protected Overrides Sub OnClick(e As EventArgs)
        ' Base Enabled is left untouched, so the click is filtered here instead.
        If Me.IsEnabled Then
            MyBase.OnClick(e)
        End If
    End Sub

    Protected Overrides ReadOnly Property ThemeEffectiveType() As Type
        Get
            Return GetType(RadButtonElement)
        End Get
    End Property
End Class
