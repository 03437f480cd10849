' Stand-in for the DevComponents DotNetBar controls (ButtonX, LabelX, PanelEx, PanelDockContainer, DockSite,
' ColorPickerButton; Controls: CheckBoxX, TextBoxX, ComboBoxEx, DataGridViewLabelXColumn; Editors: IntegerInput),
' each built on the nearest Windows Forms control. Written from the program's callers only.

Namespace Global.DevComponents.DotNetBar

    Public Class RoundRectangleShapeDescriptor
        Public Property CornerSize As Integer
        Public Sub New(cornerSize As Integer)
            Me.CornerSize = cornerSize
        End Sub
    End Class

    Public Class ButtonX
        Inherits Button

        Private m_checked As Boolean
        Private m_image As Image
        Private m_pressedImage As Image
        Private m_imagePosition As eImagePosition

        Public Property AutoCheckOnClick As Boolean
        ''' <summary>
        ''' ColorTable, Shape and Style are only stored and never change how this button draws,
        ''' unlike DotNetBar's ButtonX, where they set its colours and look.
        ''' </summary>
        Public Property ColorTable As eButtonColor
        Public Property Shape As Object
        Public Property ShowSubItems As Boolean
        Public Property Style As eDotNetBarStyle

        Public Sub New()
            UseVisualStyleBackColor = True
        End Sub

        ''' <summary>While checked the button shows its PressedImage.</summary>
        Public Property Checked As Boolean
            Get
                Return m_checked
            End Get
            Set(value As Boolean)
                m_checked = value
                ShowImage()
            End Set
        End Property

        Public Shadows Property Image As Image
            Get
                Return m_image
            End Get
            Set(value As Image)
                m_image = value
                ShowImage()
            End Set
        End Property

        Public Property PressedImage As Image
            Get
                Return m_pressedImage
            End Get
            Set(value As Image)
                m_pressedImage = value
                ShowImage()
            End Set
        End Property

        Public Property ImagePosition As eImagePosition
            Get
                Return m_imagePosition
            End Get
            Set(value As eImagePosition)
                m_imagePosition = value
                Select Case value
                    Case eImagePosition.Top : TextImageRelation = TextImageRelation.ImageAboveText
                    Case eImagePosition.Right, eImagePosition.Far : TextImageRelation = TextImageRelation.TextBeforeImage
                    Case Else : TextImageRelation = TextImageRelation.ImageBeforeText
                End Select
            End Set
        End Property

        Private Sub ShowImage()
            MyBase.Image = If(m_checked AndAlso m_pressedImage IsNot Nothing, m_pressedImage, m_image)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            If AutoCheckOnClick Then Checked = Not Checked
            MyBase.OnClick(e)
        End Sub
    End Class

    Public Class LabelX
        Inherits Label

        Private m_alignment As StringAlignment
        Private m_lineAlignment As StringAlignment = StringAlignment.Center

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property ImagePosition As eImagePosition
        Public Property Style As eDotNetBarStyle
        Public Property WordWrap As Boolean

        Public Sub New()
            SetAlign()
        End Sub

        Public Property TextAlignment As StringAlignment
            Get
                Return m_alignment
            End Get
            Set(value As StringAlignment)
                m_alignment = value
                SetAlign()
            End Set
        End Property

        Public Property TextLineAlignment As StringAlignment
            Get
                Return m_lineAlignment
            End Get
            Set(value As StringAlignment)
                m_lineAlignment = value
                SetAlign()
            End Set
        End Property

        Private Sub SetAlign()
            Dim column = CInt(m_alignment), row = CInt(m_lineAlignment)
            TextAlign = CType(CInt(2 ^ (row * 4 + column)), ContentAlignment)
        End Sub
    End Class

    ''' <summary>A panel that paints its background and border from Style.</summary>
    Public Class PanelEx
        Inherits Panel

        Public ReadOnly Property Style As New ItemStyle
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property CanvasColor As Color
        Public Property DisabledBackColor As Color

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            MyBase.OnPaintBackground(e)
            Dim r = ClientRectangle
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Dim c1 = Style.BackColor1.Color, c2 = Style.BackColor2.Color
            If Not c1.IsEmpty Then
                If c2.IsEmpty Then c2 = c1
                Using b As New Drawing2D.LinearGradientBrush(r, c1, c2, Style.GradientAngle)
                    e.Graphics.FillRectangle(b, r)
                End Using
            End If
            If Style.Border = eBorderType.SingleLine Then
                Dim color = If(Style.BorderColor.Color.IsEmpty, SystemColors.ControlDark, Style.BorderColor.Color)
                Using p As New Pen(color)
                    Dim sides = Style.BorderSide
                    If sides And eBorderSide.Left Then e.Graphics.DrawLine(p, 0, 0, 0, r.Bottom - 1)
                    If sides And eBorderSide.Top Then e.Graphics.DrawLine(p, 0, 0, r.Right - 1, 0)
                    If sides And eBorderSide.Right Then e.Graphics.DrawLine(p, r.Right - 1, 0, r.Right - 1, r.Bottom - 1)
                    If sides And eBorderSide.Bottom Then e.Graphics.DrawLine(p, 0, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
                End Using
            End If
        End Sub
    End Class

    Public Class PanelDockContainer
        Inherits PanelEx
    End Class

    Public Class DocumentBaseContainer
    End Class

    Public Class DocumentBarContainer
        Inherits DocumentBaseContainer
        ''' <summary>
        ''' The bar and both sizes are ignored in this stub, unlike DotNetBar, where the container
        ''' holds the bar at that size.
        ''' </summary>
        Public Sub New(bar As Bar, width As Integer, height As Integer)
        End Sub
    End Class

    Public Class DocumentDockContainer
        Inherits DocumentBaseContainer
        Public Sub New()
        End Sub
        Public Sub New(documents As DocumentBaseContainer(), orientation As eOrientation)
        End Sub
    End Class

    ''' <summary>An edge of a form or user control where bars dock.</summary>
    Public Class DockSite
        Inherits Panel
        Public Property DocumentDockContainer As DocumentDockContainer
    End Class

    ''' <summary>A button showing its selected colour; a click opens the colour dialog.</summary>
    Public Class ColorPickerButton
        Inherits Button

        Private m_color As Color = Color.Black

        Public Event SelectedColorChanged As EventHandler

        Public Property AutoExpandOnClick As Boolean
        Public Property ColorTable As eButtonColor
        Public Property SelectedColorImageRectangle As Rectangle
        Public Property Style As eDotNetBarStyle

        Public Property SelectedColor As Color
            Get
                Return m_color
            End Get
            Set(value As Color)
                If value = m_color Then Return
                m_color = value
                Invalidate()
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Every click opens the standard colour dialog, whatever AutoExpandOnClick holds, unlike
        ''' DotNetBar's ColorPickerButton, which opens its own colour drop-down.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Using dialog As New ColorDialog With {.Color = m_color, .FullOpen = True}
                If dialog.ShowDialog(FindForm()) = DialogResult.OK Then SelectedColor = dialog.Color
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r = SelectedColorImageRectangle
            If r.Width <= 0 OrElse r.Height <= 0 Then r = New Rectangle(4, Height - 8, Width - 8, 4)
            If Image IsNot Nothing AndAlso SelectedColorImageRectangle.Width > 0 Then
                r.Offset((Width - Image.Width) \ 2, (Height - Image.Height) \ 2)
            End If
            Using b As New SolidBrush(m_color)
                e.Graphics.FillRectangle(b, r)
            End Using
        End Sub
    End Class

End Namespace

Namespace Global.DevComponents.DotNetBar.Controls

    Public Class CheckBoxX
        Inherits CheckBox
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle
    End Class

    Public Class TextBoxX
        Inherits TextBox
        Public ReadOnly Property Border As New ElementStyle
        Public Property DisabledBackColor As Color
        ''' <summary>
        ''' PreventEnterBeep is only stored and has no effect here, unlike DotNetBar, where it stops
        ''' the beep on Enter.
        ''' </summary>
        Public Property PreventEnterBeep As Boolean
    End Class

    Public Class ComboBoxEx
        Inherits ComboBox

        Public Property Style As eDotNetBarStyle

        ''' <summary>Fills the list with the names of the installed font families.</summary>
        Public Sub LoadFonts()
            Items.Clear()
            For Each family In FontFamily.Families
                Items.Add(family.Name)
            Next
        End Sub
    End Class

    Public Class DataGridViewLabelXColumn
        Inherits DataGridViewTextBoxColumn

        Public Property TextAlignment As StringAlignment
        Public Property WordWrap As Boolean
    End Class

End Namespace

Namespace Global.DevComponents.Editors

    Public Class InputButtonSettings
        Public Property Shortcut As DevComponents.DotNetBar.eShortcut
        Public Property Visible As Boolean
    End Class

    ''' <summary>A whole-number input with optional up/down buttons.</summary>
    Public Class IntegerInput
        Inherits NumericUpDown

        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings
        ''' <summary>
        ''' ShowUpDown is only stored, because the NumericUpDown base always shows its buttons. This
        ''' differs from DotNetBar's IntegerInput, which hides the buttons when ShowUpDown is false.
        ''' </summary>
        Public Property ShowUpDown As Boolean = True

        Public Sub New()
            Minimum = Integer.MinValue
            Maximum = Integer.MaxValue
        End Sub

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Min(Maximum, Math.Max(Minimum, value))
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(Minimum)
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return CInt(Maximum)
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property
    End Class

End Namespace
