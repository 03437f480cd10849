' Stand-in for the ribbon of Telerik.WinControls.UI (RadRibbonBar, RibbonTab, RadRibbonBarGroup,
' RadRibbonBarButtonGroup and the ribbon's inner elements): tabs of captioned groups of buttons
' whose clicks and keyboard shortcuts reach the buttons' Click handlers.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.Primitives

Namespace Global.Telerik.WinControls.UI
    ''' <summary>Takes no focus, as the ribbon's items take none, so a grid cell being edited stays so.</summary>
    Friend Class RibbonButton
        Inherits Button
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    ''' <summary>
    ''' IsSelected is a plain property in this stub and is read only when the tab pages are built,
    ''' so setting it later does not switch the shown tab, as it does on a Telerik ribbon.
    ''' </summary>
    Public Class RibbonTab
        Inherits RadPageViewItem
        Public ReadOnly Property Items As New RadItemCollection()
        Public Property IsSelected As Boolean
    End Class

    Public Class RadRibbonBarGroup
        Inherits RadItem
        Public ReadOnly Property Items As New RadItemCollection()
        Public Sub New()
            Children.Add(New FillPrimitive())
            Children.Add(New ElementWithCaptionLayoutPanel())
            Children.Add(New BorderPrimitive())
        End Sub
    End Class

    Public Class RadRibbonBarButtonGroup
        Inherits RadItem
        Public ReadOnly Property Items As New RadItemCollection()
        Public Property Orientation As Orientation = Orientation.Horizontal
        ''' <summary>
        ''' ShowBorder is stored but never read here, so no border is drawn around the button group
        ''' either way, unlike Telerik, which draws one when it is true.
        ''' </summary>
        Public Property ShowBorder As Boolean
    End Class

    Public Class RadRibbonBarElement
        Inherits RadItem
        Public Sub New()
            Children.Add(New FillPrimitive())
            Children.Add(New BorderPrimitive())
            Children.Add(New RadQuickAccessToolBar())
            GetChildAt(2).Children.Add(New RadElement())
            GetChildAt(2).Children.Add(New RadQuickAccessOverflowButton())
            Children.Add(New RadRibbonBarCaption())
            Children.Add(New RibbonTabStripElement())
            With GetChildAt(4).Children
                .Add(New StripViewItemContainer())
                .Add(New RadElement())
                .Add(New RadElement())
                .Add(New RadPageViewLabelElement())
            End With
            Children.Add(New RadApplicationMenuButtonElement())
            Children.Add(New RadElement())
            With GetChildAt(6).Children
                .Add(New RadElement())
                .Add(New RadElement())
                .Add(New RadToggleButtonElement())
            End With
        End Sub
    End Class
    Public Class RadQuickAccessToolBar
        Inherits RadElement
    End Class
    Public Class RadQuickAccessOverflowButton
        Inherits RadElement
    End Class
    Public Class RadRibbonBarCaption
        Inherits RadElement
    End Class
    Public Class RibbonTabStripElement
        Inherits RadElement
    End Class
    Public Class StripViewItemContainer
        Inherits RadElement
    End Class
    Public Class RibbonBarLocalizationSettings
        Public Property LayoutModeText As String
    End Class

    ''' <summary>Shows its command tabs as tab pages of captioned button groups.</summary>
    Public Class RadRibbonBar
        Inherits UserControl
        Implements ISupportInitialize
        ''' <summary>
        ''' The ribbon is drawn as a plain WinForms TabControl, so none of the Telerik ribbon's own
        ''' elements are painted; the children of RibbonBarElement exist only so that they can be
        ''' looked up.
        ''' </summary>
        Private ReadOnly _tabs As New TabControl() With {.Dock = DockStyle.Fill}
        Private _built As Boolean
        Private _form As Form
        ''' <summary>
        ''' This stub shows no key tips and never raises KeyTipShowing, while the Telerik ribbon
        ''' raises it before it shows them.
        ''' </summary>
        Public Event KeyTipShowing As CancelEventHandler
        Public Event ScreenTipNeeded As ScreenTipNeededEventHandler

        Public Sub New()
            Dock = DockStyle.Top
            Height = 112
            MyBase.Controls.Add(_tabs)
            AddHandler CommandTabs.Changed, Sub() If _built Then Build()
        End Sub
        Public ReadOnly Property CommandTabs As New RadItemCollection()
        Public ReadOnly Property RibbonBarElement As New RadRibbonBarElement()
        Public ReadOnly Property ExitButton As New RadButtonElement()
        Public ReadOnly Property OptionsButton As New RadButtonElement()
        Public ReadOnly Property LocalizationSettings As New RibbonBarLocalizationSettings()
        Public Property ShowExpandButton As Boolean
        Public Property StartButtonImage As Image
        ''' <summary>
        ''' ThemeName, like ShowExpandButton and StartButtonImage, is only stored here; setting
        ''' ThemeName applies no theme, whereas on a Telerik control it applies the named theme.
        ''' </summary>
        Public Property ThemeName As String
        Public Function GetChildAt(index As Integer) As RadElement
            Return If(index = 0, RibbonBarElement, RibbonBarElement.GetChildAt(index))
        End Function

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Build()
        End Sub

        Private Sub Build()
            _built = True
            _tabs.TabPages.Clear()
            _tabs.Font = Font
            For Each ribbonTab In CommandTabs.OfType(Of RibbonTab)()
                Dim page As New TabPage(ribbonTab.Text) With {.BackColor = Color.White}
                Dim strip As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True}
                For Each item In ribbonTab.Items
                    strip.Controls.Add(MakeControl(item))
                Next
                page.Controls.Add(strip)
                _tabs.TabPages.Add(page)
                If ribbonTab.IsSelected Then _tabs.SelectedTab = page
            Next
        End Sub

        Private Function MakeControl(item As RadItem) As Control
            Dim group = TryCast(item, RadRibbonBarGroup)
            If group IsNot Nothing Then
                Dim box As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .Margin = New Padding(2, 0, 6, 0)}
                box.Controls.Add(MakeFlow(group.Items, FlowDirection.LeftToRight))
                Dim caption = DirectCast(group.GetChildAt(1), ElementWithCaptionLayoutPanel)
                If caption.ShowCaption AndAlso Not String.IsNullOrEmpty(group.Text) Then
                    box.Controls.Add(New Label With {.Text = group.Text, .AutoSize = True, .Anchor = AnchorStyles.None, .ForeColor = Color.DimGray})
                End If
                group.Attach(box)
                box.Text = String.Empty
                Return box
            End If
            Dim buttonGroup = TryCast(item, RadRibbonBarButtonGroup)
            If buttonGroup IsNot Nothing Then
                Dim flow = MakeFlow(buttonGroup.Items, If(buttonGroup.Orientation = Orientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight))
                buttonGroup.Attach(flow)
                Return flow
            End If
            Dim element = TryCast(item, RadButtonElement)
            Dim b As New RibbonButton With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .BackColor = Color.Transparent, .Margin = New Padding(1)}
            b.FlatAppearance.BorderSize = 0
            If element IsNot Nothing Then
                b.TextImageRelation = element.TextImageRelation
                b.ImageAlign = element.ImageAlignment
                b.TextAlign = element.TextAlignment
                If element.Font IsNot Nothing Then b.Font = element.Font
                b.MinimumSize = New Size(48, 0)
            End If
            AddHandler b.Click, Sub() item.PerformClick()
            item.Attach(b)
            item.AskScreenTipOnHover(b, Sub(e) RaiseEvent ScreenTipNeeded(Me, e))
            Return b
        End Function

        Private Function MakeFlow(items As RadItemCollection, direction As FlowDirection) As FlowLayoutPanel
            Dim flow As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .FlowDirection = direction, .Margin = New Padding(0)}
            For Each item In items
                flow.Controls.Add(MakeControl(item))
            Next
            Return flow
        End Function

        ''' <summary>The shortcuts of the ribbon's buttons work anywhere on its form.</summary>
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If _form IsNot Nothing Then RemoveHandler _form.KeyDown, AddressOf FormKeyDown
            _form = FindForm()
            If _form IsNot Nothing Then
                _form.KeyPreview = True
                AddHandler _form.KeyDown, AddressOf FormKeyDown
            End If
        End Sub
        Private Sub FormKeyDown(sender As Object, e As KeyEventArgs)
            ' Editing keys stay with the text box that has the focus.
            Dim focused As Control = _form.ActiveControl
            While TypeOf focused Is ContainerControl AndAlso DirectCast(focused, ContainerControl).ActiveControl IsNot Nothing
                focused = DirectCast(focused, ContainerControl).ActiveControl
            End While
            If TypeOf focused Is TextBoxBase AndAlso (e.KeyCode = Keys.Delete OrElse (e.Modifiers = Keys.Control AndAlso "ACVXYZ".Contains(ChrW(e.KeyCode)))) Then Return
            For Each item In AllItems(CommandTabs)
                If item.Enabled AndAlso item.Shortcuts.Any(Function(s) s.IsMatch(e.KeyData)) Then
                    item.PerformClick()
                    e.Handled = True
                    Return
                End If
            Next
        End Sub
        Private Shared Iterator Function AllItems(items As RadItemCollection) As IEnumerable(Of RadItem)
            For Each item In items
                Yield item
                Dim inner As RadItemCollection = Nothing
                If TypeOf item Is RibbonTab Then inner = DirectCast(item, RibbonTab).Items
                If TypeOf item Is RadRibbonBarGroup Then inner = DirectCast(item, RadRibbonBarGroup).Items
                If TypeOf item Is RadRibbonBarButtonGroup Then inner = DirectCast(item, RadRibbonBarButtonGroup).Items
                If inner IsNot Nothing Then
                    For Each child In AllItems(inner)
                        Yield child
                    Next
                End If
            Next
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
