' Stand-in for RadImageEditor and RadImageEditorElement of Telerik.WinControls.UI and the dialogs of
' Telerik.WinControls.UI.ImageEditor.Dialogs: a picture with undo and redo, a command list (open,
' save, resize, canvas, crop, rotate, corners, hue, saturation, contrast, invert, blur, sharpen, text),
' a zoom bar, and the picture operations the program calls.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Telerik.WinControls
Imports Telerik.WinControls.UI.ImageEditor.Dialogs

Namespace Global.Telerik.WinControls.UI
    Public Enum ShapeType
        Rectangle
        Ellipse
        Line
        FreeFormShape
    End Enum

    Public Class ImageEditorCanvasElement
        Inherits LightVisualElement
        Public Property BackgroundImage As Image
    End Class
    Public Class ImageEditorCommandsElement
        Inherits LightVisualElement
        Public ReadOnly Property CommandsStackElement As New RadElement()
    End Class
    Public Class RadTrackBarElement
        Inherits LightVisualElement
        Private _value As Integer = 10
        Public Event ValueChanged As EventHandler
        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(v As Integer)
                ' The value is clamped to a fixed range of 1 to 40 here, and this stub has no
                ' Minimum or Maximum to change it, unlike the Telerik RadTrackBarElement, whose
                ' range is set through its Minimum and Maximum properties.
                v = Math.Max(1, Math.Min(40, v))
                If v = _value Then Return
                _value = v
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class
    Public Class TrackBarBodyElement
        Inherits LightVisualElement
    End Class
    Public Class ImageEditorZoomElement
        Inherits LightVisualElement
        Public ReadOnly Property TrackBar As New RadTrackBarElement()
    End Class

    Public Class ImageEditorDialogFactory
        Public Overridable Function CreateDialog(type As Type, imageEditorElement As RadImageEditorElement) As ImageEditorBaseDialog
            Return DirectCast(Activator.CreateInstance(type, imageEditorElement), ImageEditorBaseDialog)
        End Function
    End Class

    ''' <summary>The picture, its undo and redo states, its commands and its operations.</summary>
    Public Class RadImageEditorElement
        Inherits LightVisualElement
        Private _bitmap As Bitmap
        Private ReadOnly _undo As New Stack(Of Bitmap)
        Private ReadOnly _redo As New Stack(Of Bitmap)
        Friend Event BitmapChanged As EventHandler

        Public Sub New()
            Dim commands = CommandsElement.CommandsStackElement.Children
            commands.Add(New RadMenuHeaderItem() With {.Text = "File"})
            AddCommand("Open...", AddressOf OpenFromFile)
            AddCommand("Save As...", AddressOf SaveToFile)
            AddCommand("Undo", Sub() Undo())
            AddCommand("Redo", Sub() Redo())
            commands.Add(New RadMenuHeaderItem() With {.Text = "Transform"})
            AddCommand("Resize...", Sub() ShowDialog(GetType(ResizeDialog)))
            AddCommand("Canvas Size...", Sub() ShowDialog(GetType(CanvasSizeDialog)))
            AddCommand("Crop...", Sub() ShowDialog(GetType(CropDialog)))
            AddCommand("Rotate Right", Sub() Apply(Sub() RotateFlip(RotateFlipType.Rotate90FlipNone)))
            AddCommand("Rotate Left", Sub() Apply(Sub() RotateFlip(RotateFlipType.Rotate270FlipNone)))
            AddCommand("Flip Horizontal", Sub() Apply(Sub() RotateFlip(RotateFlipType.RotateNoneFlipX)))
            AddCommand("Flip Vertical", Sub() Apply(Sub() RotateFlip(RotateFlipType.RotateNoneFlipY)))
            AddCommand("Round Corners...", Sub() ShowDialog(GetType(RoundCornersDialog)))
            commands.Add(New RadMenuHeaderItem() With {.Text = "Adjust"})
            AddCommand("Hue...", Sub() ShowDialog(GetType(HueDialog)))
            AddCommand("Saturation...", Sub() ShowDialog(GetType(SaturationDialog)))
            AddCommand("Contrast and Brightness...", Sub() ShowDialog(GetType(ContrastAndBrightnessDialog)))
            AddCommand("Invert Colors", Sub() Apply(Sub() InvertColors()))
            commands.Add(New RadMenuHeaderItem() With {.Text = "Effects"})
            AddCommand("Blur...", Sub() ShowDialog(GetType(BlurDialog)))
            AddCommand("Sharpen...", Sub() ShowDialog(GetType(SharpenDialog)))
            commands.Add(New RadMenuHeaderItem() With {.Text = "Draw"})
            AddCommand("Text...", Sub() ShowDialog(GetType(DrawTextDialog)))
        End Sub
        Private Sub AddCommand(text As String, action As Action)
            Dim item As New RadMenuItem() With {.Text = text}
            AddHandler item.Click, Sub() If _bitmap IsNot Nothing OrElse text = "Open..." Then action()
            CommandsElement.CommandsStackElement.Children.Add(item)
        End Sub

        Public ReadOnly Property CanvasElement As New ImageEditorCanvasElement()
        Public ReadOnly Property CommandsElement As New ImageEditorCommandsElement()
        Public ReadOnly Property ZoomElement As New ImageEditorZoomElement()
        Public Property CommandsElementWidth As Integer = 170
        Public Property ZoomElementHeight As Integer = 34
        Public Property DialogFactory As New ImageEditorDialogFactory()
        Public ReadOnly Property CurrentBitmap As Bitmap
            Get
                Return _bitmap
            End Get
        End Property

        Private Sub SetBitmap(value As Bitmap)
            _bitmap = value
            RaiseEvent BitmapChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Replaces the picture; disposeOldState also forgets the undo and redo states.</summary>
        Protected Sub SetNewBitmap(bitmap As Bitmap, disposeOldState As Boolean)
            If disposeOldState Then
                _undo.Clear()
                _redo.Clear()
            End If
            SetBitmap(bitmap)
        End Sub
        Friend Sub Replace(bitmap As Bitmap)
            SetNewBitmap(bitmap, False)
        End Sub

        Private Sub Apply(action As Action)
            SaveState()
            action()
        End Sub
        Private Sub ShowDialog(type As Type)
            Using dialog = DialogFactory.CreateDialog(type, Me)
                dialog.ShowDialog(HostControl)
            End Using
        End Sub
        Private Sub OpenFromFile()
            Using dialog As New OpenFileDialog() With {.Filter = "Images|*.bmp;*.emf;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf"}
                If dialog.ShowDialog(HostControl) = DialogResult.OK Then OpenImage(dialog.FileName)
            End Using
        End Sub
        Private Sub SaveToFile()
            Using dialog As New SaveFileDialog() With {.Filter = "PNG|*.png|JPEG|*.jpg|Bitmap|*.bmp|GIF|*.gif|TIFF|*.tif"}
                If dialog.ShowDialog(HostControl) = DialogResult.OK Then SaveImage(dialog.FileName)
            End Using
        End Sub

        Public Overridable Sub OpenImage(bitmap As Bitmap)
            SetNewBitmap(bitmap, True)
        End Sub
        Public Overridable Sub OpenImage(fileName As String)
            Using image = System.Drawing.Image.FromFile(fileName)
                OpenImage(New Bitmap(image))
            End Using
        End Sub
        Public Overridable Sub SaveImage(fileName As String)
            Dim format As ImageFormat = ImageFormat.Png
            Select Case IO.Path.GetExtension(fileName).ToLowerInvariant()
                Case ".jpg", ".jpeg" : format = ImageFormat.Jpeg
                Case ".bmp" : format = ImageFormat.Bmp
                Case ".gif" : format = ImageFormat.Gif
                Case ".tif", ".tiff" : format = ImageFormat.Tiff
            End Select
            _bitmap.Save(fileName, format)
        End Sub
        Public Overridable Sub SaveState()
            If _bitmap Is Nothing Then Return
            _undo.Push(New Bitmap(_bitmap))
            _redo.Clear()
        End Sub
        Public Overridable Sub Undo()
            If _undo.Count = 0 Then Return
            _redo.Push(_bitmap)
            SetBitmap(_undo.Pop())
        End Sub
        Public Overridable Sub Redo()
            If _redo.Count = 0 Then Return
            _undo.Push(_bitmap)
            SetBitmap(_redo.Pop())
        End Sub

        Private Function Draw(width As Integer, height As Integer, background As Color, paint As Action(Of Graphics)) As Bitmap
            Dim result As New Bitmap(Math.Max(1, width), Math.Max(1, height), PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(result)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                If background <> Color.Empty Then g.Clear(background)
                paint(g)
            End Using
            Return result
        End Function

        Public Overridable Sub Resize(width As Integer, height As Integer)
            SetBitmap(Draw(width, height, Color.Empty, Sub(g) g.DrawImage(_bitmap, 0, 0, width, height)))
        End Sub
        Public Overridable Sub ResizeCanvas(width As Integer, height As Integer, imageAlignment As ContentAlignment, background As Color)
            Dim x = 0, y = 0
            Dim dx = width - _bitmap.Width, dy = height - _bitmap.Height
            Select Case imageAlignment
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter : x = dx \ 2
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight : x = dx
            End Select
            Select Case imageAlignment
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight : y = dy \ 2
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight : y = dy
            End Select
            SetBitmap(Draw(width, height, background, Sub(g) g.DrawImage(_bitmap, x, y, _bitmap.Width, _bitmap.Height)))
        End Sub
        Public Overridable Sub Crop(rect As Rectangle)
            rect.Intersect(New Rectangle(Point.Empty, _bitmap.Size))
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
            SetBitmap(Draw(rect.Width, rect.Height, Color.Empty, Sub(g) g.DrawImage(_bitmap, New Rectangle(0, 0, rect.Width, rect.Height), rect, GraphicsUnit.Pixel)))
        End Sub
        Public Overridable Sub RotateFlip(rotateFlipType As RotateFlipType)
            Dim result As New Bitmap(_bitmap)
            result.RotateFlip(rotateFlipType)
            SetBitmap(result)
        End Sub
        Public Overridable Sub RoundCorners(cornerRadius As Integer, background As Color, borderThickness As Integer, borderColor As Color)
            Dim w = _bitmap.Width, h = _bitmap.Height
            Dim r = Math.Max(1, Math.Min(cornerRadius, Math.Min(w, h) \ 2))
            Using path As New GraphicsPath()
                path.AddArc(0, 0, 2 * r, 2 * r, 180, 90)
                path.AddArc(w - 2 * r - 1, 0, 2 * r, 2 * r, 270, 90)
                path.AddArc(w - 2 * r - 1, h - 2 * r - 1, 2 * r, 2 * r, 0, 90)
                path.AddArc(0, h - 2 * r - 1, 2 * r, 2 * r, 90, 90)
                path.CloseFigure()
                SetBitmap(Draw(w, h, background, Sub(g)
                                                     g.SetClip(path)
                                                     g.DrawImage(_bitmap, 0, 0, w, h)
                                                     g.ResetClip()
                                                     If borderThickness > 0 Then
                                                         Using pen As New Pen(borderColor, borderThickness)
                                                             g.DrawPath(pen, path)
                                                         End Using
                                                     End If
                                                 End Sub))
            End Using
        End Sub

        Private Sub ApplyMatrix(m As Single()())
            Using attributes As New ImageAttributes()
                attributes.SetColorMatrix(New ColorMatrix(m))
                Dim w = _bitmap.Width, h = _bitmap.Height
                SetBitmap(Draw(w, h, Color.Empty, Sub(g) g.DrawImage(_bitmap, New Rectangle(0, 0, w, h), 0, 0, w, h, GraphicsUnit.Pixel, attributes)))
            End Using
        End Sub
        Private Shared Function Matrix(rows As Single(,), offset As Single) As Single()()
            Dim m(4)() As Single
            For i = 0 To 4
                m(i) = New Single(4) {}
            Next
            For i = 0 To 2
                For j = 0 To 2
                    m(i)(j) = rows(i, j)
                Next
                m(4)(i) = offset
            Next
            m(3)(3) = 1
            m(4)(4) = 1
            Return m
        End Function
        Public Overridable Sub InvertColors()
            ApplyMatrix(Matrix(New Single(,) {{-1, 0, 0}, {0, -1, 0}, {0, 0, -1}}, 1))
        End Sub
        ''' <summary>Contrast and brightness run from -100 to 100; 0 leaves the picture as it is.</summary>
        Public Overridable Sub SetContrastAndBrightness(contrast As Integer, brightness As Integer)
            Dim c = CSng((100 + contrast) / 100.0)
            ApplyMatrix(Matrix(New Single(,) {{c, 0, 0}, {0, c, 0}, {0, 0, c}}, CSng(0.5 * (1 - c) + brightness / 100.0)))
        End Sub
        ''' <summary>Saturation runs from -100 (grey) to 100 (double); 0 leaves the picture as it is.</summary>
        Public Overridable Sub SetSaturation(saturation As Integer)
            Dim s = CSng(Math.Max(0, 1 + saturation / 100.0))
            Dim r = 0.3086F * (1 - s), g = 0.6094F * (1 - s), b = 0.082F * (1 - s)
            ApplyMatrix(Matrix(New Single(,) {{r + s, r, r}, {g, g + s, g}, {b, b, b + s}}, 0))
        End Sub
        ''' <summary>Turns the hues by the given degrees.</summary>
        Public Overridable Sub SetHue(hue As Integer)
            Dim a = hue * Math.PI / 180, cosA = Math.Cos(a), sinA = Math.Sin(a)
            Dim k = (1 - cosA) / 3, q = Math.Sqrt(1 / 3.0) * sinA
            Dim p = CSng(cosA + k), m = CSng(k - q), n = CSng(k + q)
            ApplyMatrix(Matrix(New Single(,) {{p, n, m}, {m, p, n}, {n, m, p}}, 0))
        End Sub

        Private Shared Function Pixels(b As Bitmap) As Integer()
            Dim data = b.LockBits(New Rectangle(Point.Empty, b.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim result(b.Width * b.Height - 1) As Integer
            Marshal.Copy(data.Scan0, result, 0, result.Length)
            b.UnlockBits(data)
            Return result
        End Function
        Private Shared Function FromPixels(width As Integer, height As Integer, values As Integer()) As Bitmap
            Dim b As New Bitmap(width, height, PixelFormat.Format32bppArgb)
            Dim data = b.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Marshal.Copy(values, 0, data.Scan0, values.Length)
            b.UnlockBits(data)
            Return b
        End Function
        ''' <summary>A box blur of the given radius, run across and then down.</summary>
        Private Shared Function BoxBlur(src As Integer(), w As Integer, h As Integer, radius As Integer) As Integer()
            Dim pass = Function(input As Integer(), horizontal As Boolean) As Integer()
                           Dim output(input.Length - 1) As Integer
                           Dim lines = If(horizontal, h, w), length = If(horizontal, w, h)
                           For line = 0 To lines - 1
                               For i = 0 To length - 1
                                   Dim sa = 0, sr = 0, sg = 0, sb = 0, count = 0
                                   For j = Math.Max(0, i - radius) To Math.Min(length - 1, i + radius)
                                       Dim v = input(If(horizontal, line * w + j, j * w + line))
                                       sa += (v >> 24) And 255 : sr += (v >> 16) And 255 : sg += (v >> 8) And 255 : sb += v And 255
                                       count += 1
                                   Next
                                   output(If(horizontal, line * w + i, i * w + line)) = ((sa \ count) << 24) Or ((sr \ count) << 16) Or ((sg \ count) << 8) Or (sb \ count)
                               Next
                           Next
                           Return output
                       End Function
            Return pass(pass(src, True), False)
        End Function
        Public Overridable Sub Blur(bias As Integer)
            Dim w = _bitmap.Width, h = _bitmap.Height
            SetBitmap(FromPixels(w, h, BoxBlur(Pixels(_bitmap), w, h, Math.Max(1, bias))))
        End Sub
        ''' <summary>Unsharp masking: each channel moves away from its blurred value by the strength.</summary>
        Public Overridable Sub Sharpen(strength As Double)
            Dim w = _bitmap.Width, h = _bitmap.Height
            Dim src = Pixels(_bitmap)
            Dim soft = BoxBlur(src, w, h, 1)
            Dim result(src.Length - 1) As Integer
            For i = 0 To src.Length - 1
                Dim v = src(i)
                Dim value = v And &HFF000000
                For shift = 0 To 16 Step 8
                    Dim a = (v >> shift) And 255, b = (soft(i) >> shift) And 255
                    value = value Or (CInt(Math.Max(0, Math.Min(255, a + strength * (a - b)))) << shift)
                Next
                result(i) = value
            Next
            SetBitmap(FromPixels(w, h, result))
        End Sub
        Public Overridable Sub DrawString(text As String, fontSize As Integer, foreColor As Color, x As Integer, y As Integer, angle As Integer)
            SetBitmap(Draw(_bitmap.Width, _bitmap.Height, Color.Empty, Sub(g)
                                                                            g.DrawImage(_bitmap, 0, 0, _bitmap.Width, _bitmap.Height)
                                                                            g.TranslateTransform(x, y)
                                                                            g.RotateTransform(angle)
                                                                            Using font As New Font(FontFamily.GenericSansSerif, Math.Max(1, fontSize), GraphicsUnit.Pixel), brush As New SolidBrush(foreColor)
                                                                                g.DrawString(text, font, brush, 0, 0)
                                                                            End Using
                                                                        End Sub))
        End Sub
        Public Overridable Sub DrawShape(shape As GraphicsPath, fill As Color, stroke As Color, borderThickness As Integer, shapeType As ShapeType?)
            SetBitmap(Draw(_bitmap.Width, _bitmap.Height, Color.Empty, Sub(g)
                                                                            g.DrawImage(_bitmap, 0, 0, _bitmap.Width, _bitmap.Height)
                                                                            If fill.A > 0 Then
                                                                                Using brush As New SolidBrush(fill)
                                                                                    g.FillPath(brush, shape)
                                                                                End Using
                                                                            End If
                                                                            If borderThickness > 0 Then
                                                                                Using pen As New Pen(stroke, borderThickness)
                                                                                    g.DrawPath(pen, shape)
                                                                                End Using
                                                                            End If
                                                                        End Sub))
        End Sub
    End Class

    ''' <summary>Commands on the left, the zoomed picture in the middle, the zoom bar below.</summary>
    Public Class RadImageEditor
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize
        Private ReadOnly _canvas As New CanvasPanel() With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.WhiteSmoke}
        Private ReadOnly _commands As New FlowLayoutPanel() With {.Dock = DockStyle.Left, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Private ReadOnly _zoom As New TrackBar() With {.Dock = DockStyle.Bottom, .Minimum = 1, .Maximum = 40, .Value = 10, .TickFrequency = 5}
        Private _element As RadImageEditorElement
        Private ReadOnly _zoomBody As New TrackBarBodyElement()
        Public Event ScreenTipNeeded As ScreenTipNeededEventHandler
        Public Event ToolTipTextNeeded As ToolTipTextNeededEventHandler

        Private Class CanvasPanel
            Inherits Panel
            Public Sub New()
                DoubleBuffered = True
                ResizeRedraw = True
            End Sub
        End Class

        Public Sub New()
            Controls.Add(_canvas)
            Controls.Add(_commands)
            Controls.Add(_zoom)
            AddHandler _canvas.Paint, AddressOf PaintCanvas
        End Sub
        ''' <summary>
        ''' ThemeName only stores the string in this stub and changes nothing about how the editor
        ''' looks, unlike Telerik controls, where setting ThemeName applies the named theme to the
        ''' control.
        ''' </summary>
        Public Property ThemeName As String
        Public ReadOnly Property ImageEditorElement As RadImageEditorElement
            Get
                If _element Is Nothing Then
                    _element = CreateImageEditorElement()
                    _element.HostControl = Me
                    _element.Size = Size
                    _commands.Width = _element.CommandsElementWidth
                    _zoom.Height = _element.ZoomElementHeight
                    For Each item In _element.CommandsElement.CommandsStackElement.Children.OfType(Of RadItem)()
                        Dim c As Control
                        If TypeOf item Is RadMenuHeaderItem Then
                            c = New Label() With {.AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Margin = New Padding(3, 8, 3, 2)}
                        Else
                            Dim b As New Button() With {.Width = _element.CommandsElementWidth - 24, .FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft}
                            b.FlatAppearance.BorderSize = 0
                            Dim clicked = item
                            AddHandler b.Click, Sub() clicked.PerformClick()
                            c = b
                        End If
                        _commands.Controls.Add(c)
                        item.Attach(c)
                        item.AskScreenTipOnHover(c, Sub(e) RaiseEvent ScreenTipNeeded(Me, e))
                    Next
                    _zoomBody.AskScreenTipOnHover(_zoom, Sub(e) RaiseEvent ScreenTipNeeded(Me, e))
                    AddHandler _element.BitmapChanged, Sub() UpdateCanvas()
                    AddHandler _element.ZoomElement.TrackBar.ValueChanged, Sub()
                                                                                _zoom.Value = _element.ZoomElement.TrackBar.Value
                                                                                UpdateCanvas()
                                                                            End Sub
                    AddHandler _zoom.ValueChanged, Sub() _element.ZoomElement.TrackBar.Value = _zoom.Value
                End If
                Return _element
            End Get
        End Property
        Protected Overridable Function CreateImageEditorElement() As RadImageEditorElement
            Return New RadImageEditorElement()
        End Function
        Public Property CurrentBitmap As Bitmap
            Get
                Return ImageEditorElement.CurrentBitmap
            End Get
            Set(value As Bitmap)
                ImageEditorElement.Replace(value)
            End Set
        End Property

        Private ReadOnly Property Zoom As Single
            Get
                Return ImageEditorElement.ZoomElement.TrackBar.Value / 10.0F
            End Get
        End Property
        Private Sub UpdateCanvas()
            Dim b = ImageEditorElement.CurrentBitmap
            _canvas.AutoScrollMinSize = If(b Is Nothing, Size.Empty, New Size(CInt(b.Width * Zoom), CInt(b.Height * Zoom)))
            _canvas.Invalidate()
        End Sub
        Private Sub PaintCanvas(sender As Object, e As PaintEventArgs)
            Dim background = ImageEditorElement.CanvasElement.BackgroundImage
            If background IsNot Nothing Then
                Using brush As New TextureBrush(background)
                    e.Graphics.FillRectangle(brush, _canvas.ClientRectangle)
                End Using
            End If
            Dim b = ImageEditorElement.CurrentBitmap
            If b Is Nothing Then Return
            Dim w = CInt(b.Width * Zoom), h = CInt(b.Height * Zoom)
            Dim x = Math.Max(0, (_canvas.ClientSize.Width - w) \ 2) + _canvas.AutoScrollPosition.X
            Dim y = Math.Max(0, (_canvas.ClientSize.Height - h) \ 2) + _canvas.AutoScrollPosition.Y
            e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            e.Graphics.DrawImage(b, x, y, w, h)
        End Sub
        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            If _element IsNot Nothing Then _element.Size = Size
        End Sub
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Dim unused = ImageEditorElement
        End Sub
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace Global.Telerik.WinControls.UI.ImageEditor.Dialogs
    ''' <summary>A dialog of labelled numbers (first control: the panel that holds them) over OK and Cancel.</summary>
    Public Class ImageEditorBaseDialog
        Inherits Form
        Protected ReadOnly Element As RadImageEditorElement
        Protected ReadOnly Fields As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8), .AutoSize = True}
        Public Sub New(imageEditorElement As RadImageEditorElement)
            Element = imageEditorElement
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
            Dim cancel As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange(New Control() {cancel, ok})
            Controls.Add(Fields)
            Controls.Add(buttons)
            AcceptButton = ok
            CancelButton = cancel
        End Sub
        Protected Function AddNumber(caption As String, minimum As Decimal, maximum As Decimal, value As Decimal) As NumericUpDown
            Dim box As New NumericUpDown() With {.Minimum = minimum, .Maximum = maximum, .Value = Math.Max(minimum, Math.Min(maximum, value)), .Width = 90}
            Fields.Controls.Add(New Label() With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
            Fields.Controls.Add(box)
            Return box
        End Function
        Protected Function AddColor(caption As String, value As Color) As Button
            Dim b As New Button() With {.BackColor = value, .Width = 90, .FlatStyle = FlatStyle.Flat}
            AddHandler b.Click, Sub()
                                    Using dialog As New System.Windows.Forms.ColorDialog() With {.Color = b.BackColor}
                                        If dialog.ShowDialog(Me) = DialogResult.OK Then b.BackColor = dialog.Color
                                    End Using
                                End Sub
            Fields.Controls.Add(New Label() With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
            Fields.Controls.Add(b)
            Return b
        End Function
        ''' <summary>Saves the state, then applies the dialog's operation.</summary>
        Protected Overridable Sub Apply()
        End Sub
        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            If DialogResult = DialogResult.OK Then
                Element.SaveState()
                Apply()
            End If
        End Sub
    End Class

    Public Class ResizeDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _width, _height As NumericUpDown
        Private ReadOnly _aspect As New RadCheckBox() With {.Name = "radCheckBoxAspectRation", .Text = "Keep aspect ratio", .AutoSize = True}
        Private _updating As Boolean
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Resize"
            Dim b = imageEditorElement.CurrentBitmap
            _width = AddNumber("Width", 1, 20000, b.Width)
            _height = AddNumber("Height", 1, 20000, b.Height)
            Fields.Controls.Add(_aspect)
            Fields.SetColumnSpan(_aspect, 2)
            AddHandler _width.ValueChanged, Sub() Follow(_width, _height, CDec(b.Height / b.Width))
            AddHandler _height.ValueChanged, Sub() Follow(_height, _width, CDec(b.Width / b.Height))
        End Sub
        Private Sub Follow(source As NumericUpDown, target As NumericUpDown, ratio As Decimal)
            If _updating OrElse Not _aspect.Checked Then Return
            _updating = True
            target.Value = Math.Max(target.Minimum, Math.Min(target.Maximum, Math.Round(source.Value * ratio)))
            _updating = False
        End Sub
        Protected Overrides Sub Apply()
            Element.Resize(CInt(_width.Value), CInt(_height.Value))
        End Sub
    End Class

    Public Class CanvasSizeDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _width, _height As NumericUpDown
        Private ReadOnly _background As Button
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Canvas Size"
            _width = AddNumber("Width", 1, 20000, imageEditorElement.CurrentBitmap.Width)
            _height = AddNumber("Height", 1, 20000, imageEditorElement.CurrentBitmap.Height)
            _background = AddColor("Background", Color.White)
        End Sub
        Protected Overrides Sub Apply()
            Element.ResizeCanvas(CInt(_width.Value), CInt(_height.Value), ContentAlignment.MiddleCenter, _background.BackColor)
        End Sub
    End Class

    Public Class CropDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _x, _y, _width, _height As NumericUpDown
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Crop"
            Dim b = imageEditorElement.CurrentBitmap
            _x = AddNumber("Left", 0, b.Width - 1, 0)
            _y = AddNumber("Top", 0, b.Height - 1, 0)
            _width = AddNumber("Width", 1, b.Width, b.Width)
            _height = AddNumber("Height", 1, b.Height, b.Height)
        End Sub
        Protected Overrides Sub Apply()
            Element.Crop(New Rectangle(CInt(_x.Value), CInt(_y.Value), CInt(_width.Value), CInt(_height.Value)))
        End Sub
    End Class

    Public Class RoundCornersDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _radius, _thickness As NumericUpDown
        Private ReadOnly _background, _border As Button
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Round Corners"
            _radius = AddNumber("Corner radius", 1, 1000, 20)
            _background = AddColor("Background", Color.White)
            _thickness = AddNumber("Border thickness", 0, 100, 0)
            _border = AddColor("Border color", Color.Black)
        End Sub
        Protected Overrides Sub Apply()
            Element.RoundCorners(CInt(_radius.Value), _background.BackColor, CInt(_thickness.Value), _border.BackColor)
        End Sub
    End Class

    Public Class HueDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _hue As NumericUpDown
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Hue"
            _hue = AddNumber("Hue (degrees)", -180, 180, 0)
        End Sub
        Protected Overrides Sub Apply()
            Element.SetHue(CInt(_hue.Value))
        End Sub
    End Class

    Public Class SaturationDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _saturation As NumericUpDown
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Saturation"
            _saturation = AddNumber("Saturation", -100, 100, 0)
        End Sub
        Protected Overrides Sub Apply()
            Element.SetSaturation(CInt(_saturation.Value))
        End Sub
    End Class

    Public Class ContrastAndBrightnessDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _contrast, _brightness As NumericUpDown
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Contrast and Brightness"
            _contrast = AddNumber("Contrast", -100, 100, 0)
            _brightness = AddNumber("Brightness", -100, 100, 0)
        End Sub
        Protected Overrides Sub Apply()
            Element.SetContrastAndBrightness(CInt(_contrast.Value), CInt(_brightness.Value))
        End Sub
    End Class

    Public Class BlurDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _bias As NumericUpDown
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Blur"
            _bias = AddNumber("Radius", 1, 50, 2)
        End Sub
        Protected Overrides Sub Apply()
            Element.Blur(CInt(_bias.Value))
        End Sub
    End Class

    Public Class SharpenDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _strength As NumericUpDown
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Sharpen"
            _strength = AddNumber("Strength", 0, 10, 1)
            _strength.DecimalPlaces = 1
            _strength.Increment = 0.1D
        End Sub
        Protected Overrides Sub Apply()
            Element.Sharpen(CDbl(_strength.Value))
        End Sub
    End Class

    Public Class DrawTextDialog
        Inherits ImageEditorBaseDialog
        Private ReadOnly _text As New TextBox() With {.Width = 180}
        Private ReadOnly _size, _x, _y, _angle As NumericUpDown
        Private ReadOnly _color As Button
        Public Sub New(imageEditorElement As RadImageEditorElement)
            MyBase.New(imageEditorElement)
            Text = "Draw Text"
            Fields.Controls.Add(New Label() With {.Text = "Text", .AutoSize = True, .Anchor = AnchorStyles.Left})
            Fields.Controls.Add(_text)
            _size = AddNumber("Font size", 1, 1000, 24)
            _color = AddColor("Color", Color.Black)
            _x = AddNumber("Left", 0, imageEditorElement.CurrentBitmap.Width, 0)
            _y = AddNumber("Top", 0, imageEditorElement.CurrentBitmap.Height, 0)
            _angle = AddNumber("Angle", -360, 360, 0)
        End Sub
        Protected Overrides Sub Apply()
            If _text.Text.Length > 0 Then Element.DrawString(_text.Text, CInt(_size.Value), _color.BackColor, CInt(_x.Value), CInt(_y.Value), CInt(_angle.Value))
        End Sub
    End Class
End Namespace
