' Stand-in for the DevComponents DotNetBar style types: the enumerations, ElementStyle, ItemStyle and ColorEx,
' the tooltip component (SuperTooltip), the toast notification, the renderer colour table (Rendering) and
' ComboItem (Editors). Written from the program's callers only.

Imports System.ComponentModel

Namespace Global.DevComponents.DotNetBar

    Public Enum eBorderSide
        None = 0
        Left = 1
        Right = 2
        Top = 4
        Bottom = 8
        All = 15
    End Enum
    Public Enum eBorderType
        None
        SingleLine
    End Enum
    Public Enum eButtonColor
        Blue
        BlueWithBackground
        Office2007WithBackground
        OrangeWithBackground
    End Enum
    Public Enum eColorSchemePart
        None
        BarBackground
        BarBackground2
        BarDockedBorder
        ItemPressedBorder
        ItemText
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum
    Public Enum eCornerType
        Square
        Rounded
    End Enum
    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Windows7
        StyleManagerControlled
        Metro
        OfficeMobile2014
        VisualStudio2012Light
    End Enum
    Public Enum eGrabHandleStyle
        None
        Caption
    End Enum
    Public Enum eImagePosition
        Left
        Right
        Top
        Far
    End Enum
    Public Enum eLayoutType
        Toolbar
        DockContainer
    End Enum
    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum
    Public Enum eShortcut
        None
        F1
        F2
        CtrlA
        CtrlC
        CtrlV
        CtrlX
        CtrlY
        CtrlZ
        Del
        Ins
    End Enum
    Public Enum eStyleBorderType
        None
        Solid
    End Enum
    Public Enum eSuperTabStyle
        Office2007
        Office2010BackstageBlue
    End Enum
    Public Enum eTabStripAlignment
        Top
        Left
        Right
        Bottom
    End Enum
    Public Enum eToastPosition
        MiddleCenter
    End Enum
    Public Enum eToastGlowColor
        None
        Orange
    End Enum
    Public Enum eTooltipColor
        Gray
        Lemon
        LightOrange
        System
        Yellow
    End Enum
    Public Enum eVerticalItemsAlignment
        Top
        Middle
        Bottom
    End Enum

    ''' <summary>A colour given directly or by a part of the colour scheme.</summary>
    Public Class ColorEx
        Public Property Color As Color = Color.Empty
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    ''' <summary>Style of a panel: PanelEx paints its background and border from it.</summary>
    Public Class ItemStyle
        Public ReadOnly Property BackColor1 As New ColorEx
        Public ReadOnly Property BackColor2 As New ColorEx
        Public ReadOnly Property BorderColor As New ColorEx
        Public ReadOnly Property ForeColor As New ColorEx
        Public Property Border As eBorderType
        Public Property BorderSide As eBorderSide = eBorderSide.All
        Public Property Alignment As StringAlignment
        Public Property GradientAngle As Integer
    End Class

    Public Class ElementStyle
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottomColorSchemePart As eColorSchemePart
        Public Property BorderLeftColorSchemePart As eColorSchemePart
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopWidth As Integer
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property MarginLeft As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingTop As Integer
    End Class

    Public Class SuperTooltipInfo
        Public Property HeaderText As String
        Public Property BodyText As String
        Public Property FooterText As String
        Public Property Color As eTooltipColor

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Both images are ignored in this stub, unlike DotNetBar's SuperTooltipInfo, which keeps
        ''' them and shows them beside the header and footer text.
        ''' </summary>
        Public Sub New(headerText As String, footerText As String, bodyText As String, headerImage As Image, footerImage As Image, color As eTooltipColor)
            Me.HeaderText = headerText
            Me.FooterText = footerText
            Me.BodyText = bodyText
            Me.Color = color
        End Sub

        ''' <summary>
        ''' The customSize, footerVisible and size arguments are dropped as well, so a tooltip built
        ''' here is always sized from its text, whereas DotNetBar uses them to fix the tooltip's
        ''' size and to hide or show its footer.
        ''' </summary>
        Public Sub New(headerText As String, footerText As String, bodyText As String, headerImage As Image, footerImage As Image, color As eTooltipColor, customSize As Boolean, footerVisible As Boolean, size As Size)
            Me.New(headerText, footerText, bodyText, headerImage, footerImage, color)
        End Sub
    End Class

    ''' <summary>Carries the tooltip's font; the tooltip is drawn with it.</summary>
    Public Class SuperTooltipControl
        Inherits Control
    End Class

    Public Class SuperTooltipEventArgs
        Inherits EventArgs
        Public Property Source As Object
    End Class

    ''' <summary>Shows a header and body tooltip over controls and bar items (a drawn WinForms ToolTip).</summary>
    Public Class SuperTooltip
        Inherits Component

        Private ReadOnly m_tip As New ToolTip With {.OwnerDraw = True}
        Private ReadOnly m_infos As New Dictionary(Of Control, SuperTooltipInfo)
        Private ReadOnly m_control As New SuperTooltipControl

        Public Event BeforeTooltipDisplay(sender As Object, e As SuperTooltipEventArgs)

        Public Property DefaultTooltipSettings As New SuperTooltipInfo
        ''' <summary>
        ''' CheckTooltipPosition, PositionBelowControl, DelayTooltipHideDuration,
        ''' HoverDelayMultiplier, ShowTooltipImmediately and TooltipDuration are only stored in this
        ''' stub and change nothing about when or where the tooltip appears, unlike DotNetBar, which
        ''' uses them for timing and placement.
        ''' </summary>
        Public Property CheckTooltipPosition As Boolean
        Public Property PositionBelowControl As Boolean
        Public Property DelayTooltipHideDuration As Integer
        Public Property MinimumTooltipSize As Size
        Public Property HoverDelayMultiplier As Integer
        Public Property LicenseKey As String
        Public Property ShowTooltipImmediately As Boolean
        Public Property TooltipDuration As Integer

        Public Property DefaultFont As Font
            Get
                Return m_control.Font
            End Get
            Set(value As Font)
                m_control.Font = value
            End Set
        End Property

        Public ReadOnly Property SuperTooltipControl As SuperTooltipControl
            Get
                Return m_control
            End Get
        End Property

        Public Sub New()
            AddHandler m_tip.Popup, AddressOf TipPopup
            AddHandler m_tip.Draw, AddressOf TipDraw
        End Sub

        Public Sub SetSuperTooltip(target As Object, info As SuperTooltipInfo)
            Dim item = TryCast(target, BaseItem)
            If item IsNot Nothing Then
                item.Tooltip = If(info Is Nothing, "", TooltipText(info))
                Return
            End If
            Dim c = TryCast(target, Control)
            If c Is Nothing Then Return
            If info Is Nothing Then
                m_infos.Remove(c)
                m_tip.SetToolTip(c, Nothing)
            Else
                m_infos(c) = info
                m_tip.SetToolTip(c, TooltipText(info))
            End If
        End Sub

        Private Shared Function TooltipText(info As SuperTooltipInfo) As String
            Return String.Join(vbCrLf, New String() {info.HeaderText, info.BodyText, info.FooterText}.Where(Function(s) Not String.IsNullOrEmpty(s)))
        End Function

        Private Sub TipPopup(sender As Object, e As PopupEventArgs)
            RaiseEvent BeforeTooltipDisplay(Me, New SuperTooltipEventArgs With {.Source = e.AssociatedControl})
            Dim text = m_tip.GetToolTip(e.AssociatedControl)
            Dim size = TextRenderer.MeasureText(text, m_control.Font, New Size(MinimumTooltipSize.Width * 2 + 200, 0), TextFormatFlags.WordBreak)
            e.ToolTipSize = New Size(Math.Max(size.Width, MinimumTooltipSize.Width) + 12, Math.Max(size.Height, MinimumTooltipSize.Height) + 10)
        End Sub

        Private Sub TipDraw(sender As Object, e As DrawToolTipEventArgs)
            e.Graphics.FillRectangle(SystemBrushes.Info, e.Bounds)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, New Rectangle(0, 0, e.Bounds.Width - 1, e.Bounds.Height - 1))
            Dim info As SuperTooltipInfo = Nothing
            Dim r = Rectangle.Inflate(e.Bounds, -6, -5)
            ' When a header is set, only the header and body are drawn here and the footer text is
            ' left out, unlike DotNetBar, which draws the footer under the body.
            If e.AssociatedControl IsNot Nothing AndAlso m_infos.TryGetValue(e.AssociatedControl, info) AndAlso Not String.IsNullOrEmpty(info.HeaderText) Then
                Using bold As New Font(m_control.Font, FontStyle.Bold)
                    TextRenderer.DrawText(e.Graphics, info.HeaderText, bold, r, SystemColors.InfoText, TextFormatFlags.WordBreak)
                    Dim h = TextRenderer.MeasureText(info.HeaderText, bold, r.Size, TextFormatFlags.WordBreak).Height
                    r = New Rectangle(r.X, r.Y + h, r.Width, r.Height - h)
                End Using
                TextRenderer.DrawText(e.Graphics, info.BodyText, m_control.Font, r, SystemColors.InfoText, TextFormatFlags.WordBreak)
            Else
                TextRenderer.DrawText(e.Graphics, e.ToolTipText, m_control.Font, r, SystemColors.InfoText, TextFormatFlags.WordBreak)
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A short message shown over a control for a given number of milliseconds.</summary>
    Public NotInheritable Class ToastNotification
        ''' <summary>
        ''' DefaultToastPosition and DefaultToastGlowColor are only stored; Show always centres a
        ''' plain bordered label in the parent, unlike DotNetBar, which places the toast and draws
        ''' its glow by these settings.
        ''' </summary>
        Public Shared Property DefaultToastPosition As eToastPosition
        Public Shared Property DefaultToastGlowColor As eToastGlowColor
        Public Shared Property ToastBackColor As Color = Color.LightYellow
        Public Shared Property ToastForeColor As Color = Color.Black
        Public Shared Property ToastFont As Font

        Public Shared Sub Show(parent As Control, message As String, timeoutInterval As Integer)
            Dim toast As New Label With {.Text = message, .AutoSize = True, .BackColor = ToastBackColor, .ForeColor = ToastForeColor,
                .BorderStyle = BorderStyle.FixedSingle, .Padding = New Padding(12)}
            If ToastFont IsNot Nothing Then toast.Font = ToastFont
            parent.Controls.Add(toast)
            toast.Location = New Point(Math.Max(0, (parent.ClientSize.Width - toast.Width) \ 2), Math.Max(0, (parent.ClientSize.Height - toast.Height) \ 2))
            toast.BringToFront()
            Dim timer As New Timer With {.Interval = Math.Max(1, timeoutInterval)}
            AddHandler timer.Tick, Sub()
                                       timer.Dispose()
                                       toast.Dispose()
                                   End Sub
            timer.Start()
        End Sub
    End Class

End Namespace

Namespace Global.DevComponents.DotNetBar.Rendering

    Public Class Office2007CheckBoxStateColorTable
        Public Property Text As Color = SystemColors.ControlText
    End Class

    Public Class Office2007CheckBoxColorTable
        Public ReadOnly Property [Default] As New Office2007CheckBoxStateColorTable
    End Class

    Public Class Office2007ColorTable
        Public ReadOnly Property CheckBoxItem As New Office2007CheckBoxColorTable
    End Class

    Public Class BaseRenderer
    End Class

    Public Class Office2007Renderer
        Inherits BaseRenderer
        Public ReadOnly Property ColorTable As New Office2007ColorTable
    End Class

    Public NotInheritable Class GlobalManager
        Public Shared Property Renderer As BaseRenderer = New Office2007Renderer
    End Class

End Namespace

Namespace Global.DevComponents.Editors

    ''' <summary>An item of a ComboBoxEx list; shows its Text.</summary>
    Public Class ComboItem
        Public Property Text As String = ""
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
