' Subclasses Telerik and DotNetBar controls to fix their look. The label and tile button report
' their base control's theme class so themes still style them, and set image alignment once
' created. The tile button draws a white fill with a one-pixel border and switches the fill to a
' workspace color on hover. The image editor plugs in an element that exposes bitmap replacement,
' and the tooltip applies fixed display settings and a cached font.
Imports System.Drawing
Imports System.Windows.Forms
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Primitives

Public Class MyRadLabel
    Inherits RadLabel

    ''' <summary>
    ''' Returning RadLabel's full name makes the theme engine style this subclass like a plain
    ''' RadLabel; assignments to the property are ignored.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadLabel).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Sub New()
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ' Set after base creation, so this alignment is in place once the control exists.
        ImageAlignment = ContentAlignment.MiddleRight

    End Sub

End Class

Public Class MyRadTileButton
    Inherits RadButton

    Public Property ImageName As String = String.Empty
    Public Property ImageSize As Integer = 16

    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadButton).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property EnabledImage() As Image
    Public Property DisabledImage() As Image

    Public Property IsDisabled As Boolean

    Public Sub New()

        'Set back color to white
        CType(Me.ButtonElement.ButtonFillElement, VisualElement).BackColor = Color.White

        'Set border
        CType(Me.ButtonElement.BorderElement, RadElement).Visibility = Telerik.WinControls.ElementVisibility.Visible
        Me.ButtonElement.BorderElement.Width = 1
        ' The border uses the same color as the hover fill set in OnMouseEnter.
        CType(Me.ButtonElement.BorderElement, VisualElement).ForeColor = FormWorkspace.MetroBaseColorLightest

    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)

        MyBase.OnMouseEnter(e)
        CType(Me.ButtonElement.ButtonFillElement, VisualElement).BackColor = FormWorkspace.MetroBaseColorLightest

    End Sub


    Protected Overrides Sub OnMouseLeave(e As EventArgs)

        MyBase.OnMouseLeave(e)
        ' Restores the white fill set in the constructor, undoing the hover color.
        CType(Me.ButtonElement.ButtonFillElement, VisualElement).BackColor = Color.White

    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)

    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ImageAlignment = ContentAlignment.MiddleCenter

    End Sub

End Class

Public Class MyShadowRadImageEditor
    Inherits RadImageEditor

    ''' <summary>
    ''' Supplies the custom element so the editor hosts one that exposes SetOriginalBitmap.
    ''' </summary>
    Protected Overrides Function CreateImageEditorElement() As RadImageEditorElement
        Return New MyShadowRadImageEditorElement()
    End Function

End Class

Public Class MyShadowRadImageEditorElement
    Inherits RadImageEditorElement

    ''' <summary>
    ''' Passes straight through to the inherited SetNewBitmap, forwarding disposeOldState unchanged.
    ''' </summary>
    Public Sub SetOriginalBitmap(ByVal value As Bitmap, ByVal disposeOldState As Boolean)
        SetNewBitmap(value, disposeOldState)
    End Sub

End Class

Public Class MySuperTooltip
    Inherits DevComponents.DotNetBar.SuperTooltip

    Public Sub New()
        DefaultTooltipSettings.Color = DevComponents.DotNetBar.eTooltipColor.LightOrange

        PositionBelowControl = False
        CheckTooltipPosition = False

        DelayTooltipHideDuration = 500
        Me.MinimumTooltipSize = New Size(250, 55)

    End Sub

    Private _tooltipFont As Drawing.Font

    Private Sub MySuperTooltip_BeforeTooltipDisplay(sender As Object, e As DevComponents.DotNetBar.SuperTooltipEventArgs) Handles MyBase.BeforeTooltipDisplay
        ' The font is built on the first display only and reused, keeping the message box font's
        ' name and style at 9.75 points.
        If _tooltipFont Is Nothing Then
            Using font = SystemFonts.MessageBoxFont
                _tooltipFont = New Drawing.Font(font.Name, 9.75F, font.Style)
            End Using
        End If
        CType(Me.SuperTooltipControl, Control).Font = _tooltipFont
    End Sub

End Class
