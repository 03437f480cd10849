' Stand-in for the element model of Telerik.WinControls (RadElement, RadItem, primitives, layouts,
' screen tips, shortcuts, enums and event args), written from the program's callers.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace Global.Telerik.WinControls
    ''' <summary>
    ''' Elements keep their state in fields and pass it to a WinForms control only once one is set
    ''' as host. Attach copies visibility, enabled state, text and fore colour, while
    ''' AskScreenTipOnHover only sets the host on the first mouse entry and then refreshes the
    ''' shared ToolTip. Subclasses override OnAppearanceChanged to carry border width, fill colour
    ''' or button image onto that control.
    ''' </summary>
    Public Enum ElementVisibility
        Visible
        Hidden
        Collapsed
    End Enum
    Public Enum BorderBoxStyle
        SingleBorder
        FourBorders
        OuterInnerBorders
    End Enum
    Public Enum GradientStyles
        Solid
        Linear
    End Enum
    Public Enum RadAutoSizeMode
        [Auto]
        FitToAvailableSize
        WrapAroundChildren
    End Enum
    Public Enum RadDropDownStyle
        DropDown
        DropDownList
    End Enum
    Public Enum ColorPickerActiveMode
        Basic
        System
        Web
        Professional
    End Enum

    ''' <summary>A node of a control's element tree; GetChildAt makes plain children on demand.</summary>
    Public Class RadElement
        Private ReadOnly _children As New List(Of RadElement)
        Private _visibility As ElementVisibility = ElementVisibility.Visible
        Private _text As String = String.Empty
        Private _screenTip As RadElement
        Private _enabled As Boolean = True
        Friend HostControl As Control
        Friend Shared ReadOnly TipProvider As New ToolTip()

        Public ReadOnly Property Children As List(Of RadElement)
            Get
                Return _children
            End Get
        End Property
        ''' <summary>
        ''' In Telerik an index past the last child throws, but this stub adds plain RadElement
        ''' children until the index exists, so GetChildAt(3) on an empty element leaves four
        ''' children.
        ''' </summary>
        Public Function GetChildAt(index As Integer) As RadElement
            While _children.Count <= index
                _children.Add(New RadElement())
            End While
            Return _children(index)
        End Function
        Public Property Visibility As ElementVisibility
            Get
                Return _visibility
            End Get
            Set(value As ElementVisibility)
                _visibility = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Property ScreenTip As RadElement
            Get
                Return _screenTip
            End Get
            Set(value As RadElement)
                _screenTip = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Property Name As String
        Public Property Tag As Object
        Public Property [Class] As String
        Public Property Padding As Padding
        Public Property Margin As Padding
        Public Property SmoothingMode As SmoothingMode
        Public Property UseCompatibleTextRendering As Boolean
        Private _foreColor As Color
        Private _backColor As Color
        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Property Font As Font
        Public Property Size As Size
        Public Property MaxSize As Size
        Public Property MinSize As Size
        Public Property AutoSize As Boolean = True
        Public Property AutoSizeMode As RadAutoSizeMode
        Public ReadOnly Property RadObjectType As Type
            Get
                Return Me.GetType()
            End Get
        End Property
        Protected Overridable ReadOnly Property ThemeEffectiveType As Type
            Get
                Return Me.GetType()
            End Get
        End Property
        Friend SyncHost As Boolean
        ''' <summary>Asks the owner (via raise) for this element's screen tip each time the mouse enters its control.</summary>
        Friend Sub AskScreenTipOnHover(host As Control, raise As Action(Of ScreenTipNeededEventArgs))
            AddHandler host.MouseEnter, Sub()
                                            Dim e As New ScreenTipNeededEventArgs(Me)
                                            raise(e)
                                            ' The delay goes to the one ToolTip shared by all
                                            ' elements, so from then on it holds for every tip,
                                            ' not only for this element's, as Delay does in
                                            ' Telerik.
                                            If e.Delay > 0 Then TipProvider.InitialDelay = e.Delay
                                            If HostControl Is Nothing Then HostControl = host
                                            OnAppearanceChanged()
                                        End Sub
        End Sub
        ''' <summary>Shows this element through a control (ribbon button, status label).</summary>
        Friend Sub Attach(host As Control)
            HostControl = host
            SyncHost = True
            OnAppearanceChanged()
        End Sub
        ''' <summary>Brings the control that shows this element up to date.</summary>
        Friend Overridable Sub OnAppearanceChanged()
            ' On a plain element, BackColor, Font, Padding, Margin and Size are stored but never
            ' reach the host in this stub, whereas in Telerik each of them changes how the element
            ' is drawn.
            If HostControl Is Nothing Then Return
            If SyncHost Then
                ' Hidden and Collapsed both hide the host control here; in Telerik a Hidden
                ' element keeps its layout space and only a Collapsed one gives it up.
                HostControl.Visible = _visibility = ElementVisibility.Visible
                HostControl.Enabled = _enabled
                HostControl.Text = _text
                If Not _foreColor.IsEmpty Then HostControl.ForeColor = _foreColor
            End If
            Dim tip = TryCast(_screenTip, UI.RadOffice2007ScreenTipElement)
            If tip IsNot Nothing Then TipProvider.SetToolTip(HostControl, tip.CaptionLabel.Text & vbCrLf & Wrap(tip.MainTextLabel.Text))
        End Sub
        ''' <summary>Breaks a tip's text into lines of about sixty characters.</summary>
        Private Shared Function Wrap(text As String) As String
            Dim result As New System.Text.StringBuilder()
            For Each paragraph In If(text, String.Empty).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                Dim line = 0
                For Each word In paragraph.Split(" "c)
                    If line > 0 AndAlso line + word.Length > 60 Then
                        result.Append(vbCrLf)
                        line = 0
                    ElseIf line > 0 Then
                        result.Append(" ")
                        line += 1
                    End If
                    result.Append(word)
                    line += word.Length
                Next
                result.Append(vbCrLf)
            Next
            Return result.ToString().TrimEnd()
        End Function
    End Class

    Public Class VisualElement
        Inherits RadElement
    End Class

    Public Class RootRadElement
        Inherits RadElement
        Public Property EnableElementShadow As Boolean
    End Class

    ''' <summary>An element the user can click; its shortcuts click it from the keyboard.</summary>
    Public Class RadItem
        Inherits VisualElement
        Public Event Click As EventHandler
        Private ReadOnly _shortcuts As New List(Of RadShortcut)
        Public ReadOnly Property Shortcuts As List(Of RadShortcut)
            Get
                Return _shortcuts
            End Get
        End Property
        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub
        Public Sub PerformClick()
            If Enabled Then OnClick(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A RadItem's collection (ribbon tabs, groups, buttons).</summary>
    Public Class RadItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RadItem)
        Public Event Changed As EventHandler
        Public Sub AddRange(ParamArray items As RadItem())
            For Each it In items
                Add(it)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As RadItem)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class RadShortcut
        Public ReadOnly Property Modifiers As Keys
        Public ReadOnly Property KeyMappings As Keys()
        Public Sub New(modifiers As Keys, ParamArray keys As Keys())
            Me.Modifiers = modifiers
            Me.KeyMappings = keys
        End Sub
        Public Function IsMatch(keyData As Keys) As Boolean
            ' Only the first key mapping is compared, so a shortcut made of a key sequence matches
            ' on its first key alone, while Telerik waits for the whole sequence.
            Return KeyMappings.Length > 0 AndAlso keyData = (Modifiers Or KeyMappings(0))
        End Function
    End Class

    Public Class ScreenTipNeededEventArgs
        Inherits EventArgs
        Public Sub New(item As RadElement)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As RadElement
        Public Property Delay As Integer
    End Class
    Public Delegate Sub ScreenTipNeededEventHandler(sender As Object, e As ScreenTipNeededEventArgs)

    Public Class ToolTipTextNeededEventArgs
        Inherits EventArgs
        Public Property ToolTipText As String
    End Class
    Public Delegate Sub ToolTipTextNeededEventHandler(sender As Object, e As ToolTipTextNeededEventArgs)

    Public Class RadPropertyChangingEventArgs
        Inherits CancelEventArgs
    End Class
    Public Delegate Sub RadPropertyChangingEventHandler(sender As Object, args As RadPropertyChangingEventArgs)
