' Stand-in for the DevComponents DotNetBar bars and items (BaseItem, ButtonItem, LabelItem, TextBoxItem,
' CheckBoxItem, SliderItem, ItemContainer, DockContainerItem, ItemPanel, Bar, DotNetBarManager) and the tab
' control (SuperTabControl, SuperTabItem, SuperTabControlPanel). Items show as Windows Forms tool strip items,
' so a click runs the program's handlers. Written from the program's callers only.

Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Global.DevComponents.DotNetBar

    ''' <summary>A list of items that tells its owner when it changes.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Friend Changed As Action

        Public Sub AddRange(items As BaseItem())
            For Each x In items
                Add(x)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            If Changed IsNot Nothing Then Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            If Changed IsNot Nothing Then Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If Changed IsNot Nothing Then Changed()
        End Sub

        Friend Function ToolItems() As ToolStripItem()
            Return Me.SelectMany(Function(i) i.ToolItems()).ToArray()
        End Function
    End Class

    ''' <summary>An item of a bar or panel, shown through a tool strip item.</summary>
    Public Class BaseItem
        Inherits Component

        Protected ReadOnly ToolItem As ToolStripItem
        Private m_separator As ToolStripSeparator

        Public Property Name As String
        Public ReadOnly Property SubItems As New SubItemsCollection

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Protected Sub New(toolItem As ToolStripItem)
            Me.ToolItem = toolItem
        End Sub

        Public Overridable Property Text As String
            Get
                Return If(ToolItem Is Nothing, "", ToolItem.Text)
            End Get
            Set(value As String)
                If ToolItem IsNot Nothing Then ToolItem.Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return ToolItem Is Nothing OrElse ToolItem.Enabled
            End Get
            Set(value As Boolean)
                If ToolItem IsNot Nothing Then ToolItem.Enabled = value
                For Each item In SubItems
                    item.Enabled = value
                Next
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return ToolItem Is Nothing OrElse ToolItem.Available
            End Get
            Set(value As Boolean)
                If ToolItem IsNot Nothing Then ToolItem.Available = value
                For Each item In SubItems
                    item.Visible = value
                Next
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return If(ToolItem Is Nothing, "", ToolItem.ToolTipText)
            End Get
            Set(value As String)
                If ToolItem IsNot Nothing Then ToolItem.ToolTipText = value
            End Set
        End Property

        ''' <summary>A separator goes before an item that begins a group.</summary>
        Public Property BeginGroup As Boolean
            Get
                Return m_separator IsNot Nothing
            End Get
            Set(value As Boolean)
                m_separator = If(value, New ToolStripSeparator, Nothing)
            End Set
        End Property

        Friend Overridable Function ToolItems() As IEnumerable(Of ToolStripItem)
            Dim list As New List(Of ToolStripItem)
            If m_separator IsNot Nothing Then list.Add(m_separator)
            If ToolItem IsNot Nothing Then list.Add(ToolItem)
            ' Sub-items follow their item flat in the same strip. A ButtonItem's sub-items
            ' therefore show as more buttons beside it, not in a drop-down as in DotNetBar.
            list.AddRange(SubItems.ToolItems())
            Return list
        End Function
    End Class

    Public Class ButtonItem
        Inherits BaseItem

        Private m_imagePosition As eImagePosition

        Public Event Click As EventHandler

        Public Property ImagePaddingHorizontal As Integer
        ''' <summary>Whether the item's drop-down (shown by its owner) is open.</summary>
        Public Property Expanded As Boolean
        Public Property Symbol As String
        Public Property SymbolSize As Single

        Public Sub New()
            MyBase.New(New ToolStripButton)
            AddHandler ToolItem.Click, Sub(s, e) RaiseEvent Click(Me, e)
        End Sub

        ''' <summary>
        ''' An item with a symbol shows the symbol in place of its text, drawn from Font Awesome
        ''' (Debian's fonts-font-awesome), the font that holds the symbols' code points.
        ''' </summary>
        Friend Overrides Function ToolItems() As IEnumerable(Of ToolStripItem)
            If Not String.IsNullOrEmpty(Symbol) Then
                ToolItem.Text = Symbol
                ToolItem.Font = New Font("FontAwesome", If(SymbolSize > 0, SymbolSize, ToolItem.Font.Size))
            End If
            Return MyBase.ToolItems()
        End Function

        Public Property Image As Image
            Get
                Return ToolItem.Image
            End Get
            Set(value As Image)
                ToolItem.Image = value
            End Set
        End Property

        Public Property ImagePosition As eImagePosition
            Get
                Return m_imagePosition
            End Get
            Set(value As eImagePosition)
                m_imagePosition = value
                Select Case value
                    Case eImagePosition.Top : ToolItem.TextImageRelation = TextImageRelation.ImageAboveText
                    Case eImagePosition.Right, eImagePosition.Far : ToolItem.TextImageRelation = TextImageRelation.TextBeforeImage
                    Case Else : ToolItem.TextImageRelation = TextImageRelation.ImageBeforeText
                End Select
            End Set
        End Property
    End Class

    Public Class LabelItem
        Inherits BaseItem

        ''' <summary>
        ''' PaddingRight and TextAlignment are only stored and do not move the label's text, unlike
        ''' DotNetBar's LabelItem.
        ''' </summary>
        Public Property PaddingRight As Integer
        Public Property TextAlignment As StringAlignment

        Public Sub New()
            MyBase.New(New ToolStripLabel)
        End Sub
    End Class

    ''' <summary>Hosts a control at the control's own size.</summary>
    Friend Class FixedSizeHost
        Inherits ToolStripControlHost
        Public Sub New(c As Control)
            MyBase.New(c)
        End Sub
        Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
            Return Control.Size
        End Function
    End Class

    Public Class TextBoxItem
        Inherits BaseItem

        Public Event KeyUp As KeyEventHandler

        ''' <summary>
        ''' WatermarkColor is only stored and has no effect here, unlike DotNetBar, where it colours
        ''' the box's watermark.
        ''' </summary>
        Public Property WatermarkColor As Color

        Public Sub New()
            MyBase.New(New FixedSizeHost(New TextBox With {.Width = 80}))
            ' Raised as its box takes each key: Mono drops a key's release while a tool strip holds the
            ' keyboard, so the box's own KeyUp would not come.
            AddHandler Box.KeyDown, Sub(s, e) RaiseEvent KeyUp(Me, e)
        End Sub

        Private ReadOnly Property Box As TextBox
            Get
                Return CType(CType(ToolItem, ToolStripControlHost).Control, TextBox)
            End Get
        End Property

        Public Property MaxLength As Integer
            Get
                Return Box.MaxLength
            End Get
            Set(value As Integer)
                Box.MaxLength = value
            End Set
        End Property

        Public Property TextBoxWidth As Integer
            Get
                Return Box.Width
            End Get
            Set(value As Integer)
                Box.Width = value
            End Set
        End Property
    End Class

    Public Class CheckBoxItem
        Inherits BaseItem

        Public Event Click As EventHandler

        Public Sub New()
            MyBase.New(New ToolStripControlHost(New CheckBox With {.AutoSize = True}))
            AddHandler Box.Click, Sub(s, e) RaiseEvent Click(Me, e)
        End Sub

        Private ReadOnly Property Box As CheckBox
            Get
                Return CType(CType(ToolItem, ToolStripControlHost).Control, CheckBox)
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return Box.Checked
            End Get
            Set(value As Boolean)
                Box.Checked = value
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return Box.CheckState
            End Get
            Set(value As CheckState)
                Box.CheckState = value
            End Set
        End Property
    End Class

    ''' <summary>A slider (track bar) item.</summary>
    Public Class SliderItem
        Inherits BaseItem

        Public Event ValueChanged As EventHandler

        Public Sub New()
            MyBase.New(New ToolStripControlHost(New TrackBar With {.AutoSize = False, .Height = 24, .Width = 150, .TickStyle = TickStyle.None}))
            AddHandler Slider.ValueChanged, Sub(s, e) RaiseEvent ValueChanged(Me, e)
        End Sub

        Private ReadOnly Property Slider As TrackBar
            Get
                Return CType(CType(ToolItem, ToolStripControlHost).Control, TrackBar)
            End Get
        End Property

        Public Property Value As Integer
            Get
                Return Slider.Value
            End Get
            Set(value As Integer)
                Slider.Value = Math.Min(Slider.Maximum, Math.Max(Slider.Minimum, value))
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return Slider.Minimum
            End Get
            Set(value As Integer)
                Slider.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return Slider.Maximum
            End Get
            Set(value As Integer)
                Slider.Maximum = value
            End Set
        End Property

        Public Property [Step] As Integer
            Get
                Return Slider.SmallChange
            End Get
            Set(value As Integer)
                Slider.SmallChange = value
                Slider.LargeChange = value
            End Set
        End Property
    End Class

    ''' <summary>Groups items; they show in line with the items around it.</summary>
    Public Class ItemContainer
        Inherits BaseItem

        ''' <summary>
        ''' The styles, spacing and alignment are only stored, and no group layout is done here,
        ''' unlike DotNetBar's ItemContainer, which arranges its items itself.
        ''' </summary>
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property TitleStyle As New ElementStyle
        Public Property ItemSpacing As Integer
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
    End Class

    ''' <summary>The item of a docked bar that holds its panel.</summary>
    Public Class DockContainerItem
        Inherits BaseItem

        Private m_control As Control
        Private m_width As Integer
        Friend Bar As Bar

        Public Overrides Property Text As String

        Public Property Control As Control
            Get
                Return m_control
            End Get
            Set(value As Control)
                m_control = value
                If value IsNot Nothing Then value.Dock = DockStyle.Fill
            End Set
        End Property

        ''' <summary>The width of the bar that shows this item.</summary>
        Public Property Width As Integer
            Get
                Return If(Bar Is Nothing, m_width, Bar.Width)
            End Get
            Set(value As Integer)
                m_width = value
                If Bar Is Nothing OrElse value <= 0 Then Return
                If TypeOf Bar.Parent Is DockSite Then
                    Bar.Parent.Width = value + Bar.Parent.Width - Bar.Width
                Else
                    Bar.Width = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>Shows its items in a tool strip.</summary>
    Public Class ItemPanel
        Inherits Panel

        Private ReadOnly m_strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .ShowItemToolTips = True}

        Public ReadOnly Property Items As New SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property ContainerControlProcessDialogKey As Boolean
        ''' <summary>
        ''' DragDropSupport is only stored, and items cannot be dragged here, unlike DotNetBar's
        ''' ItemPanel.
        ''' </summary>
        Public Property DragDropSupport As Boolean
        Public Property LicenseKey As String
        Public Property Style As eDotNetBarStyle

        Public Sub New()
            Controls.Add(m_strip)
            Items.Changed = AddressOf Rebuild
        End Sub

        Private Sub Rebuild()
            If Not Created Then Return
            m_strip.Items.Clear()
            m_strip.Items.AddRange(Items.ToolItems())
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Rebuild()
            Refresh()
        End Sub

        Public Overrides Sub Refresh()
            If Not BackgroundStyle.BackColor.IsEmpty Then m_strip.BackColor = BackgroundStyle.BackColor
            MyBase.Refresh()
        End Sub
    End Class

    ''' <summary>A bar with a caption; it shows the panel of its dock container item, or its items in a tool strip.</summary>
    Public Class Bar
        Inherits Panel
        Implements ISupportInitialize

        Private Const CaptionHeight As Integer = 24
        Private ReadOnly m_strip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden, .ShowItemToolTips = True}

        Public ReadOnly Property Items As New SubItemsCollection
        ''' <summary>
        ''' The auto-hide, docking, customizing and layout switches from here to Style are only
        ''' stored and change nothing. In DotNetBar they govern how the bar docks, hides and lays
        ''' out.
        ''' </summary>
        Public Property AutoHide As Boolean
        Public Property AutoHideVisible As Boolean
        Public Property AutoCreateCaptionMenu As Boolean
        Public Property AutoSyncBarCaption As Boolean
        Public Property CanCustomize As Boolean
        Public Property CanDockBottom As Boolean
        Public Property CanDockLeft As Boolean
        Public Property CanDockRight As Boolean
        Public Property CanDockTab As Boolean
        Public Property CanDockTop As Boolean
        Public Property CanReorderTabs As Boolean
        Public Property CanUndock As Boolean
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property IsMaximized As Boolean
        Public Property LayoutType As eLayoutType
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            Items.Changed = AddressOf Rebuild
        End Sub

        Private Sub Rebuild()
            m_strip.Items.Clear()
            For Each item In Items
                Dim container = TryCast(item, DockContainerItem)
                If container IsNot Nothing Then
                    container.Bar = Me
                Else
                    m_strip.Items.AddRange(item.ToolItems().ToArray())
                End If
            Next
            If m_strip.Items.Count > 0 AndAlso m_strip.Parent Is Nothing Then Controls.Add(m_strip)
        End Sub

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If TypeOf Parent Is DockSite Then Dock = DockStyle.Fill
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            Dim height = Math.Max(CaptionHeight, TextRenderer.MeasureText("Ag", Font).Height + 6)
            Padding = New Padding(0, If(GrabHandleStyle = eGrabHandleStyle.Caption, height, 0), 0, 0)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If GrabHandleStyle <> eGrabHandleStyle.Caption Then Return
            Dim r As New Rectangle(0, 0, Width, Padding.Top)
            e.Graphics.FillRectangle(SystemBrushes.ControlLight, r)
            TextRenderer.DrawText(e.Graphics, Text, Font, Rectangle.Inflate(r, -4, 0), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            OnFontChanged(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Holds the dock sites of a form or user control.</summary>
    Public Class DotNetBarManager
        Inherits Component

        ''' <summary>
        ''' AutoDispatchShortcuts and the dock-site properties are only stored, so this manager
        ''' neither dispatches shortcuts nor places bars, unlike DotNetBar's manager. Bars here
        ''' reach a site by being added to it as child controls.
        ''' </summary>
        Public ReadOnly Property AutoDispatchShortcuts As New List(Of eShortcut)
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property TopDockSite As DockSite
        Public Property ToolbarBottomDockSite As DockSite
        Public Property ToolbarLeftDockSite As DockSite
        Public Property ToolbarRightDockSite As DockSite
        Public Property ToolbarTopDockSite As DockSite
        Public Property EnableFullSizeDock As Boolean
        Public Property LicenseKey As String
        Public Property MinimumClientSize As Size
        Public Property ParentForm As Form
        Public Property ParentUserControl As UserControl
        Public Property Style As eDotNetBarStyle

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
    End Class

    Public Class SuperTabControlBox
        Inherits BaseItem
        ''' <summary>
        ''' CloseBox and MenuBox have no tool item, so setting their Visible shows or hides nothing.
        ''' In DotNetBar these settings show or hide the tab strip's close and menu buttons.
        ''' </summary>
        Public ReadOnly Property CloseBox As New BaseItem
        Public ReadOnly Property MenuBox As New BaseItem
    End Class

    ''' <summary>A tab; a click on it shows its AttachedControl.</summary>
    Public Class SuperTabItem
        Inherits BaseItem

        Friend TabControl As SuperTabControl
        Private m_tabFont As Font
        Private m_selectedTabFont As Font

        Public Property AttachedControl As Control
        ''' <summary>
        ''' GlobalItem is only stored and changes nothing in this stub.
        ''' </summary>
        Public Property GlobalItem As Boolean

        Public Sub New()
            MyBase.New(New ToolStripButton)
            AddHandler ToolItem.Click, Sub(s, e) If TabControl IsNot Nothing Then TabControl.SelectedTab = Me
        End Sub

        Public Property TabFont As Font
            Get
                Return m_tabFont
            End Get
            Set(value As Font)
                m_tabFont = value
                ShowSelected(IsSelected)
            End Set
        End Property

        Public Property SelectedTabFont As Font
            Get
                Return m_selectedTabFont
            End Get
            Set(value As Font)
                m_selectedTabFont = value
                ShowSelected(IsSelected)
            End Set
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return CType(ToolItem, ToolStripButton).Checked
            End Get
        End Property

        Friend Sub ShowSelected(selected As Boolean)
            CType(ToolItem, ToolStripButton).Checked = selected
            Dim f = If(selected AndAlso m_selectedTabFont IsNot Nothing, m_selectedTabFont, m_tabFont)
            If f IsNot Nothing Then ToolItem.Font = f
            If AttachedControl IsNot Nothing Then
                AttachedControl.Visible = selected
                If selected Then AttachedControl.BringToFront()
            End If
        End Sub
    End Class

    Public Class SuperTabControlPanel
        Inherits Panel
        Public Property TabItem As SuperTabItem
    End Class

    ''' <summary>Tabs in a tool strip along one edge; the selected tab's panel fills the rest.</summary>
    Public Class SuperTabControl
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly m_strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .ShowItemToolTips = True, .Dock = DockStyle.Top}
        Private m_selected As SuperTabItem
        Private m_alignment As eTabStripAlignment

        Public Event SelectedTabChanged As EventHandler

        Public ReadOnly Property Tabs As New SubItemsCollection
        Public ReadOnly Property ControlBox As New SuperTabControlBox
        ''' <summary>
        ''' FixedTabSize, ReorderTabsEnabled, the spacings and TabStyle are only stored and do not
        ''' change the tabs, unlike DotNetBar's SuperTabControl.
        ''' </summary>
        Public Property FixedTabSize As Size
        Public Property ReorderTabsEnabled As Boolean
        Public Property TabHorizontalSpacing As Integer
        Public Property TabVerticalSpacing As Integer
        Public Property TabStyle As eSuperTabStyle

        Public Sub New()
            Controls.Add(m_strip)
            Tabs.Changed = AddressOf Rebuild
        End Sub

        Public Property TabAlignment As eTabStripAlignment
            Get
                Return m_alignment
            End Get
            Set(value As eTabStripAlignment)
                m_alignment = value
                Dim vertical = value = eTabStripAlignment.Left OrElse value = eTabStripAlignment.Right
                m_strip.LayoutStyle = If(vertical, ToolStripLayoutStyle.VerticalStackWithOverflow, ToolStripLayoutStyle.HorizontalStackWithOverflow)
                m_strip.Dock = {DockStyle.Top, DockStyle.Left, DockStyle.Right, DockStyle.Bottom}(value)
            End Set
        End Property

        Private Sub Rebuild()
            m_strip.Items.Clear()
            For Each tab As SuperTabItem In Tabs
                tab.TabControl = Me
                m_strip.Items.AddRange(tab.ToolItems().ToArray())
            Next
            If m_selected IsNot Nothing AndAlso Not Tabs.Contains(m_selected) Then m_selected = Nothing
            If m_selected Is Nothing AndAlso Tabs.Count > 0 Then SelectedTab = CType(Tabs(0), SuperTabItem) Else ShowSelection()
        End Sub

        Private Sub ShowSelection()
            For Each tab As SuperTabItem In Tabs
                tab.ShowSelected(tab Is m_selected)
            Next
            For Each c As Control In Controls
                Dim panel = TryCast(c, SuperTabControlPanel)
                If panel IsNot Nothing AndAlso (panel.TabItem Is Nothing OrElse Not Tabs.Contains(panel.TabItem)) Then panel.Visible = False
            Next
            m_strip.SendToBack()
        End Sub

        Public Property SelectedTab As SuperTabItem
            Get
                Return m_selected
            End Get
            Set(value As SuperTabItem)
                If value Is m_selected Then Return
                m_selected = value
                ShowSelection()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return If(m_selected Is Nothing, -1, Tabs.IndexOf(m_selected))
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Tabs.Count Then SelectedTab = CType(Tabs(value), SuperTabItem)
            End Set
        End Property

        ''' <summary>Adds a tab with an empty panel and returns it.</summary>
        Public Function CreateTab(text As String) As SuperTabItem
            Dim panel As New SuperTabControlPanel With {.Dock = DockStyle.Fill}
            Dim tab As New SuperTabItem With {.Text = text, .AttachedControl = panel}
            panel.TabItem = tab
            Controls.Add(panel)
            Tabs.Add(tab)
            Return tab
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowSelection()
        End Sub
    End Class

End Namespace
