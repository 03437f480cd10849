' Stand-in for the colour picking of Telerik.WinControls (RadColorDialogForm, RadColorSelector,
' Themes.ColorDialog.CustomColorsEventArgs) and Telerik.WinControls.UI (RadColorBox, RadColorDialog):
' a dialog of basic and web colour swatches with custom colours kept in the file the program names.
Imports System.IO
Imports Telerik.WinControls.Themes.ColorDialog

Namespace Global.Telerik.WinControls.Themes.ColorDialog
    Public Class CustomColorsEventArgs
        Inherits EventArgs
        Public Property ConfigFilename As String
        Public Property ConfigLocation As String
    End Class
    Public Delegate Sub CustomColorsEventHandler(sender As Object, args As CustomColorsEventArgs)
End Namespace

Namespace Global.Telerik.WinControls
    ''' <summary>Swatches of basic and web colours, the old and new colour, and custom colours.</summary>
    Public Class RadColorSelector
        Inherits UserControl
        Private ReadOnly _tabs As New TabControl() With {.Dock = DockStyle.Fill}
        Private ReadOnly _old As New Panel() With {.Size = New Size(40, 24), .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly _new As New Panel() With {.Size = New Size(40, 24), .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly _hex As New Label() With {.AutoSize = True, .Padding = New Padding(6)}
        Private _custom As Integer() = New Integer() {}
        Private _configFile As String
        Private _selected As Color = Color.Black
        Public Event CustomColorsConfigLocationNeeded As CustomColorsEventHandler
        Public Event OkButtonClicked As EventHandler

        Public Sub New()
            Dim bottom As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34}
            Dim more As New Button() With {.Text = "Custom...", .AutoSize = True}
            AddHandler more.Click, AddressOf PickCustom
            bottom.Controls.AddRange(New Control() {New Label() With {.Text = "Old", .AutoSize = True, .Padding = New Padding(6)}, _old,
                                                    New Label() With {.Text = "New", .AutoSize = True, .Padding = New Padding(6)}, _new, _hex, more})
            Controls.Add(_tabs)
            Controls.Add(bottom)
        End Sub

        Public Property SelectedColor As Color
            Get
                Return _selected
            End Get
            Set(value As Color)
                _selected = value
                _new.BackColor = value
                _hex.Text = String.Format("#{0:X2}{1:X2}{2:X2}", value.R, value.G, value.B)
            End Set
        End Property
        Public Property OldColor As Color
            Get
                Return _old.BackColor
            End Get
            Set(value As Color)
                _old.BackColor = value
            End Set
        End Property

        Friend Sub Build(form As RadColorDialogForm)
            _tabs.TabPages.Clear()
            If form.ShowBasicColors Then AddPage("Basic", BasicColors())
            If form.ShowWebColors Then AddPage("Web", WebColors(False))
            If form.ShowSystemColors Then AddPage("System", WebColors(True))
            If form.ShowCustomColors Then LoadCustomColors()
            _hex.Visible = form.ShowHEXColorValue
        End Sub

        Private Shared Function BasicColors() As IEnumerable(Of Color)
            Dim list As New List(Of Color)
            For Each shade In New Integer() {0, 64, 128, 192, 255}
                list.Add(Color.FromArgb(shade, shade, shade))
            Next
            For Each hue In New Integer() {0, 30, 60, 120, 180, 210, 240, 270, 300, 330}
                For Each lightness In New Double() {0.25, 0.4, 0.55, 0.75}
                    list.Add(FromHsl(hue, 1.0, lightness))
                Next
            Next
            Return list
        End Function
        Private Shared Function WebColors(system As Boolean) As IEnumerable(Of Color)
            Return [Enum].GetValues(GetType(KnownColor)).Cast(Of KnownColor)().Select(Function(k) Color.FromKnownColor(k)).
                Where(Function(c) c.IsSystemColor = system AndAlso c.A = 255)
        End Function
        Private Shared Function FromHsl(h As Double, s As Double, l As Double) As Color
            Dim c = (1 - Math.Abs(2 * l - 1)) * s
            Dim x = c * (1 - Math.Abs((h / 60) Mod 2 - 1))
            Dim m = l - c / 2
            Dim r, g, b As Double
            Select Case CInt(Math.Floor(h / 60))
                Case 0 : r = c : g = x
                Case 1 : r = x : g = c
                Case 2 : g = c : b = x
                Case 3 : g = x : b = c
                Case 4 : r = x : b = c
                Case Else : r = c : b = x
            End Select
            Return Color.FromArgb(CInt((r + m) * 255), CInt((g + m) * 255), CInt((b + m) * 255))
        End Function

        Private Sub AddPage(title As String, colors As IEnumerable(Of Color))
            Dim flow As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoScroll = True}
            For Each c In colors
                Dim swatch As New Button() With {.BackColor = c, .Size = New Size(22, 22), .FlatStyle = FlatStyle.Flat, .Margin = New Padding(2), .Tag = c}
                swatch.FlatAppearance.BorderColor = Color.Gray
                AddHandler swatch.Click, Sub(s, e) SelectedColor = DirectCast(DirectCast(s, Control).Tag, Color)
                AddHandler swatch.DoubleClick, Sub() RaiseEvent OkButtonClicked(Me, EventArgs.Empty)
                flow.Controls.Add(swatch)
            Next
            Dim page As New TabPage(title)
            page.Controls.Add(flow)
            _tabs.TabPages.Add(page)
        End Sub

        Private Sub LoadCustomColors()
            Dim args As New CustomColorsEventArgs()
            RaiseEvent CustomColorsConfigLocationNeeded(Me, args)
            If String.IsNullOrEmpty(args.ConfigFilename) OrElse String.IsNullOrEmpty(args.ConfigLocation) Then Return
            _configFile = Path.Combine(args.ConfigLocation, args.ConfigFilename)
            Try
                If File.Exists(_configFile) Then _custom = File.ReadAllLines(_configFile).Select(Function(line) Integer.Parse(line)).ToArray()
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is FormatException
            End Try
        End Sub

        Private Sub PickCustom(sender As Object, e As EventArgs)
            Using dialog As New System.Windows.Forms.ColorDialog() With {.Color = SelectedColor, .FullOpen = True, .CustomColors = _custom}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                SelectedColor = dialog.Color
                _custom = dialog.CustomColors
            End Using
            If _configFile Is Nothing Then Return
            Try
                File.WriteAllLines(_configFile, _custom.Select(Function(i) i.ToString()))
            Catch ex As IOException
            End Try
        End Sub
    End Class

    ''' <summary>The colour dialog: a selector over OK and Cancel.</summary>
    Public Class RadColorDialogForm
        Inherits Form
        Public ReadOnly Property RadColorSelector As New RadColorSelector() With {.Dock = DockStyle.Fill}
        Public Property ShowBasicColors As Boolean = True
        Public Property ShowWebColors As Boolean = True
        Public Property ShowSystemColors As Boolean = True
        ''' <summary>
        ''' ShowProfessionalColors, AllowColorPickFromScreen and ActiveMode are only stored in this
        ''' stub and change nothing about the dialog. In Telerik's dialog they control the
        ''' Professional tab, the screen colour picker and the tab the dialog opens on.
        ''' </summary>
        Public Property ShowProfessionalColors As Boolean = True
        Public Property ShowHEXColorValue As Boolean = True
        Public Property ShowCustomColors As Boolean = True
        Public Property AllowColorPickFromScreen As Boolean = True
        Public Property ActiveMode As ColorPickerActiveMode
        Public Sub New()
            Text = "Colors"
            Size = New Size(480, 380)
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            StartPosition = FormStartPosition.CenterParent
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange(New Control() {cancel, ok})
            Controls.Add(RadColorSelector)
            Controls.Add(buttons)
            AcceptButton = ok
            CancelButton = cancel
            AddHandler RadColorSelector.OkButtonClicked, Sub() DialogResult = DialogResult.OK
        End Sub
        Public Property SelectedColor As Color
            Get
                Return RadColorSelector.SelectedColor
            End Get
            Set(value As Color)
                RadColorSelector.SelectedColor = value
            End Set
        End Property
        Public Property OldColor As Color
            Get
                Return RadColorSelector.OldColor
            End Get
            Set(value As Color)
                RadColorSelector.OldColor = value
            End Set
        End Property
        Protected Overrides Sub OnLoad(e As EventArgs)
            RadColorSelector.Build(Me)
            MyBase.OnLoad(e)
        End Sub
    End Class
End Namespace

Namespace Global.Telerik.WinControls.UI
    Public Class RadColorDialog
        Public ReadOnly Property ColorDialogForm As New RadColorDialogForm()
    End Class

    Public Class RadColorBoxElement
        Inherits LightVisualElement
        Friend Sub New(box As HostedTextBoxBase)
            TextBoxItem = New RadTextBoxItem(box)
        End Sub
        Public ReadOnly Property ColorBox As New LightVisualElement()
        Public ReadOnly Property ColorDialog As New RadColorDialog()
        Public ReadOnly Property TextBoxItem As RadTextBoxItem
    End Class

    ''' <summary>A colour's name in a text box, its swatch, and a button that opens the colour dialog.</summary>
    Public Class RadColorBox
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize
        Private ReadOnly _text As New HostedTextBoxBase() With {.Dock = DockStyle.Fill}
        Private ReadOnly _swatch As New Panel() With {.Dock = DockStyle.Left, .Width = 22, .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly _button As New Button() With {.Dock = DockStyle.Right, .Width = 26, .Text = "..."}
        Private _value As Color = Color.Empty
        Public Event ValueChanged As EventHandler
        Public Sub New()
            Controls.Add(_text)
            Controls.Add(_swatch)
            Controls.Add(_button)
            Height = 24
            ColorBoxElement = New RadColorBoxElement(_text)
            AddHandler _button.Click, AddressOf OpenDialog
            AddHandler _text.Leave, Sub() ParseText()
            AddHandler _text.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then ParseText()
        End Sub
        ''' <summary>
        ''' ThemeName is only stored here. Setting it on a Telerik control applies the named theme.
        ''' </summary>
        Public Property ThemeName As String
        Public ReadOnly Property ColorBoxElement As RadColorBoxElement
        Public Property Value As Color
            Get
                Return _value
            End Get
            Set(v As Color)
                Dim changed = v <> _value
                _value = v
                _swatch.BackColor = v
                _text.Text = If(v.IsNamedColor, v.Name, String.Format("#{0:X2}{1:X2}{2:X2}", v.R, v.G, v.B))
                If changed Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Private Sub ParseText()
            Dim t = _text.Text.Trim()
            Try
                Dim c = If(t.StartsWith("#"), ColorTranslator.FromHtml(t), Color.FromName(t))
                If c.IsKnownColor OrElse t.StartsWith("#") Then Value = c Else Value = _value
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException
                Value = _value
            End Try
        End Sub
        Private Sub OpenDialog(sender As Object, e As EventArgs)
            Dim dialog = ColorBoxElement.ColorDialog.ColorDialogForm
            dialog.OldColor = _value
            dialog.SelectedColor = _value
            If dialog.ShowDialog(FindForm()) = DialogResult.OK Then Value = dialog.SelectedColor
        End Sub
        ''' <summary>
        ''' BeginInit and EndInit are empty here, so nothing waits for EndInit. Telerik's controls
        ''' use this pair to hold back layout while the designer sets properties.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
