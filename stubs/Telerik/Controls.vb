' Stand-in for the plain controls of Telerik.WinControls.UI (RadButton, RadLabel, RadCheckBox,
' RadRadioButton, RadPanel, RadProgressBar, RadSplitContainer/SplitPanel, RadDropDownList,
' RadListView, RadStatusStrip), each built on the nearest Windows Forms control.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.Enumerations
Imports Telerik.WinControls.Primitives

Namespace Global.Telerik.WinControls.UI
    Public Class RadButton
        Inherits Button
        Implements ISupportInitialize
        Public ReadOnly Property ButtonElement As New RadButtonElement()
        Public Sub New()
            FlatStyle = FlatStyle.Flat
            ButtonElement.ButtonFillElement.HostControl = Me
            ButtonElement.BorderElement.HostControl = Me
        End Sub
        Public Overridable Property ThemeClassName As String = GetType(RadButton).FullName
        ''' <summary>
        ''' ThemeName is only stored here and on every other control in this file. In Telerik,
        ''' setting it applies the named theme to the control.
        ''' </summary>
        Public Property ThemeName As String
        Public Property ImageAlignment As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(value As ContentAlignment)
                ImageAlign = value
            End Set
        End Property
        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(value As ContentAlignment)
                TextAlign = value
            End Set
        End Property
        ''' <summary>
        ''' BeginInit and EndInit are empty here and in every class of this file, so property
        ''' setters take effect at once during designer initialization. Telerik controls suspend
        ''' their layout between the two calls and resume it at EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadLabel
        Inherits Label
        Implements ISupportInitialize
        Public ReadOnly Property LabelElement As New RadLabelElement()
        Public Sub New()
            AutoSize = True
            LabelElement.HostControl = Me
        End Sub
        Public Overridable Property ThemeClassName As String = GetType(RadLabel).FullName
        Public Property ThemeName As String
        Public Property ImageAlignment As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(value As ContentAlignment)
                ImageAlign = value
            End Set
        End Property
        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(value As ContentAlignment)
                TextAlign = value
            End Set
        End Property
        ''' <summary>
        ''' TextWrap is only stored. The label is a plain AutoSize Windows Forms Label, so its text
        ''' stays on one line whatever this value is. In Telerik, TextWrap decides whether the label
        ''' wraps its text.
        ''' </summary>
        Public Property TextWrap As Boolean = True
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadCheckBox
        Inherits CheckBox
        Implements ISupportInitialize
        Public Event ToggleStateChanged As StateChangedEventHandler
        Public Property ThemeName As String
        Public Property ToggleState As Enumerations.ToggleState
            Get
                Return CType(CheckState, Enumerations.ToggleState)
            End Get
            Set(value As Enumerations.ToggleState)
                CheckState = CType(value, CheckState)
            End Set
        End Property
        Protected Overrides Sub OnCheckStateChanged(e As EventArgs)
            MyBase.OnCheckStateChanged(e)
            RaiseEvent ToggleStateChanged(Me, New StateChangedEventArgs(ToggleState))
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadRadioButton
        Inherits RadioButton
        Implements ISupportInitialize
        Public Event ToggleStateChanged As StateChangedEventHandler
        Public Property ThemeName As String
        Public Property ToggleState As Enumerations.ToggleState
            Get
                Return If(Checked, Enumerations.ToggleState.On, Enumerations.ToggleState.Off)
            End Get
            Set(value As Enumerations.ToggleState)
                Checked = value = Enumerations.ToggleState.On
            End Set
        End Property
        Public Property CheckState As CheckState
            Get
                Return If(Checked, CheckState.Checked, CheckState.Unchecked)
            End Get
            Set(value As CheckState)
                Checked = value = CheckState.Checked
            End Set
        End Property
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent ToggleStateChanged(Me, New StateChangedEventArgs(ToggleState))
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadPanel
        Inherits Panel
        Implements ISupportInitialize
        Public ReadOnly Property PanelElement As New RadPanelElement()
        Public ReadOnly Property RootElement As New RootRadElement()
        Public Sub New()
            RootElement.Children.Add(PanelElement)
        End Sub
        Public Overridable Property ThemeClassName As String = GetType(RadPanel).FullName
        Public Property ThemeName As String
        Public Function GetChildAt(index As Integer) As RadElement
            Return RootElement.GetChildAt(index)
        End Function
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadProgressBar
        Inherits ProgressBar
        Implements ISupportInitialize
        Public Property ThemeName As String
        Public Property Value1 As Integer
            Get
                Return Value
            End Get
            Set(v As Integer)
                Value = Math.Max(Minimum, Math.Min(Maximum, v))
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A split panel's share of its container's width (or height when stacked).</summary>
    Public Class SplitPanelSizeInfo
        Private ReadOnly _panel As Control
        Public Sub New(panel As Control)
            _panel = panel
        End Sub
        Private Function Container() As SplitContainer
            Dim c As Control = _panel
            While c IsNot Nothing AndAlso Not TypeOf c Is SplitContainer
                c = c.Parent
            End While
            Return TryCast(c, SplitContainer)
        End Function
        Public Property RelativeRatio As SizeF
            Get
                Dim sc = Container()
                If sc Is Nothing Then Return SizeF.Empty
                Dim total As Single = If(sc.Orientation = Orientation.Vertical, sc.Width, sc.Height)
                Dim part As Single = If(sc.Orientation = Orientation.Vertical, _panel.Width, _panel.Height)
                Return New SizeF(If(total > 0, part / total, 0), 0)
            End Get
            Set(value As SizeF)
                Dim sc = Container()
                If sc Is Nothing OrElse value.Width <= 0 OrElse value.Width >= 1 Then Return
                Dim total As Integer = If(sc.Orientation = Orientation.Vertical, sc.Width, sc.Height)
                Dim part = CInt(total * value.Width)
                Try
                    sc.SplitterDistance = If(_panel Is sc OrElse _panel.Parent Is sc.Panel1, part, total - part - sc.SplitterWidth)
                Catch ex As InvalidOperationException
                End Try
            End Set
        End Property
    End Class

    Public Class SplitPanel
        Inherits Panel
        Public ReadOnly Property SizeInfo As SplitPanelSizeInfo
        Public Sub New()
            SizeInfo = New SplitPanelSizeInfo(Me)
            Dock = DockStyle.Fill
        End Sub
    End Class

    ''' <summary>The first two split panels added fill the two sides; other controls go in as usual.</summary>
    Public Class RadSplitContainer
        Inherits SplitContainer
        Implements ISupportInitialize
        Private ReadOnly _controls As SplitPanelCollection
        Public Sub New()
            _controls = New SplitPanelCollection(Me)
            SizeInfo = New SplitPanelSizeInfo(Panel1)
        End Sub
        Public Overridable Property ThemeClassName As String = GetType(RadSplitContainer).FullName
        Public Property ThemeName As String
        ''' <summary>
        ''' Both resize cursors are only stored and never shown over the splitter. Telerik uses them
        ''' as the cursor for its splitters.
        ''' </summary>
        Public Property HorizontalResizeCursor As Cursor
        Public Property VerticalResizeCursor As Cursor
        Public ReadOnly Property SizeInfo As SplitPanelSizeInfo
        Public Shadows ReadOnly Property Controls As SplitPanelCollection
            Get
                Return _controls
            End Get
        End Property
        Public Class SplitPanelCollection
            Private ReadOnly _owner As RadSplitContainer
            Private ReadOnly _panels As New List(Of SplitPanel)
            Friend Sub New(owner As RadSplitContainer)
                _owner = owner
            End Sub
            ''' <summary>
            ''' Only the first two SplitPanel instances become the two sides. A third panel goes
            ''' into the container's ordinary control collection and does not become a third pane.
            ''' Telerik's RadSplitContainer lays out any number of split panels, each with its own
            ''' splitter.
            ''' </summary>
            Public Sub Add(c As Control)
                Dim p = TryCast(c, SplitPanel)
                If p IsNot Nothing AndAlso _panels.Count < 2 Then
                    _panels.Add(p)
                    p.Dock = DockStyle.Fill
                    If _panels.Count = 1 Then _owner.Panel1.Controls.Add(p) Else _owner.Panel2.Controls.Add(p)
                Else
                    DirectCast(_owner, Control).Controls.Add(c)
                End If
            End Sub
            Public Sub AddRange(ParamArray controls As Control())
                For Each c In controls
                    Add(c)
                Next
            End Sub
            ''' <summary>
            ''' Count and the indexer only see the split panels placed on the two sides, at most 2.
            ''' They do not count other controls added through Add.
            ''' </summary>
            Public ReadOnly Property Count As Integer
                Get
                    Return _panels.Count
                End Get
            End Property
            Default Public ReadOnly Property Item(index As Integer) As SplitPanel
                Get
                    Return _panels(index)
                End Get
            End Property
        End Class
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadListDataItem
        Public Property Text As String = String.Empty
        Public Property Font As Font
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class RadDropDownListElement
        Inherits LightVisualElement
        Public Property DropDownStyle As RadDropDownStyle
            Get
                Dim c = TryCast(HostControl, RadDropDownList)
                Return If(c Is Nothing, RadDropDownStyle.DropDown, c.DropDownStyle)
            End Get
            Set(value As RadDropDownStyle)
                Dim c = TryCast(HostControl, RadDropDownList)
                If c IsNot Nothing Then c.DropDownStyle = value
            End Set
        End Property
    End Class

    ''' <summary>A combo box whose items draw in their own font.</summary>
    Public Class RadDropDownList
        Inherits ComboBox
        Implements ISupportInitialize
        Private _element As RadDropDownListElement
        Public Event PopupClosed As RadPopupClosedEventHandler
        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub
        Public Property ThemeName As String
        Public ReadOnly Property DropDownListElement As RadDropDownListElement
            Get
                If _element Is Nothing Then
                    _element = CreateDropDownListElement()
                    _element.HostControl = Me
                End If
                Return _element
            End Get
        End Property
        Protected Overridable Function CreateDropDownListElement() As RadDropDownListElement
            Return New RadDropDownListElement()
        End Function
        Public Function GetChildAt(index As Integer) As RadElement
            If index = 0 Then Return DropDownListElement
            Return DropDownListElement.GetChildAt(index - 1)
        End Function
        Public Shadows Property DropDownStyle As RadDropDownStyle
            Get
                Return If(MyBase.DropDownStyle = ComboBoxStyle.DropDownList, RadDropDownStyle.DropDownList, RadDropDownStyle.DropDown)
            End Get
            Set(value As RadDropDownStyle)
                MyBase.DropDownStyle = If(value = RadDropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim item = Items(e.Index)
                Dim f = If(TypeOf item Is RadListDataItem AndAlso DirectCast(item, RadListDataItem).Font IsNot Nothing, DirectCast(item, RadListDataItem).Font, Font)
                TextRenderer.DrawText(e.Graphics, GetItemText(item), f, e.Bounds, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
        Protected Overrides Sub OnDropDownClosed(e As EventArgs)
            MyBase.OnDropDownClosed(e)
            RaiseEvent PopupClosed(Me, New RadPopupClosedEventArgs())
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ListViewDataItem
        Public Property Text As String = String.Empty
        Public Property Image As Image
        Public Property Tag As Object
        Public Property ImageAlignment As ContentAlignment
        Public Property TextAlignment As ContentAlignment
        Public Property TextImageRelation As TextImageRelation
    End Class

    Public Class ListViewDataItemCollection
        Private ReadOnly _owner As RadListView
        Friend Sub New(owner As RadListView)
            _owner = owner
        End Sub
        Public Sub Add(item As ListViewDataItem)
            Dim imageIndex As Integer = -1
            If item.Image IsNot Nothing Then
                _owner.LargeImageList.Images.Add(item.Image)
                imageIndex = _owner.LargeImageList.Images.Count - 1
            End If
            DirectCast(_owner, ListView).Items.Add(New ListViewItem(item.Text, imageIndex) With {.Tag = item})
        End Sub
        Public Sub Clear()
            DirectCast(_owner, ListView).Items.Clear()
            _owner.LargeImageList.Images.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return DirectCast(_owner, ListView).Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ListViewDataItem
            Get
                Return DirectCast(DirectCast(_owner, ListView).Items(index).Tag, ListViewDataItem)
            End Get
        End Property
    End Class

    Public Class ListViewSelectedItemCollection
        Private ReadOnly _owner As ListView
        Friend Sub New(owner As ListView)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _owner.SelectedItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ListViewDataItem
            Get
                Return DirectCast(_owner.SelectedItems(index).Tag, ListViewDataItem)
            End Get
        End Property
    End Class

    ''' <summary>A list of picture tiles (large icons with their captions).</summary>
    Public Class RadListView
        Inherits ListView
        Implements ISupportInitialize
        Public Event SelectedItemChanged As EventHandler
        Public Sub New()
            View = View.LargeIcon
            MultiSelect = False
            HideSelection = False
            LargeImageList = New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(96, 96)}
            Items = New ListViewDataItemCollection(Me)
            SelectedItems = New ListViewSelectedItemCollection(Me)
        End Sub
        Public Property ThemeName As String
        Public Shadows ReadOnly Property Items As ListViewDataItemCollection
        Public Shadows ReadOnly Property SelectedItems As ListViewSelectedItemCollection
        ''' <summary>
        ''' AllowArbitraryItemHeight and ItemSpacing are only stored and have no effect on the
        ''' layout. In Telerik they change item heights and the gap between items.
        ''' </summary>
        Public Property AllowArbitraryItemHeight As Boolean
        Public Property ItemSpacing As Integer
        ''' <summary>
        ''' ItemSize is worked out from the square image size, not stored as given, so reading it
        ''' back can give a different size than was set. Setting (200, 120) gives side = Min(190,
        ''' 86) = 86, which stays within 16 to 256, and reading then returns (96, 120). In Telerik,
        ''' ItemSize sets the item size directly.
        ''' </summary>
        Public Property ItemSize As Size
            Get
                Return LargeImageList.ImageSize + New Size(10, 34)
            End Get
            Set(value As Size)
                Dim side = Math.Max(16, Math.Min(256, Math.Min(value.Width - 10, value.Height - 34)))
                LargeImageList.ImageSize = New Size(side, side)
            End Set
        End Property
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedItemChanged(Me, e)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A bottom strip that shows its items (labels, buttons) left to right.</summary>
    Public Class RadStatusStrip
        Inherits FlowLayoutPanel
        Implements ISupportInitialize
        Public ReadOnly Property Items As New RadItemCollection()
        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 26
            AddHandler Items.Changed, AddressOf OnItemsChanged
        End Sub
        Public Property ThemeName As String
        ''' <summary>
        ''' Each change rebuilds every child control. A RadButtonElement item becomes a flat Button,
        ''' and any other item becomes a plain Label, whereas Telerik's status strip draws each
        ''' element as its own type.
        ''' </summary>
        Private Sub OnItemsChanged(sender As Object, e As EventArgs)
            MyBase.Controls.Clear()
            For Each item In Items
                Dim c As Control
                If TypeOf item Is RadButtonElement Then
                    Dim b As New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat}
                    AddHandler b.Click, Sub() item.PerformClick()
                    c = b
                Else
                    c = New Label With {.AutoSize = True, .Padding = New Padding(4)}
                End If
                MyBase.Controls.Add(c)
                item.Attach(c)
            Next
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
