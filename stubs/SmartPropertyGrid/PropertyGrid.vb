' Stands in for VisualHint.SmartPropertyGrid (the property grid library): the grid control.
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Global.VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' Shows root categories, sub-categories and properties bound to objects by name, one row each, and edits the
    ''' selected row's value in place. An accepted edit is written to the object and OnPropertyChanged is raised.
    ''' </summary>
    Public Class PropertyGrid
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        <Flags>
        Public Enum EllipsisModes
            None = 0
            EllipsisOnLabels = 1
            EllipsisOnValues = 2
        End Enum

        <Flags>
        Public Enum ToolTipModes
            None = 0
            ToolTipsOnLabels = 1
            ToolTipsOnValues = 2
            ToolTipsOnValuesAndLabels = 3
        End Enum

        Public Enum ValueNotValidBehaviorModes
            None
            IgnoreAndRestore
        End Enum

        Public Event PropertyExpanded As EventHandler(Of PropertyExpandedEventArgs)

        Private Shared ReadOnly Feels As New Dictionary(Of String, PropertyFeel)(StringComparer.OrdinalIgnoreCase)

        Private ReadOnly _roots As New List(Of [Property])
        Private ReadOnly _rows As New List(Of [Property])
        Private ReadOnly _tops As New List(Of Integer)
        Private ReadOnly _area As RowsArea
        Private ReadOnly _scroll As VScrollBar
        Private ReadOnly _comments As CommentsPane
        Private _layoutDirty As Boolean = True
        Private _totalHeight As Integer
        Private _updating As Integer
        Private _selected As [Property]
        Private _editor As Control
        Private _generation As Integer
        Private _lastSelectedPath As String
        Private _drawManager As LightColorDrawManager
        Private _verticalMargin As Integer = 4
        Private ReadOnly _tip As New ToolTip

        Public Sub New()
            _area = New RowsArea(Me) With {.Dock = DockStyle.Fill}
            _scroll = New VScrollBar With {.Dock = DockStyle.Right, .Minimum = 0, .SmallChange = 16}
            _comments = New CommentsPane(Me) With {.Dock = DockStyle.Bottom, .Height = 60}
            _area.Controls.Add(_scroll)
            Controls.Add(_area)
            Controls.Add(_comments)
            AddHandler _scroll.ValueChanged, Sub() ScrollChanged()
        End Sub

#Region "Appearance"
        Public Property CommentsBackColor As Color = Color.White
        Public Property EllipsisMode As EllipsisModes = EllipsisModes.EllipsisOnLabels Or EllipsisModes.EllipsisOnValues
        Public Property GridBackColor As Color = Color.White
        Public Property GridColor As Color = Color.FromArgb(240, 240, 240)
        Public Property GridForeColor As Color = SystemColors.ControlText
        Public Property HighlightedTextColor As Color = SystemColors.HighlightText
        Public Property ImageList As ImageList
        Public Property PropertyLabelBackColor As Color = Color.White
        Public Property PropertyValueBackColor As Color = Color.White
        Public Property SelectedBackColor As Color = SystemColors.Highlight
        Public Property SelectedNotFocusedBackColor As Color = SystemColors.ControlDark
        Public Property ShowAdditionalIndentation As Boolean
        Public Property ToolTipMode As ToolTipModes
        Public Property ValueNotValidBehaviorMode As ValueNotValidBehaviorModes = ValueNotValidBehaviorModes.IgnoreAndRestore

        Public ReadOnly Property GlobalTextMargin As Integer
            Get
                Return 6
            End Get
        End Property

        Public ReadOnly Property GridContainsFocus As Boolean
            Get
                Return ContainsFocus
            End Get
        End Property

        Public Property CommentsHeight As Integer
            Get
                Return _comments.Height
            End Get
            Set(value As Integer)
                _comments.Height = value
            End Set
        End Property

        Public Property CommentsVisibility As Boolean
            Get
                Return _comments.Visible
            End Get
            Set(value As Boolean)
                _comments.Visible = value
            End Set
        End Property

        Public Property PropertyVerticalMargin As Integer
            Get
                Return _verticalMargin
            End Get
            Set(value As Integer)
                _verticalMargin = value
                MarkDirty()
            End Set
        End Property

        Public Property DrawManager As LightColorDrawManager
            Get
                Return _drawManager
            End Get
            Set(value As LightColorDrawManager)
                _drawManager = value
                If value IsNot Nothing Then value.Grid = Me
                Invalidate(True)
            End Set
        End Property

        Public Function TransformRectIfRTL(rect As Rectangle) As Rectangle
            If RightToLeft <> RightToLeft.Yes Then Return rect
            Return New Rectangle(RowsWidth - rect.Right, rect.Y, rect.Width, rect.Height)
        End Function