End Namespace

Namespace Global.Telerik.WinControls.Enumerations
    Public Enum ToggleState
        Off
        [On]
        Indeterminate
    End Enum
End Namespace

Namespace Global.Telerik.WinControls.Primitives
    Public Class BorderPrimitive
        Inherits VisualElement
        Public Property BoxStyle As BorderBoxStyle
        Private _width As Single = 1
        Public Property Width As Single
            Get
                Return _width
            End Get
            Set(value As Single)
                _width = value
                OnAppearanceChanged()
            End Set
        End Property
        Public Property LeftWidth As Single = 1
        Public Property RightWidth As Single = 1
        Public Property TopWidth As Single = 1
        Public Property BottomWidth As Single = 1
        ''' <summary>On a flat button the border shows its colour and width.</summary>
        Friend Overrides Sub OnAppearanceChanged()
            Dim b = TryCast(HostControl, ButtonBase)
            If b Is Nothing Then Return
            ' BoxStyle and the per-side widths are ignored, and only Width sets the flat border;
            ' Telerik's FourBorders style draws each side with its own width.
            b.FlatAppearance.BorderSize = If(Visibility = ElementVisibility.Visible, CInt(_width), 0)
            If Not ForeColor.IsEmpty Then b.FlatAppearance.BorderColor = ForeColor
        End Sub
    End Class
    Public Class FillPrimitive
        Inherits VisualElement
        Public Property GradientStyle As GradientStyles
        Friend Overrides Sub OnAppearanceChanged()
            If HostControl IsNot Nothing AndAlso Not BackColor.IsEmpty Then HostControl.BackColor = BackColor
        End Sub
    End Class
End Namespace

Namespace Global.Telerik.WinControls.Layouts
    Public Class ElementWithCaptionLayoutPanel
        Inherits RadElement
        Public Property ShowCaption As Boolean = True
    End Class
End Namespace

Namespace Global.Telerik.WinControls.UI
    Public Class LightVisualElement
        Inherits RadItem
        Public Property DrawBorder As Boolean
        Public Property BorderBoxStyle As BorderBoxStyle
        Public Property BorderLeftWidth As Single
        Public Property BorderRightWidth As Single
        Public Property BorderTopWidth As Single
        Public Property BorderBottomWidth As Single
        Public Property BorderRightColor As Color
        Public Property BorderBottomColor As Color
        Public Property BorderTopColor As Color
        Public Property BorderTopShadowColor As Color
        Public Property AutoEllipsis As Boolean
        Public Property TextRenderingHint As TextRenderingHint
        Public Property DisabledTextRenderingHint As TextRenderingHint
    End Class

    Public Class RadLabelElement
        Inherits LightVisualElement
        Public Property TextWrap As Boolean
    End Class

    ''' <summary>A two-part tip (bold caption over wrapped text); it shows as a plain tool tip.</summary>
    Public Class RadOffice2007ScreenTipElement
        Inherits RadElement
        Public ReadOnly Property CaptionLabel As New RadLabelElement()
        Public ReadOnly Property MainTextLabel As New RadLabelElement()
        Public ReadOnly Property ScreenTipFill As New Primitives.FillPrimitive()
    End Class

    Public Class RadButtonElement
        Inherits RadItem
        Private _image As Image
        Public ReadOnly Property BorderElement As New Primitives.BorderPrimitive()
        Public ReadOnly Property ButtonFillElement As New Primitives.FillPrimitive()
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                OnAppearanceChanged()
            End Set
        End Property
        ''' <summary>
        ''' The alignments and TextImageRelation stay on the element and are not applied to the host
        ''' button, unlike Telerik, which lays the button out by them.
        ''' </summary>
        Public Property ImageAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property TextAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property TextImageRelation As TextImageRelation = TextImageRelation.ImageAboveText
        Public Property ShowBorder As Boolean = True
        Public Property CanFocus As Boolean
        Friend Overrides Sub OnAppearanceChanged()
            MyBase.OnAppearanceChanged()
            If SyncHost AndAlso TypeOf HostControl Is ButtonBase Then DirectCast(HostControl, ButtonBase).Image = _image
        End Sub
    End Class
    Public Class RadDropDownButtonElement
        Inherits RadButtonElement
    End Class
    Public Class RadApplicationMenuButtonElement
        Inherits RadDropDownButtonElement
    End Class
    Public Class RadToggleButtonElement
        Inherits RadButtonElement
    End Class
    Public Class RadMenuItem
        Inherits RadButtonElement
        Public Event RadPropertyChanging As RadPropertyChangingEventHandler
    End Class
    Public Class RadMenuButtonItem
        Inherits RadButtonElement
    End Class
    Public Class RadMenuHeaderItem
        Inherits RadItem
    End Class

    Public Class RadPageViewItem
        Inherits LightVisualElement
        Public Property UseMnemonic As Boolean
    End Class
    Public Class RadPageViewLabelElement
        Inherits LightVisualElement
    End Class

    Public Class RadPanelElement
        Inherits RadElement
        Public ReadOnly Property PanelBorder As New Primitives.BorderPrimitive()
        Public Sub New()
            Children.Add(New Primitives.FillPrimitive())
            Children.Add(PanelBorder)
        End Sub
    End Class

    Public Class RadTextBoxItem
        Inherits RadItem
        Public Sub New(box As HostedTextBoxBase)
            TextBoxControl = box
        End Sub
        Public ReadOnly Property TextBoxControl As HostedTextBoxBase
        Public ReadOnly Property TextLength As Integer
            Get
                Return TextBoxControl.TextLength
            End Get
        End Property
        Public Sub [Select](start As Integer, length As Integer)
            TextBoxControl.Select(start, length)
        End Sub
    End Class
    Public Class HostedTextBoxBase
        Inherits TextBox
    End Class

    Public Class StateChangedEventArgs
        Inherits EventArgs
        Public Sub New(state As Enumerations.ToggleState)
            ToggleState = state
        End Sub
        Public ReadOnly Property ToggleState As Enumerations.ToggleState
    End Class
    Public Delegate Sub StateChangedEventHandler(sender As Object, args As StateChangedEventArgs)

    Public Class RadPopupClosedEventArgs
        Inherits EventArgs
    End Class
    Public Delegate Sub RadPopupClosedEventHandler(sender As Object, args As RadPopupClosedEventArgs)
    Public Class RadPopupClosingEventArgs
        Inherits CancelEventArgs
    End Class
End Namespace
