' Stands in for VisualHint.SmartPropertyGrid (the property grid library): the in-place editors of the selected row.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Global.VisualHint.SmartPropertyGrid

    Friend Interface IInPlace
        ''' <summary>Commits typed text that is not yet committed.</summary>
        Sub Flush()
        ''' <summary>Cuts the editor from its row; it then commits nothing.</summary>
        Sub Detach()
        Sub FocusEditor()
        ''' <summary>A click on the row that made the editor appear, in editor coordinates.</summary>
        Sub ClickAt(location As Point)
    End Interface

    ''' <summary>The typing part shared by the text-based editors: Enter or leaving commits, Escape restores.</summary>
    Friend Class TextEntry

        Friend ReadOnly Box As TextBox
        Friend Grid As PropertyGrid
        Friend Prop As [Property]
        Private _dirty As Boolean
        Private _loading As Boolean

        Friend Sub New(grid As PropertyGrid, prop As [Property], multiline As Boolean)
            Me.Grid = grid
            Me.Prop = prop
            Box = New TextBox With {.BorderStyle = BorderStyle.None, .Dock = DockStyle.Fill, .Multiline = multiline, .AcceptsReturn = multiline, .ReadOnly = prop.Value.IsReadOnly}
            If multiline Then Box.ScrollBars = ScrollBars.Vertical
            Load()
            AddHandler Box.TextChanged, Sub() If Not _loading Then _dirty = True
            AddHandler Box.KeyDown, AddressOf KeyDown
            AddHandler Box.Leave, Sub() Flush()
        End Sub

        Friend Sub Load()
            _loading = True
            Box.Text = Prop.Value.GetDisplayedText()
            _loading = False
            _dirty = False
        End Sub

        Private Sub KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso (Not Box.Multiline OrElse e.Control) Then
                _dirty = True
                Flush()
                Box.SelectAll()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.Escape AndAlso Prop IsNot Nothing Then
                Load()
                e.SuppressKeyPress = True
            End If
        End Sub

        Friend Sub Flush()
            If Not _dirty OrElse Prop Is Nothing OrElse Box.ReadOnly Then Return
            _dirty = False
            Grid.CommitText(Prop, Box.Text)
        End Sub

        Friend Sub Detach()
            Prop = Nothing
        End Sub
    End Class

    Public Class PropInPlaceTextbox
        Inherits Control
        Implements IInPlace

        Private ReadOnly _entry As TextEntry

        Friend Sub New(grid As PropertyGrid, prop As [Property], multiline As Boolean)
            _entry = New TextEntry(grid, prop, multiline)
            Padding = New Padding(2, 3, 2, 0)
            Controls.Add(_entry.Box)
        End Sub

        Public ReadOnly Property TextBox As TextBox
            Get
                Return _entry.Box
            End Get
        End Property

        Private Sub Flush() Implements IInPlace.Flush
            _entry.Flush()
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _entry.Detach()
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            _entry.Box.Focus()
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
        End Sub
    End Class

    ''' <summary>Text entry with up and down buttons: a number steps by one unless the grid's OnPropertyUpDown sets another value.</summary>
    Public Class PropInPlaceUpDown
        Inherits Control
        Implements IInPlace

        Private ReadOnly _entry As TextEntry

        Friend Sub New(grid As PropertyGrid, prop As [Property])
            _entry = New TextEntry(grid, prop, False)
            Padding = New Padding(2, 3, 0, 0)
            Dim buttons As New Panel With {.Dock = DockStyle.Right, .Width = 16}
            Dim up As New Button With {.Text = "▲", .Dock = DockStyle.Top, .Padding = New Padding(-4), .FlatStyle = FlatStyle.Flat, .TabStop = False, .Font = New Font(FontFamily.GenericSansSerif, 5)}
            Dim down As New Button With {.Text = "▼", .Dock = DockStyle.Fill, .Padding = up.Padding, .FlatStyle = FlatStyle.Flat, .TabStop = False, .Font = up.Font}
            up.FlatAppearance.BorderSize = 0
            down.FlatAppearance.BorderSize = 0
            AddHandler buttons.Resize, Sub() up.Height = buttons.Height \ 2
            buttons.Controls.Add(down)
            buttons.Controls.Add(up)
            AddHandler up.Click, Sub() Stepped(PropertyUpDownEventArgs.UpDownButtons.Up)
            AddHandler down.Click, Sub() Stepped(PropertyUpDownEventArgs.UpDownButtons.Down)
            AddHandler _entry.Box.KeyDown, Sub(s, e)
                                               If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
                                                   Stepped(If(e.KeyCode = Keys.Up, PropertyUpDownEventArgs.UpDownButtons.Up, PropertyUpDownEventArgs.UpDownButtons.Down))
                                                   e.Handled = True
                                               End If
                                           End Sub
            Controls.Add(_entry.Box)
            Controls.Add(buttons)
        End Sub

        Private Sub Stepped(button As PropertyUpDownEventArgs.UpDownButtons)
            Dim prop = _entry.Prop
            If prop Is Nothing OrElse _entry.Box.ReadOnly Then Return
            Dim text = _entry.Grid.RaiseUpDown(prop, button, _entry.Box.Text)
            If _entry.Prop Is Nothing Then Return
            _entry.Box.Text = text
            _entry.Flush()
        End Sub

        Public ReadOnly Property TextBox As TextBox
            Get
                Return _entry.Box
            End Get
        End Property

        Private Sub Flush() Implements IInPlace.Flush
            _entry.Flush()
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _entry.Detach()
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            _entry.Box.Focus()
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
        End Sub
    End Class

    ''' <summary>Text entry with a "..." button that raises the grid's OnPropertyButtonClicked.</summary>
    Public Class PropInPlaceButton
        Inherits Control
        Implements IInPlace

        Private ReadOnly _entry As TextEntry
        Private ReadOnly _button As Button

        Friend Sub New(grid As PropertyGrid, prop As [Property])
            _entry = New TextEntry(grid, prop, False)
            Padding = New Padding(2, 3, 0, 0)
            ' Mono lays a button's text 4 pixels inside its padding, which leaves a row's small buttons no room for it.
            _button = New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24, .Padding = New Padding(-4), .FlatStyle = FlatStyle.Flat, .TabStop = False}
            AddHandler _button.Click, Sub()
                                          Dim p = _entry.Prop
                                          If p IsNot Nothing Then _entry.Grid.RaiseButtonClicked(p)
                                      End Sub
            Controls.Add(_entry.Box)
            Controls.Add(_button)
        End Sub

        Public ReadOnly Property TextBox As TextBox
            Get
                Return _entry.Box
            End Get
        End Property

        Private Sub Flush() Implements IInPlace.Flush
            _entry.Flush()
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _entry.Detach()
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            _entry.Box.Focus()
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
            If _button.Bounds.Contains(location) Then _button.PerformClick()
        End Sub
    End Class

    ''' <summary>Text entry with a button that runs the property's UITypeEditor (drop-down or dialog).</summary>
    Public Class PropInPlaceUITypeEditor
        Inherits Control
        Implements IInPlace

        Private ReadOnly _entry As TextEntry
        Private ReadOnly _button As Button
        Private ReadOnly _editor As UITypeEditor

        Friend Sub New(grid As PropertyGrid, prop As [Property], editor As UITypeEditor)
            _editor = editor
            _entry = New TextEntry(grid, prop, False)
            Padding = New Padding(2, 3, 0, 0)
            Dim style = editor.GetEditStyle(prop.Value.Context)
            _button = New Button With {.Text = If(style = UITypeEditorEditStyle.DropDown, "▼", "..."), .Dock = DockStyle.Right, .Width = 20, .Padding = New Padding(-4), .FlatStyle = FlatStyle.Flat, .TabStop = False}
            If style = UITypeEditorEditStyle.DropDown Then _button.Font = New Font(FontFamily.GenericSansSerif, 6)
            AddHandler _button.Click, AddressOf RunEditor
            Controls.Add(_entry.Box)
            Controls.Add(_button)
        End Sub

        Private Sub RunEditor(sender As Object, e As EventArgs)
            Dim prop = _entry.Prop
            If prop Is Nothing Then Return
            _entry.Flush()
            If _entry.Prop Is Nothing Then Return
            Dim context = prop.Value.Context
            context.Anchor = Me
            Dim oldValue = prop.Value.GetValue()
            Dim newValue = _editor.EditValue(context, context, oldValue)
            If _entry.Prop Is Nothing Then Return
            If Not Object.Equals(oldValue, newValue) Then
                _entry.Grid.CommitValue(prop, newValue)
            End If
            If _entry.Prop IsNot Nothing Then _entry.Load()
        End Sub

        Public ReadOnly Property TextBox As TextBox
            Get
                Return _entry.Box
            End Get
        End Property

        Private Sub Flush() Implements IInPlace.Flush
            _entry.Flush()
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _entry.Detach()
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            _entry.Box.Focus()
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
            If _button.Bounds.Contains(location) Then BeginInvoke(New Action(Sub() _button.PerformClick()))
        End Sub
    End Class

    ''' <summary>A drop-down list of the displayed values; choosing one commits it.</summary>
    Public Class PropInPlaceList
        Inherits Control
        Implements IInPlace

        Private ReadOnly _grid As PropertyGrid
        Private _prop As [Property]
        Private ReadOnly _combo As ComboBox
        Private ReadOnly _values As Object()

        Friend Sub New(grid As PropertyGrid, prop As [Property])
            _grid = grid
            _prop = prop
            _values = prop.Value.GetPossibleValues()
            _combo = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill, .FlatStyle = FlatStyle.Flat}
            _combo.Items.AddRange(prop.Value.GetDisplayedValues())
            Dim current As Object = Nothing
            Try
                current = prop.Value.GetValue()
            Catch ex As Exception
            End Try
            _combo.SelectedIndex = If(_values Is Nothing, -1, Math.Min(_combo.Items.Count - 1, prop.Value.IndexOfValue(current)))
            AddHandler _combo.SelectionChangeCommitted, AddressOf Chosen
            Controls.Add(_combo)
        End Sub

        Private Sub Chosen(sender As Object, e As EventArgs)
            If _prop Is Nothing OrElse _values Is Nothing OrElse _combo.SelectedIndex < 0 OrElse _combo.SelectedIndex >= _values.Length Then Return
            _grid.CommitValue(_prop, _values(_combo.SelectedIndex))
        End Sub

        Private Sub Flush() Implements IInPlace.Flush
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _prop = Nothing
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            _combo.Focus()
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
            BeginInvoke(New Action(Sub() If _prop IsNot Nothing Then _combo.DroppedDown = True))
        End Sub
    End Class

    ''' <summary>A check box for a Boolean, or one box a flag of a Flags enum; a click toggles and commits.</summary>
    Public Class PropInPlaceCheckbox
        Inherits Control
        Implements IInPlace

        Private ReadOnly _grid As PropertyGrid
        Private _prop As [Property]

        Friend Sub New(grid As PropertyGrid, prop As [Property])
            _grid = grid
            _prop = prop
            DoubleBuffered = True
            SetStyle(ControlStyles.Selectable Or ControlStyles.UserPaint, True)
        End Sub

        Public Property RealtimeChange As Boolean

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _prop IsNot Nothing Then _grid.PaintValue(e.Graphics, _prop, New Rectangle(0, 0, Width, Height), True)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            ClickAt(e.Location)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Space Then ClickAt(Point.Empty)
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
            If _prop Is Nothing Then Return
            Dim current As Object = _prop.Value.GetValue()
            If TypeOf current Is Boolean Then
                _grid.CommitValue(_prop, Not CBool(current))
            ElseIf _prop.Value.IsFlags Then
                ' The box under the click turns its flag on or off; the others keep theirs.
                Dim values = _prop.Value.GetPossibleValues()
                Dim index = location.Y \ Math.Max(1, _grid.RowHeight)
                If index < values.Length Then _grid.CommitValue(_prop, [Enum].ToObject(current.GetType(), Convert.ToInt64(current) Xor Convert.ToInt64(values(index))))
            Else
                Dim values = _prop.Value.GetPossibleValues()
                If values IsNot Nothing AndAlso values.Length > 0 Then _grid.CommitValue(_prop, values((_prop.Value.IndexOfValue(current) + 1) Mod values.Length))
            End If
            Invalidate()
        End Sub

        Private Sub Flush() Implements IInPlace.Flush
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _prop = Nothing
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            Focus()
        End Sub
    End Class

    ''' <summary>One radio button per displayed value, one row each; a click on one commits its value.</summary>
    Public Class PropInPlaceRadioButton
        Inherits Control
        Implements IInPlace

        Private ReadOnly _grid As PropertyGrid
        Private _prop As [Property]

        Friend Sub New(grid As PropertyGrid, prop As [Property])
            _grid = grid
            _prop = prop
            DoubleBuffered = True
            SetStyle(ControlStyles.Selectable Or ControlStyles.UserPaint, True)
        End Sub

        Public Property RealtimeChange As Boolean

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _prop IsNot Nothing Then _grid.PaintValue(e.Graphics, _prop, New Rectangle(0, 0, Width, Height), True)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            ClickAt(e.Location)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return keyData = Keys.Up OrElse keyData = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If _prop Is Nothing OrElse (e.KeyCode <> Keys.Up AndAlso e.KeyCode <> Keys.Down) Then Return
            Choose(_prop.Value.IndexOfValue(_prop.Value.GetValue()) + If(e.KeyCode = Keys.Up, -1, 1))
        End Sub

        Private Sub ClickAt(location As Point) Implements IInPlace.ClickAt
            Choose(location.Y \ Math.Max(1, _grid.RowHeight))
        End Sub

        Private Sub Choose(index As Integer)
            If _prop Is Nothing Then Return
            Dim values = _prop.Value.GetPossibleValues()
            If values Is Nothing OrElse index < 0 OrElse index >= values.Length Then Return
            _grid.CommitValue(_prop, values(index))
            Invalidate()
        End Sub

        Private Sub Flush() Implements IInPlace.Flush
        End Sub

        Private Sub Detach() Implements IInPlace.Detach
            _prop = Nothing
        End Sub

        Private Sub FocusEditor() Implements IInPlace.FocusEditor
            Focus()
        End Sub
    End Class

    ''' <summary>What a UITypeEditor gets: the edited object and property, and the service that drops its control down.</summary>
    Friend Class EditContext
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        Private ReadOnly _prop As [Property]
        Private _dropDown As DropDown
        Friend Anchor As Control

        Friend Sub New(prop As [Property])
            _prop = prop
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return _prop.Target
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return _prop.Descriptor
            End Get
        End Property

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(IWindowsFormsEditorService) Then Return Me
            Return Nothing
        End Function

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            If _dropDown IsNot Nothing Then _dropDown.Dismiss()
        End Sub

        ''' <summary>Shows the control under the editor and returns when it closes.</summary>
        Public Sub DropDownControl(control As Control) Implements IWindowsFormsEditorService.DropDownControl
            Dim anchorCtl = If(Anchor, DirectCast(_prop.ParentGrid, Control))
            Dim host As New ToolStripControlHost(control) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .Size = control.Size}
            _dropDown = New DropDown With {.Padding = Padding.Empty}
            _dropDown.Items.Add(host)
            _dropDown.Show(anchorCtl, New Point(anchorCtl.Width - control.Width - 2, anchorCtl.Height))
            control.Focus()
            Application.AddMessageFilter(_dropDown)
            While _dropDown.Visible
                Application.DoEvents()
                Threading.Thread.Sleep(5)
            End While
            Application.RemoveMessageFilter(_dropDown)
            _dropDown.Items.Clear()
            control.Parent = Nothing
            _dropDown.Dispose()
            _dropDown = Nothing
        End Sub

        Public Function ShowDialog(dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog(If(Anchor, DirectCast(_prop.ParentGrid, Control)).FindForm())
        End Function

        ''' <summary>Mono lets go of a drop-down (its keyboard capture) when Escape dismisses it, not when Close hides it.</summary>
        Private Class DropDown
            Inherits ToolStripDropDown
            Implements IMessageFilter

            Friend Sub Dismiss()
                ProcessDialogKey(Keys.Escape)
            End Sub

            ''' <summary>A click outside or Escape closes it, as the library's drop-down does (Mono's DoEvents routes neither to it).</summary>
            Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                ' Only a left-button press outside the drop-down (0x201, WM_LBUTTONDOWN) or an
                ' Escape key-down (0x100, WM_KEYDOWN) closes it here. A Windows Forms
                ' ToolStripDropDown with AutoClose also closes on a right or middle click outside.
                If (m.Msg = &H201 AndAlso Not Bounds.Contains(MousePosition)) OrElse (m.Msg = &H100 AndAlso m.WParam.ToInt32() = Keys.Escape) Then Dismiss()
                Return False
            End Function
        End Class
    End Class

End Namespace