#End Region

#Region "Building"
        Public Function GetRegisteredFeel(name As String) As PropertyFeel
            SyncLock Feels
                Dim feel As PropertyFeel = Nothing
                If Not Feels.TryGetValue(name, feel) Then
                    feel = New PropertyFeel(name.ToLowerInvariant())
                    Feels.Add(name, feel)
                End If
                Return feel
            End SyncLock
        End Function

        Public Function AppendRootCategory(id As Integer, text As String) As PropertyEnumerator
            Return Append(Nothing, New [Property](Me, RowKind.RootCategory, id, text))
        End Function

        Public Function AppendSubCategory(parent As PropertyEnumerator, id As Integer, text As String) As PropertyEnumerator
            Return Append(parent, New [Property](Me, RowKind.SubCategory, id, text))
        End Function

        Public Function AppendProperty(parent As PropertyEnumerator, id As Integer, label As String, target As Object, propertyName As String, comment As String) As PropertyEnumerator
            Dim p As New [Property](Me, RowKind.Item, id, label) With {.Target = target, .Name = propertyName, .Comment = If(comment, String.Empty)}
            If target IsNot Nothing Then
                p.Descriptor = TypeDescriptor.GetProperties(target)(propertyName)
                If p.Descriptor Is Nothing Then p.Info = target.GetType().GetProperty(propertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            End If
            p.Value = New PropertyValue(p)
            Return Append(parent, p)
        End Function

        Private Function Append(parent As PropertyEnumerator, p As [Property]) As PropertyEnumerator
            Dim parentProp = If(parent Is Nothing, Nothing, parent.Property)
            p.ParentProperty = parentProp
            p.Siblings = If(parentProp Is Nothing, _roots, parentProp.Children)
            p.Siblings.Add(p)
            MarkDirty()
            Return New PropertyEnumerator(p.Siblings, p.Siblings.Count - 1)
        End Function

        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
            If _updating = 0 Then
                MarkDirty()
                If _selected Is Nothing AndAlso _lastSelectedPath IsNot Nothing Then
                    Dim again = AllProperties(_roots).FirstOrDefault(Function(p) PathOf(p) = _lastSelectedPath)
                    If again IsNot Nothing AndAlso IsVisibleRow(again) Then SelectRow(again, False)
                End If
            End If
        End Sub

        Public Sub Clear()
            If _selected IsNot Nothing Then _lastSelectedPath = PathOf(_selected)
            RemoveEditor()
            _selected = Nothing
            _roots.Clear()
            _generation += 1
            MarkDirty()
            _comments.Invalidate()
        End Sub

        Public ReadOnly Property FirstProperty As PropertyEnumerator
            Get
                Return New PropertyEnumerator(_roots, 0)
            End Get
        End Property

        Public Function FindProperty(id As Integer) As PropertyEnumerator
            Dim p = AllProperties(_roots).FirstOrDefault(Function(x) x.Id = id)
            Return If(p Is Nothing, Nothing, p.GetEnumerator())
        End Function

        Public Sub EnableProperty(propEnum As PropertyEnumerator, enable As Boolean)
            Dim p = propEnum.Property
            If p Is Nothing OrElse p.Enabled = enable Then Return
            p.Enabled = enable
            If _selected IsNot Nothing AndAlso (_selected Is p OrElse AllProperties(p.Children).Contains(_selected)) Then RefreshInPlaceCtrl()
            _area.Invalidate()
        End Sub

        Public Sub ExpandProperty(propEnum As PropertyEnumerator, expand As Boolean)
            Dim p = propEnum.Property
            If p Is Nothing Then Return
            p.Expanded = expand
            MarkDirty()
            OnPropertyExpanded(New PropertyExpandedEventArgs(p.GetEnumerator()))
        End Sub

        Public Sub ExpandAllProperties(expand As Boolean)
            For Each p In AllProperties(_roots)
                p.Expanded = expand
            Next
            MarkDirty()
        End Sub

        ''' <summary>Re-reads the selected row's value into its in-place editor.</summary>
        Public Sub RefreshInPlaceCtrl()
            Dim hadFocus = _editor IsNot Nothing AndAlso _editor.ContainsFocus
            RemoveEditor()
            ShowEditor(hadFocus)
            _area.Invalidate()
        End Sub

        Public Overrides Sub Refresh()
            MarkDirty()
            MyBase.Refresh()
        End Sub
#End Region

#Region "Events"
        ''' <summary>
        ''' These handlers have empty bodies in this stub, and the stub declares no PropertyChanged,
        ''' PropertySelected, PropertyButtonClicked, PropertyUpDown or InPlaceCtrlVisible event. A
        ''' commit, selection, button click, up-down press or newly shown editor therefore reaches
        ''' only a subclass that overrides the matching method. The library's grid, unlike this
        ''' stub, also raises a public event for each of these.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyButtonClicked(e As PropertyButtonClickedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyUpDown(e As PropertyUpDownEventArgs)
        End Sub

        Protected Overridable Sub OnPropertySelected(e As PropertySelectedEventArgs)
        End Sub

        Protected Overridable Sub OnInPlaceCtrlVisible(e As InPlaceCtrlVisibleEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyExpanded(e As PropertyExpandedEventArgs)
            RaiseEvent PropertyExpanded(Me, e)
        End Sub
#End Region

#Region "Editing (called by the in-place editors)"
        Friend Function CommitText(p As [Property], text As String) As Boolean
            Dim value As Object = Nothing
            If Not p.Value.TryParse(text, value) Then
                Refuse(p)
                Return False
            End If
            Return CommitValue(p, value)
        End Function

        ''' <summary>Validates the value, writes it to the bound object and raises OnPropertyChanged.</summary>
        Friend Function CommitValue(p As [Property], value As Object) As Boolean
            For Each validator In p.GetValidators()
                Dim check = validator.CreateValidator()
                If check IsNot Nothing AndAlso Not check.Check(value) Then
                    Refuse(p)
                    Return False
                End If
            Next
            Dim old As Object = Nothing
            Try
                old = p.Value.GetValue()
            Catch ex As Exception
            End Try
            If Object.Equals(old, value) Then Return True
            Try
                If value IsNot Nothing AndAlso Not p.Value.ValueType.IsInstanceOfType(value) AndAlso TypeOf value Is IConvertible Then
                    value = Convert.ChangeType(value, If(Nullable.GetUnderlyingType(p.Value.ValueType), p.Value.ValueType), Globalization.CultureInfo.CurrentCulture)
                End If
                p.Value.SetValue(value)
            Catch ex As Exception When TypeOf ex Is Reflection.TargetInvocationException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Refuse(p)
                Return False
            End Try
            _area.Invalidate()
            OnPropertyChanged(New PropertyChangedEventArgs(p.GetEnumerator()))
            Return True
        End Function

        Private Sub Refuse(p As [Property])
            System.Media.SystemSounds.Beep.Play()
            If p Is _selected Then BeginInvokeIfPossible(AddressOf RefreshInPlaceCtrl)
        End Sub

        Friend Sub RaiseButtonClicked(p As [Property])
            OnPropertyButtonClicked(New PropertyButtonClickedEventArgs(p.GetEnumerator()))
            ' The row shows the value that the button's editor wrote to the object.
            If p Is _selected Then RefreshInPlaceCtrl() Else _area.Invalidate()
        End Sub

        Friend Function RaiseUpDown(p As [Property], button As PropertyUpDownEventArgs.UpDownButtons, text As String) As String
            Dim e As New PropertyUpDownEventArgs(p.GetEnumerator(), button, text)
            OnPropertyUpDown(e)
            ' A numeric value the handler leaves as it was steps by one.
            Dim before, after As Decimal
            If Decimal.TryParse(text, before) AndAlso Decimal.TryParse(e.Value, after) AndAlso after = before Then
                Return CStr(before + If(button = PropertyUpDownEventArgs.UpDownButtons.Up, 1, -1))
            End If
            Return e.Value
        End Function

        Private Sub BeginInvokeIfPossible(action As Action)
            If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(action) Else action()
        End Sub
#End Region

#Region "Rows and selection"
        Friend ReadOnly Property SelectedRow As [Property]
            Get
                Return _selected
            End Get
        End Property

        Friend ReadOnly Property InPlaceCtrl As Control
            Get
                Return _editor
            End Get
        End Property

        Friend ReadOnly Property RowHeight As Integer
            Get
                Return Font.Height + _verticalMargin
            End Get
        End Property

        Friend ReadOnly Property LabelColumnWidth As Integer
            Get
                Return Math.Max(60, CInt(RowsWidth * 0.45))
            End Get
        End Property

        Private ReadOnly Property RowsWidth As Integer
            Get
                Return _area.ClientSize.Width - If(_scroll.Visible, _scroll.Width, 0)
            End Get
        End Property

        Friend Function Indent(p As [Property]) As Integer
            Return p.Depth * 14 + If(ShowAdditionalIndentation, 4, 0)
        End Function

        Friend Function TextLeft(p As [Property]) As Integer
            Dim x = Indent(p) + 16
            If p.ImageIndex >= 0 AndAlso ImageList IsNot Nothing AndAlso p.ImageIndex < ImageList.Images.Count Then x += ImageList.ImageSize.Width + 3
            Return x
        End Function

        Private Shared Function AllProperties(list As List(Of [Property])) As IEnumerable(Of [Property])
            Return list.SelectMany(Function(p) {p}.Concat(AllProperties(p.Children)))
        End Function

        Private Shared Function PathOf(p As [Property]) As String
            Return If(p.ParentProperty Is Nothing, String.Empty, PathOf(p.ParentProperty) & "/") & p.Id & ":" & p.DisplayName
        End Function

        Private Function IsVisibleRow(p As [Property]) As Boolean
            Dim parent = p.ParentProperty
            While parent IsNot Nothing
                If Not parent.Expanded Then Return False
                parent = parent.ParentProperty
            End While
            Return True
        End Function

        Private Sub MarkDirty()
            _layoutDirty = True
            If _updating = 0 Then
                EnsureLayout()
                _area.Invalidate()
            End If
        End Sub

        Private Sub EnsureLayout()
            If Not _layoutDirty OrElse _updating > 0 Then Return
            _layoutDirty = False
            _rows.Clear()
            _tops.Clear()
            Dim y = 0
            AddRows(_roots, y)
            _totalHeight = y
            If _selected IsNot Nothing AndAlso Not _rows.Contains(_selected) Then
                RemoveEditor()
                _selected = Nothing
            End If
            Dim visible = Math.Max(1, _area.ClientSize.Height)
            _scroll.Maximum = Math.Max(0, _totalHeight)
            _scroll.LargeChange = visible
            _scroll.Visible = _totalHeight > visible
            If _scroll.Value > Math.Max(0, _totalHeight - visible) Then _scroll.Value = Math.Max(0, _totalHeight - visible)
            PlaceEditor()
        End Sub

        Private Sub AddRows(list As List(Of [Property]), ByRef y As Integer)
            For Each p In list
                _rows.Add(p)
                _tops.Add(y)
                y += RowHeightOf(p)
                If p.Expanded Then AddRows(p.Children, y)
            Next
        End Sub

        Friend Function RowHeightOf(p As [Property]) As Integer
            Return RowHeight * Math.Max(1, p.HeightMultiplier)
        End Function

        Private Function RowBounds(index As Integer) As Rectangle
            Return New Rectangle(0, _tops(index) - _scroll.Value, RowsWidth, RowHeightOf(_rows(index)))
        End Function

        Private Function ValueBounds(index As Integer) As Rectangle
            Dim r = RowBounds(index)
            Dim x = LabelColumnWidth + 1
            Return New Rectangle(x, r.Y, Math.Max(0, r.Right - x), r.Height - 1)
        End Function

        Private Sub ScrollChanged()
            PlaceEditor()
            _area.Invalidate()
        End Sub

        Friend Sub SelectRow(p As [Property], focusEditor As Boolean)
            If p Is _selected Then Return
            Dim path = PathOf(p)
            Dim generation = _generation
            FlushEditor()
            If generation <> _generation Then
                ' The commit rebuilt the grid: find the clicked row again.
                EnsureLayout()
                p = _rows.FirstOrDefault(Function(x) PathOf(x) = path)
                If p Is Nothing Then Return
            End If
            RemoveEditor()
            _selected = p
            _lastSelectedPath = path
            _area.Invalidate()
            _comments.Invalidate()
            OnPropertySelected(New PropertySelectedEventArgs(p.GetEnumerator()))
            ShowEditor(focusEditor)
        End Sub

        Private Sub FlushEditor()
            Dim editor = TryCast(_editor, IInPlace)
            If editor IsNot Nothing Then editor.Flush()
        End Sub

        Private Sub RemoveEditor()
            Dim old = _editor
            If old Is Nothing Then Return
            _editor = Nothing
            DirectCast(old, IInPlace).Detach()
            _area.Controls.Remove(old)
            BeginInvokeIfPossible(AddressOf old.Dispose)
        End Sub

        Private Sub ShowEditor(focusEditor As Boolean)
            Dim p = _selected
            If p Is Nothing OrElse p.Kind <> RowKind.Item OrElse Not p.IsEnabled OrElse p.Value Is Nothing Then Return
            Dim ctl As Control
            Dim editor As UITypeEditor = Nothing
            If p.Descriptor IsNot Nothing Then editor = TryCast(p.Descriptor.GetEditor(GetType(UITypeEditor)), UITypeEditor)
            Select Case p.FeelName
                Case "checkbox" : ctl = New PropInPlaceCheckbox(Me, p)
                Case "radiobutton" : ctl = New PropInPlaceRadioButton(Me, p)
                Case "editupdown" : ctl = New PropInPlaceUpDown(Me, p)
                Case "editbutton" : ctl = New PropInPlaceButton(Me, p)
                Case "list" : ctl = New PropInPlaceList(Me, p)
                Case "multilineedit" : ctl = New PropInPlaceTextbox(Me, p, True)
                Case Else
                    If editor IsNot Nothing AndAlso editor.GetEditStyle(p.Value.Context) <> UITypeEditorEditStyle.None Then
                        ctl = New PropInPlaceUITypeEditor(Me, p, editor)
                    ElseIf p.Value.GetPossibleValues() IsNot Nothing AndAlso Not p.Value.IsReadOnly Then
                        ctl = New PropInPlaceList(Me, p)
                    Else
                        ctl = New PropInPlaceTextbox(Me, p, False)
                    End If
            End Select
            ctl.Font = Font
            ctl.BackColor = PropertyValueBackColor
            ctl.ForeColor = GridForeColor
            _editor = ctl
            PlaceEditor()
            _area.Controls.Add(ctl)
            ctl.BringToFront()
            OnInPlaceCtrlVisible(New InPlaceCtrlVisibleEventArgs(p.GetEnumerator(), ctl))
            If focusEditor Then DirectCast(ctl, IInPlace).FocusEditor()
        End Sub

        Private Sub PlaceEditor()
            If _editor Is Nothing OrElse _layoutDirty Then Return
            Dim index = _rows.IndexOf(_selected)
            If index < 0 Then Return
            _editor.Bounds = ValueBounds(index)
        End Sub

        Private Function RowIndexAt(y As Integer) As Integer
            EnsureLayout()
            Dim docY = y + _scroll.Value
            For i = 0 To _rows.Count - 1
                If docY >= _tops(i) AndAlso docY < _tops(i) + RowHeightOf(_rows(i)) Then Return i
            Next
            Return -1
        End Function

        Friend Sub AreaMouseDown(e As MouseEventArgs)
            _area.Focus()
            Dim index = RowIndexAt(e.Y)
            If index < 0 Then Return
            Dim p = _rows(index)
            Dim r = RowBounds(index)
            Dim sign = p.GetSignRect(r, Nothing)
            sign.Inflate(3, 3)
            If p.Children.Count > 0 AndAlso (sign.Contains(e.Location) OrElse (p.Kind <> RowKind.Item AndAlso e.Clicks > 1)) Then
                ExpandProperty(p.GetEnumerator(), Not p.Expanded)
            End If
            SelectRow(p, True)
            If _editor IsNot Nothing AndAlso _selected Is p AndAlso _editor.Bounds.Contains(e.Location) Then
                DirectCast(_editor, IInPlace).ClickAt(New Point(e.X - _editor.Left, e.Y - _editor.Top))
            End If
        End Sub

        Friend Sub AreaKeyDown(e As KeyEventArgs)
            EnsureLayout()
            If _rows.Count = 0 Then Return
            Dim index = _rows.IndexOf(_selected)
            Select Case e.KeyCode
                Case Keys.Down : index = Math.Min(_rows.Count - 1, index + 1)
                Case Keys.Up : index = Math.Max(0, index - 1)
                Case Keys.Left, Keys.Right
                    If _selected IsNot Nothing AndAlso _selected.Children.Count > 0 Then ExpandProperty(_selected.GetEnumerator(), e.KeyCode = Keys.Right)
                    Return
                Case Else : Return
            End Select
            SelectRow(_rows(index), False)
            ScrollIntoView(index)
            e.Handled = True
        End Sub

        Private Sub ScrollIntoView(index As Integer)
            Dim top = _tops(index)
            Dim bottom = top + RowHeightOf(_rows(index))
            If top < _scroll.Value Then
                _scroll.Value = top
            ElseIf bottom > _scroll.Value + _area.ClientSize.Height Then
                _scroll.Value = Math.Min(Math.Max(0, _totalHeight - _area.ClientSize.Height), bottom - _area.ClientSize.Height)
            End If
        End Sub

        ''' <summary>Shows a label's or value's whole text as a tip, as ToolTipMode asks.</summary>
        Friend Sub AreaMouseMove(e As MouseEventArgs)
            Dim tip As String = String.Empty
            Dim index = RowIndexAt(e.Y)
            If index >= 0 Then
                Dim p = _rows(index)
                If e.X < LabelColumnWidth OrElse p.Kind <> RowKind.Item Then
                    If (ToolTipMode And ToolTipModes.ToolTipsOnLabels) <> 0 Then tip = p.DisplayName
                ElseIf (ToolTipMode And ToolTipModes.ToolTipsOnValues) <> 0 Then
                    tip = p.Value.GetDisplayedText()
                End If
            End If
            If _tip.GetToolTip(_area) <> tip Then _tip.SetToolTip(_area, tip)
        End Sub

        Friend Sub AreaMouseWheel(e As MouseEventArgs)
            If Not _scroll.Visible Then Return
            Dim limit = Math.Max(0, _totalHeight - _area.ClientSize.Height)
            _scroll.Value = Math.Max(0, Math.Min(limit, _scroll.Value - Math.Sign(e.Delta) * RowHeight * 3))
        End Sub

        Friend Sub AreaResized()
            _layoutDirty = True
            EnsureLayout()
            _area.Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            MarkDirty()
        End Sub
#End Region

#Region "Painting"
        Friend Sub PaintArea(g As Graphics)
            EnsureLayout()
            Dim width = RowsWidth
            Using back As New SolidBrush(GridBackColor)
                g.FillRectangle(back, 0, 0, width, _area.ClientSize.Height)
            End Using
            Dim labelWidth = LabelColumnWidth
            Using bold As New Font(Font, FontStyle.Bold), linePen As New Pen(GridColor), signPen As New Pen(GridForeColor)
                For i = 0 To _rows.Count - 1
                    Dim r = RowBounds(i)
                    If r.Bottom < 0 Then Continue For
                    If r.Top > _area.ClientSize.Height Then Exit For
                    Dim p = _rows(i)
                    Dim enabled = p.IsEnabled
                    Dim textColor = If(enabled, GridForeColor, SystemColors.GrayText)
                    Dim firstLine As New Rectangle(r.X, r.Y, r.Width, RowHeight)
                    If p.Kind = RowKind.Item Then
                        Dim labelRect As New Rectangle(0, r.Y, labelWidth, r.Height)
                        Using lb As New SolidBrush(PropertyLabelBackColor)
                            g.FillRectangle(lb, TransformRectIfRTL(labelRect))
                        End Using
                        Dim textRect As New Rectangle(TextLeft(p) - 2, r.Y + 1, Math.Max(0, labelWidth - TextLeft(p) + 1), r.Height - 2)
                        If p Is _selected Then
                            Using sb As New SolidBrush(If(ContainsFocus, SelectedBackColor, SelectedNotFocusedBackColor))
                                g.FillRectangle(sb, TransformRectIfRTL(textRect))
                            End Using
                            If ContainsFocus Then textColor = HighlightedTextColor
                        End If
                        Using vb As New SolidBrush(PropertyValueBackColor)
                            g.FillRectangle(vb, TransformRectIfRTL(ValueBounds(i)))
                        End Using
                        DrawLabel(g, p, New Rectangle(TextLeft(p), r.Y, labelWidth - TextLeft(p), RowHeight), p.DisplayName, Font, textColor)
                        If _editor Is Nothing OrElse p IsNot _selected Then PaintValue(g, p, ValueBounds(i), enabled)
                        g.DrawLine(linePen, labelWidth, r.Y, labelWidth, r.Bottom)
                    Else
                        Dim fill = If(p.Kind = RowKind.RootCategory, GridColor, PropertyLabelBackColor)
                        If p Is _selected Then fill = If(ContainsFocus, SelectedBackColor, SelectedNotFocusedBackColor)
                        Using cb As New SolidBrush(fill)
                            g.FillRectangle(cb, TransformRectIfRTL(r))
                        End Using
                        If p Is _selected AndAlso ContainsFocus Then textColor = HighlightedTextColor
                        DrawLabel(g, p, New Rectangle(TextLeft(p), r.Y, r.Width - TextLeft(p), RowHeight), p.DisplayName, bold, textColor)
                    End If
                    If p.Children.Count > 0 Then
                        Dim s = TransformRectIfRTL(p.GetSignRect(firstLine, Nothing))
                        g.DrawRectangle(signPen, s)
                        g.DrawLine(signPen, s.X + 2, s.Y + s.Height \ 2, s.Right - 2, s.Y + s.Height \ 2)
                        If Not p.Expanded Then g.DrawLine(signPen, s.X + s.Width \ 2, s.Y + 2, s.X + s.Width \ 2, s.Bottom - 2)
                    End If
                    g.DrawLine(linePen, 0, r.Bottom - 1, r.Right, r.Bottom - 1)
                Next
            End Using
        End Sub

        Private Sub DrawLabel(g As Graphics, p As [Property], rect As Rectangle, text As String, font As Font, color As Color)
            If p.ImageIndex >= 0 AndAlso ImageList IsNot Nothing AndAlso p.ImageIndex < ImageList.Images.Count Then
                Dim size = ImageList.ImageSize
                g.DrawImage(ImageList.Images(p.ImageIndex), TransformRectIfRTL(New Rectangle(rect.X - size.Width - 3, rect.Y + (rect.Height - size.Height) \ 2, size.Width, size.Height)))
            End If
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
            If RightToLeft = RightToLeft.Yes Then flags = flags Or TextFormatFlags.Right Or TextFormatFlags.RightToLeft
            TextRenderer.DrawText(g, text, font, TransformRectIfRTL(rect), color, flags)
        End Sub

        ''' <summary>Draws a row's value as the editor for its look would show it.</summary>
        Friend Sub PaintValue(g As Graphics, p As [Property], rect As Rectangle, enabled As Boolean)
            Dim color = If(Not enabled, SystemColors.GrayText, If(p.Value.ForeColor.IsEmpty, GridForeColor, p.Value.ForeColor))
            Dim line As New Rectangle(rect.X + 2, rect.Y, rect.Width - 4, RowHeight)
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
            Dim state = If(enabled, ButtonState.Normal, ButtonState.Inactive) Or ButtonState.Flat
            If TypeOf p.Value.Look Is PropertyRadioButtonLook Then
                Dim current As Object = SafeValue(p)
                Dim texts = p.Value.GetDisplayedValues()
                Dim index = p.Value.IndexOfValue(current)
                For i = 0 To texts.Length - 1
                    Dim box As New Rectangle(line.X, line.Y + i * RowHeight + (RowHeight - 13) \ 2, 13, 13)
                    ControlPaint.DrawRadioButton(g, box, state Or If(i = index, ButtonState.Checked, ButtonState.Normal))
                    TextRenderer.DrawText(g, texts(i), Font, New Rectangle(line.X + 18, line.Y + i * RowHeight, line.Width - 18, RowHeight), color, flags)
                Next
            ElseIf TypeOf p.Value.Look Is PropertyCheckboxLook AndAlso p.Value.IsFlags Then
                Dim current = Convert.ToInt64(SafeValue(p))
                Dim texts = p.Value.GetDisplayedValues()
                Dim values = p.Value.GetPossibleValues()
                For i = 0 To Math.Min(texts.Length, values.Length) - 1
                    Dim flag = Convert.ToInt64(values(i))
                    Dim box As New Rectangle(line.X, line.Y + i * RowHeight + (RowHeight - 13) \ 2, 13, 13)
                    ControlPaint.DrawCheckBox(g, box, state Or If(flag <> 0 AndAlso (current And flag) = flag, ButtonState.Checked, ButtonState.Normal))
                    TextRenderer.DrawText(g, texts(i), Font, New Rectangle(line.X + 18, line.Y + i * RowHeight, line.Width - 18, RowHeight), color, flags)
                Next
            ElseIf TypeOf p.Value.Look Is PropertyCheckboxLook Then
                Dim current As Object = SafeValue(p)
                Dim box As New Rectangle(line.X, line.Y + (RowHeight - 13) \ 2, 13, 13)
                ControlPaint.DrawCheckBox(g, box, state Or If(TypeOf current Is Boolean AndAlso CBool(current), ButtonState.Checked, ButtonState.Normal))
                TextRenderer.DrawText(g, p.Value.GetDisplayedText(), Font, New Rectangle(line.X + 18, line.Y, line.Width - 18, RowHeight), color, flags)
            ElseIf TypeOf p.Look Is PropertyMultilineEditLook Then
                TextRenderer.DrawText(g, p.Value.GetDisplayedText(), Font, New Rectangle(rect.X + 2, rect.Y + 2, rect.Width - 4, rect.Height - 4), color, TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
            Else
                Dim current As Object = SafeValue(p)
                If TypeOf current Is Color Then
                    Dim swatch As New Rectangle(line.X, line.Y + (RowHeight - 12) \ 2, 20, 12)
                    Using b As New SolidBrush(CType(current, Color))
                        g.FillRectangle(b, swatch)
                    End Using
                    g.DrawRectangle(Pens.Gray, swatch)
                    line = New Rectangle(line.X + 24, line.Y, Math.Max(0, line.Width - 24), line.Height)
                End If
                TextRenderer.DrawText(g, p.Value.GetDisplayedText(), Font, line, color, flags)
            End If
        End Sub

        Private Shared Function SafeValue(p As [Property]) As Object
            Try
                Return p.Value.GetValue()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Sub PaintComments(g As Graphics, rect As Rectangle)
            Using b As New SolidBrush(CommentsBackColor), pen As New Pen(GridColor)
                g.FillRectangle(b, rect)
                g.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Top)
            End Using
            If _selected Is Nothing Then Return
            Using bold As New Font(Font, FontStyle.Bold)
                Dim titleHeight = bold.Height + 4
                TextRenderer.DrawText(g, _selected.DisplayName, bold, New Rectangle(rect.X + 4, rect.Y + 4, rect.Width - 8, titleHeight), GridForeColor, TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
                TextRenderer.DrawText(g, _selected.Comment, Font, New Rectangle(rect.X + 4, rect.Y + 4 + titleHeight, rect.Width - 8, rect.Height - 8 - titleHeight), GridForeColor, TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix)
            End Using
        End Sub
#End Region

        ''' <summary>The rows' drawing surface.</summary>
        Private Class RowsArea
            Inherits Control

            Private ReadOnly _grid As PropertyGrid

            Public Sub New(grid As PropertyGrid)
                _grid = grid
                DoubleBuffered = True
                SetStyle(ControlStyles.Selectable Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                _grid.PaintArea(e.Graphics)
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                _grid.AreaMouseDown(e)
            End Sub

            Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
                MyBase.OnMouseMove(e)
                _grid.AreaMouseMove(e)
            End Sub

            Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
                MyBase.OnMouseWheel(e)
                _grid.AreaMouseWheel(e)
            End Sub

            Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
                MyBase.OnKeyDown(e)
                _grid.AreaKeyDown(e)
            End Sub

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Select Case keyData
                    Case Keys.Up, Keys.Down, Keys.Left, Keys.Right : Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function

            Protected Overrides Sub OnResize(e As EventArgs)
                MyBase.OnResize(e)
                _grid.AreaResized()
            End Sub

            Protected Overrides Sub OnGotFocus(e As EventArgs)
                MyBase.OnGotFocus(e)
                Invalidate()
            End Sub

            Protected Overrides Sub OnLostFocus(e As EventArgs)
                MyBase.OnLostFocus(e)
                Invalidate()
            End Sub
        End Class

        ''' <summary>The help pane under the rows: the selected row's label and comment.</summary>
        Private Class CommentsPane
            Inherits Control

            Private ReadOnly _grid As PropertyGrid

            Public Sub New(grid As PropertyGrid)
                _grid = grid
                DoubleBuffered = True
                SetStyle(ControlStyles.ResizeRedraw, True)
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                _grid.PaintComments(e.Graphics, ClientRectangle)
            End Sub
        End Class

    End Class

End Namespace
