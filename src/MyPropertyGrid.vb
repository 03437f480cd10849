' A property grid that shows the properties of one document object at a time and turns edits into
' higher-level events for its host. LoadProperties swaps the shown object: it saves the outgoing
' object's expansion tree into its ElementPropertyExpansion, has the new object fill the grid
' through GetProperties, then restores the new object's saved tree. The m_blockOnExpandedEvent
' flag stops OnPropertyExpanded from re-saving while that rebuild is running. OnPropertyChanged
' reads the changed property's Id and Tag to enable or disable the dimension properties and to
' raise refresh, page-change and exercise-set events. One shared context menu with undo, cut, copy
' and paste is attached to certain in-place editor text boxes, and its handlers act on whichever
' text box was recorded last in the shared m_currentTextBox.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.EventArgs

Public Class MyPropertyGrid
    Inherits VisualHint.SmartPropertyGrid.PropertyGrid

    ''' <summary>
    ''' Raised by OnPropertyChanged when the changed property has no Tag or carries the Refresh tag.
    ''' </summary>
    Event OnDocumentRefresh As EventHandler(Of MyEventArgs)
    Public Sub DoDocumentRefresh()
        RaiseEvent OnDocumentRefresh(Me, New MyEventArgs())
    End Sub

    Event OnChangePage As EventHandler(Of ChangePageEventArgs)
    ''' <summary>
    ''' nextPage is True to move forward and False to move back; OnPropertyChanged passes the
    ''' Boolean value of a ChangePage-tagged property.
    ''' </summary>
    Public Sub DoChangePage(nextPage As Boolean)
        RaiseEvent OnChangePage(Me, New ChangePageEventArgs(nextPage))
    End Sub

    Event OnExerciseSetGenerate As EventHandler(Of MyEventArgs)
    ''' <summary>
    ''' The three exercise-set events are raised only from OnPropertyChanged, each when the changed
    ''' property's Tag string equals the matching PropertyTagEnumeration name.
    ''' </summary>
    Public Sub DoExerciseSetGenerate()
        RaiseEvent OnExerciseSetGenerate(Me, New MyEventArgs())
    End Sub

    Event OnExerciseSetUpdate As EventHandler(Of MyEventArgs)
    Public Sub DoExerciseSetUpdate()
        RaiseEvent OnExerciseSetUpdate(Me, New MyEventArgs())
    End Sub

    Event OnExerciseSetUpdateSecondary As EventHandler(Of MyEventArgs)
    Public Sub DoExerciseSetUpdateSecondary()
        RaiseEvent OnExerciseSetUpdateSecondary(Me, New MyEventArgs())
    End Sub

    ''' <summary>
    ''' Raised from OnPropertyButtonClicked and carries the Id of the property whose button was
    ''' clicked.
    ''' </summary>
    Event OnEdit As EventHandler(Of EditEventArgs)

    ''' <summary>
    ''' The object whose properties are shown; its ElementPropertyExpansion is overwritten whenever
    ''' the grid's expansion state is saved.
    ''' </summary>
    Public Property CurrentObject() As DocObject

    ''' <summary>
    ''' Shared by every grid instance, so it holds the text box of the most recently shown matching
    ''' editor in any grid; all menu handlers act on it.
    ''' </summary>
    Private Shared WithEvents m_currentTextBox As TextBox

    ''' <summary>
    ''' Created once, on the first Setup call in the process, and then reused by every grid.
    ''' </summary>
    Friend Shared WithEvents ContextMenuStrip1 As ContextMenuStrip
    ''' <summary>
    ''' Must run before the grid is used, because it installs the draw manager, colours, image list
    ''' and the shared context menu.
    ''' </summary>
    Public Sub Setup()

        Dim commonFont = System.Drawing.SystemFonts.MessageBoxFont

        ' Keeps the system message-box font's name and style and changes only the size, to 9.75
        ' points.
        Font = New Font(commonFont.Name, 9.75, commonFont.Style)

        DrawManager = New MyLightColorDrawManager()

        ' The DirectCast always succeeds here, since DrawManager was assigned a
        ' MyLightColorDrawManager on the line above.
        With DirectCast(DrawManager, MyLightColorDrawManager)

            Dim gridColor = Color.FromArgb(240, 240, 240)

            ' The grid colors
            .SetCategoryBackgroundColors(Color.White, Color.White)
            .SetSubCategoryBackgroundColors(Color.White, Color.White)
            .UseBoldFontForCategories = True

        End With


        AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi


        ' Runs after Font is set, so DPI scaling applies to the new font and to the margins set
        ' below.
        PerformAutoScale()

        Dock = DockStyle.Fill
        ShowAdditionalIndentation = False
        PropertyVerticalMargin = 7

        GridBackColor = Color.White
        GridForeColor = Color.FromArgb(255, 60, 60, 60)
        GridColor = Color.FromArgb(255, 240, 240, 240)
        PropertyValueBackColor = Color.White
        PropertyLabelBackColor = Color.White
        SelectedBackColor = FormWorkspace.MetroColors.MetroPartColors.BaseColor


        ToolTipMode = ToolTipModes.ToolTipsOnValuesAndLabels
        CommentsVisibility = True
        CommentsHeight = 150
        CommentsBackColor = Color.White
        ValueNotValidBehaviorMode = ValueNotValidBehaviorModes.IgnoreAndRestore

        DoubleBuffered = True

        ' Build the ImageList programatically
        ImageList = New ImageList()
        ImageList.ColorDepth = ColorDepth.Depth32Bit
        ImageList.Images.Add(My.Resources.Table_Edit_16x16_scale_100)
        ImageList.Images.Add(My.Resources.Table_Edit_16x16_scale_100)
        ImageList.Images.Add(My.Resources.Table_Edit_16x16_scale_100)
        ImageList.Images.Add(My.Resources.graphprogressionarc)
        ImageList.Images.Add(My.Resources.graphprogressionreversearc)
        ImageList.Images.Add(My.Resources.graphprogressionascend)
        ImageList.Images.Add(My.Resources.graphprogressiondescend)
        ImageList.Images.Add(My.Resources.graphprogressionrandom)

        ' Only the first grid to call Setup builds the menu; later grids reuse it, so its items
        ' are never added twice.
        If ContextMenuStrip1 Is Nothing Then
            ContextMenuStrip1 = New ContextMenuStrip
            BuildContextMenuStrip()
        End If

    End Sub

    ''' <summary>
    ''' True while the grid is being rebuilt, so expansion events fired by that rebuild do not
    ''' overwrite the saved state with partial data.
    ''' </summary>
    Private m_blockOnExpandedEvent As Boolean

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Passing Nothing saves the outgoing state and empties the grid; any other object is loaded
    ''' fresh, and its own expansion state is then reapplied.
    ''' </summary>
    Public Sub LoadProperties(ByVal docObject As DocObject)

        m_blockOnExpandedEvent = True

        If docObject Is Nothing Then
            If Not CurrentObject Is Nothing Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
            End If
            CurrentObject = Nothing
            Clear()
            Refresh()
        Else

            ' Saving must happen before Clear, because SavePropertyExpansion reads the expansion
            ' state of the properties currently in the grid.
            If Not CurrentObject Is Nothing Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
                CurrentObject = docObject
            Else
                CurrentObject = docObject
            End If

            ' BeginUpdate and EndUpdate wrap the clear, fill and expansion steps, so the grid is
            ' not repainted part-way through.
            MyBase.BeginUpdate()

            ' An ObjectDisposedException from Clear is ignored, so loading still continues on to
            ' GetProperties.
            Try
                MyBase.Clear()
            Catch ex As ObjectDisposedException

            End Try
            Try
                ' The document object adds its own properties to this grid; a
                ' BadImageFormatException is ignored, and expansion is still applied to whatever
                ' was added.
                docObject.GetProperties(Me)
            Catch ex As System.BadImageFormatException
            End Try

            ' Has to follow GetProperties, because it walks the properties that now exist in the
            ' grid.
            ApplyPropertyExpansion(docObject.ElementPropertyExpansion)

            MyBase.EndUpdate()

            m_blockOnExpandedEvent = False

        End If

    End Sub


    ''' <summary>
    ''' Same save-and-switch steps as LoadProperties, but it clears the grid without calling
    ''' GetProperties; when docObject is Nothing, CurrentObject is left as it was.
    ''' </summary>
    Public Sub LoadPropertiesPostUndoRedo(ByVal docObject As DocObject)

        m_blockOnExpandedEvent = True

        If docObject Is Nothing Then
            If Not CurrentObject Is Nothing Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
            End If
            MyBase.Clear()
        Else

            If Not CurrentObject Is Nothing Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
                CurrentObject = docObject
            Else
                CurrentObject = docObject
            End If

            MyBase.BeginUpdate()
            MyBase.Clear()
            ApplyPropertyExpansion(docObject.ElementPropertyExpansion)

            MyBase.EndUpdate()

            m_blockOnExpandedEvent = False

        End If

    End Sub


    ''' <summary>
    ''' Pairs saved top-level items with the grid's top-level properties by position. For example,
    ''' saved [A expanded, B collapsed] against grid A, B expands A, then advances and collapses B.
    ''' An empty saved tree collapses everything and expands only the first property.
    ''' </summary>
    Public Sub ApplyPropertyExpansion(ByVal propertyExpansion As PropertyExpansion)

        ' Here is the PropertyEnumerator obect to start the search
        Dim enumerator As PropertyEnumerator = FirstProperty.GetSiblingEnumerator

        If propertyExpansion.Children.Count = 0 Then
            ExpandAllProperties(False)
            ExpandProperty(enumerator, True)
        Else

            For Each item As PropertyExpansionItem In propertyExpansion.Children
                ApplyPropertyExpansionItem(item, enumerator)
                ' If there are more saved items than grid siblings, the enumerator stops at
                ' RightBound and stays there for the remaining items.
                If enumerator IsNot enumerator.RightBound Then enumerator.MoveNext()
            Next

        End If

    End Sub


    ''' <summary>
    ''' Applies Expanded only when the property at this position has the saved DisplayName. A name
    ''' mismatch skips this level, but the item's children are still matched by position against
    ''' that property's children.
    ''' </summary>
    Public Sub ApplyPropertyExpansionItem(ByVal item As PropertyExpansionItem, ByVal enumerator As PropertyEnumerator)

        If enumerator.Property IsNot Nothing Then
            ' A NullReferenceException while comparing or expanding is ignored, so one bad entry
            ' does not stop the rest of the restore.
            Try
                If enumerator.Property.DisplayName = item.DisplayName Then
                    ExpandProperty(enumerator, item.Expanded)
                End If
            Catch ex As NullReferenceException

            End Try
            If item.Children.Count > 0 Then
                Try
                    ' The children are walked with their own enumerator, so the caller's
                    ' enumerator position is not disturbed.
                    Dim tempenumerator As PropertyEnumerator = enumerator.Children
                    For Each childItem As PropertyExpansionItem In item.Children
                        ApplyPropertyExpansionItem(childItem, tempenumerator)
                        If tempenumerator IsNot tempenumerator.RightBound Then tempenumerator.MoveNext()
                    Next
                Catch ex As NullReferenceException

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces the children of the given object with a snapshot of the whole grid tree and returns
    ''' the same instance. For example, A expanded with children A1 and A2, plus B collapsed, gives
    ''' [A{A1, A2}, B].
    ''' </summary>
    Public Function SavePropertyExpansion(ByVal propertyExpansion As PropertyExpansion) As PropertyExpansion

        ' Here is the PropertyEnumerator object to start the search
        Dim enumerator As PropertyEnumerator = FirstProperty.GetSiblingEnumerator

        ' Cleared first, so repeated saves replace the snapshot instead of adding to it.
        propertyExpansion.Children.Clear()

        While enumerator IsNot enumerator.RightBound

            Dim item As New PropertyExpansionItem

            item.Expanded = enumerator.Property.Expanded
            item.DisplayName = enumerator.Property.DisplayName

            Dim tempEnumerator As PropertyEnumerator = enumerator.Children

            While tempEnumerator IsNot tempEnumerator.RightBound

                AddPropertyExpansion(tempEnumerator, item)
                tempEnumerator.MoveNext()

            End While

            propertyExpansion.Children.Add(item)

            enumerator.MoveNext()

        End While

        Return propertyExpansion

    End Function

    ''' <summary>
    ''' Depth-first: it records this property, recurses into each child, and only then adds the
    ''' finished item to parent, which keeps the sibling order.
    ''' </summary>
    Private Sub AddPropertyExpansion(ByVal enumerator As PropertyEnumerator, ByVal parent As PropertyExpansionItem)

        Dim item As New PropertyExpansionItem

        item.Expanded = enumerator.Property.Expanded
        item.DisplayName = enumerator.Property.DisplayName

        Dim tempEnumerator As PropertyEnumerator = enumerator.Children

        While tempEnumerator IsNot tempEnumerator.RightBound

            AddPropertyExpansion(tempEnumerator, item)
            tempEnumerator.MoveNext()

        End While

        parent.Children.Add(item)

    End Sub

    ''' <summary>
    ''' The grid is made visible and repainted before any events are dispatched.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal e As VisualHint.SmartPropertyGrid.PropertyChangedEventArgs)

        Me.Visible = True
        Me.Refresh()

        ' A True DataType value disables width, height, row count and column count, and False
        ' re-enables them. Each FindProperty can return Nothing when the current object lacks that
        ' property, and such properties are skipped.
        If e.PropertyEnum.Property.Id = PropertyIdEnumeration.DataType Then

            Dim DataType As Boolean = e.PropertyEnum.Property.Value.GetValue

            Dim prop As PropertyEnumerator = Nothing

            prop = MyBase.FindProperty(PropertyIdEnumeration.DimensionsWidth)

            If prop IsNot Nothing Then
                If DataType Then
                    MyBase.EnableProperty(prop, False)
                Else
                    MyBase.EnableProperty(prop, True)
                End If
            End If

            prop = MyBase.FindProperty(PropertyIdEnumeration.DimensionsHeight)

            If prop IsNot Nothing Then
                If DataType Then
                    MyBase.EnableProperty(prop, False)
                Else
                    MyBase.EnableProperty(prop, True)
                End If
            End If

            prop = MyBase.FindProperty(PropertyIdEnumeration.RowCount)

            If prop IsNot Nothing Then
                If DataType Then
                    MyBase.EnableProperty(prop, False)
                Else
                    MyBase.EnableProperty(prop, True)
                End If
            End If

            prop = MyBase.FindProperty(PropertyIdEnumeration.ColumnCount)

            If prop IsNot Nothing Then
                If DataType Then
                    MyBase.EnableProperty(prop, False)
                Else
                    MyBase.EnableProperty(prop, True)
                End If
            End If
        End If

        ' Tags are compared by their string form against the enumeration names. A tag that matches
        ' none of them raises nothing, while an untagged property always triggers a document
        ' refresh.
        If e.PropertyEnum.Property.Tag IsNot Nothing Then
            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetGenerate.ToString Then
                DoExerciseSetGenerate()
            End If

            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetUpdate.ToString Then
                DoExerciseSetUpdate()
            End If

            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetUpdateSecondary.ToString Then
                DoExerciseSetUpdateSecondary()
            End If

            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.Refresh.ToString Then
                DoDocumentRefresh()
            End If

            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ChangePage.ToString Then
                ' The property's value is converted to Boolean to choose the direction.
                Dim PageIsNext As Boolean = e.PropertyEnum.Property.Value.GetValue
                If PageIsNext Then
                    DoChangePage(True)
                Else
                    DoChangePage(False)
                End If
            End If

        Else
            DoDocumentRefresh()
        End If

        ' The base handler runs last, so subscribers to the base change event see the state after
        ' the custom events have fired.
        MyBase.OnPropertyChanged(e)

    End Sub

    Protected Overrides Sub OnPropertyButtonClicked(ByVal e As PropertyButtonClickedEventArgs)

        RaiseEvent OnEdit(Me, New EditEventArgs(e.PropertyEnum.Property.Id))

        MyBase.OnPropertyButtonClicked(e)
    End Sub

    Protected Overrides Sub OnPropertySelected(ByVal e As PropertySelectedEventArgs)

        MyBase.OnPropertySelected(e)
    End Sub

    ''' <summary>
    ''' Every item starts disabled; ContextMenuStrip1_Opening recomputes each item's enabled state
    ''' every time the menu opens.
    ''' </summary>
    Private Shared Sub BuildContextMenuStrip()
        ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {UndoToolStripMenuItem, ToolStripSeparator1, CutToolStripMenuItem, CopyToolStripMenuItem, PasteToolStripMenuItem})
        ContextMenuStrip1.Name = "ContextMenuStrip1"
        ContextMenuStrip1.Size = New System.Drawing.Size(145, 98)

        ' 
        ' UndoToolStripMenuItem
        ' 
        UndoToolStripMenuItem.Enabled = False
        UndoToolStripMenuItem.Image = My.Resources.Undo16
        UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        UndoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        UndoToolStripMenuItem.Text = "&Undo"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)

        ' 
        ' CutToolStripMenuItem
        ' 
        CutToolStripMenuItem.Enabled = False
        CutToolStripMenuItem.Image = My.Resources.Cut16
        CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        CutToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.X
        CutToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        CutToolStripMenuItem.Text = "Cu&t"
        ' 
        ' CopyToolStripMenuItem
        ' 
        CopyToolStripMenuItem.Enabled = False
        CopyToolStripMenuItem.Image = My.Resources.Copy16
        CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        CopyToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.C
        CopyToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        CopyToolStripMenuItem.Text = "&Copy"
        ' 
        ' PasteToolStripMenuItem
        ' 
        PasteToolStripMenuItem.Enabled = False
        PasteToolStripMenuItem.Image = My.Resources.Paste16
        PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        PasteToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.V
        PasteToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        PasteToolStripMenuItem.Text = "&Paste"

    End Sub

    ''' <summary>
    ''' Checkbox and radio-button editors of the listed properties get RealtimeChange. For
    ''' DocumentName, RowSpacingAdjustment and SpellingAnswerLength, the editor's text box is
    ''' recorded in m_currentTextBox and given the shared menu.
    ''' </summary>
    Protected Overrides Sub OnInPlaceCtrlVisible(e As InPlaceCtrlVisibleEventArgs)

        If e.PropertyEnum.Property.Id = PropertyIdEnumeration.Description Or e.PropertyEnum.Property.Id = PropertyIdEnumeration.DataType Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceCheckbox Then
                DirectCast(e.InPlaceCtrl, PropInPlaceCheckbox).RealtimeChange = True
            End If
        ElseIf e.PropertyEnum.Property.Id = PropertyIdEnumeration.SingleSelect Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceRadioButton Then
                DirectCast(e.InPlaceCtrl, PropInPlaceRadioButton).RealtimeChange = True
            End If
        ElseIf e.PropertyEnum.Property.Id = PropertyIdEnumeration.DocumentName Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceTextbox Then
                Dim inPlaceCtrl As PropInPlaceTextbox = e.InPlaceCtrl
                If Not inPlaceCtrl.TextBox Is Nothing Then
                    m_currentTextBox = inPlaceCtrl.TextBox
                    m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                End If
            End If
            If TypeOf e.InPlaceCtrl Is PropInPlaceUITypeEditor Then
                Dim inPlaceCtrl As PropInPlaceUITypeEditor = e.InPlaceCtrl
                If Not inPlaceCtrl.TextBox Is Nothing Then
                    m_currentTextBox = inPlaceCtrl.TextBox
                    m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                End If
            End If
            If TypeOf e.InPlaceCtrl Is PropInPlaceList Then

            End If
        ElseIf e.PropertyEnum.Property.Id = PropertyIdEnumeration.RowSpacingAdjustment Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceButton Then
                Dim inPlaceCtrl As PropInPlaceButton = e.InPlaceCtrl
                If Not inPlaceCtrl.TextBox Is Nothing Then
                    m_currentTextBox = inPlaceCtrl.TextBox
                    m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                End If
            End If
        ElseIf e.PropertyEnum.Property.Id = PropertyIdEnumeration.SpellingAnswerLength Then
            If TypeOf e.InPlaceCtrl Is PropInPlaceUpDown Then
                Dim inPlaceCtrl As PropInPlaceUpDown = e.InPlaceCtrl
                If Not inPlaceCtrl.TextBox Is Nothing Then
                    m_currentTextBox = inPlaceCtrl.TextBox
                    m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                End If
            End If
        End If

        MyBase.OnInPlaceCtrlVisible(e)

    End Sub


    ''' <summary>
    ''' Every user expand or collapse re-saves the whole tree into CurrentObject, unless
    ''' LoadProperties has set the block flag.
    ''' </summary>
    Protected Overrides Sub OnPropertyExpanded(ByVal e As PropertyExpandedEventArgs)

        If Not m_blockOnExpandedEvent Then
            If Not CurrentObject Is Nothing Then
                SavePropertyExpansion(CurrentObject.ElementPropertyExpansion)
            End If
        End If

        MyBase.OnPropertyExpanded(e)

    End Sub

    ''' <summary>
    ''' Steps are 1 for ExerciseCount and 5 for SpellingAnswerLength; other Ids keep incAmount at 0,
    ''' so their value is unchanged. For example, "12" with Up on SpellingAnswerLength becomes 17.
    ''' </summary>
    Protected Overrides Sub OnPropertyUpDown(e As PropertyUpDownEventArgs)
        Dim incAmount As Integer
        Select Case e.PropertyEnum.Property.Id
            Case PropertyIdEnumeration.ExerciseCount
                If e.ButtonPressed = PropertyUpDownEventArgs.UpDownButtons.Up Then
                    incAmount = 1
                Else
                    incAmount = -1
                End If
            Case PropertyIdEnumeration.SpellingAnswerLength
                If e.ButtonPressed = PropertyUpDownEventArgs.UpDownButtons.Up Then
                    incAmount = 5
                Else
                    incAmount = -5
                End If
        End Select
        Dim intCurValue As Integer
        ' Text that does not parse as an integer is left as it is.
        If Integer.TryParse(e.Value, intCurValue) Then
            Dim IncValue = intCurValue + incAmount
            e.Value = IncValue
        End If
        ' The base is called after e.Value is adjusted, so it receives the stepped value.
        MyBase.OnPropertyUpDown(e)
    End Sub

    Private Sub MyPropertyGridCollection_PropertyExpanded(sender As Object, e As PropertyExpandedEventArgs) Handles MyBase.PropertyExpanded

    End Sub

#Region "ContextMenuStrip handling"

    ''' <summary>
    ''' Shared fields are constructed when the type is initialised, so the items already exist when
    ''' BuildContextMenuStrip adds them.
    ''' </summary>
    Friend Shared WithEvents UndoToolStripMenuItem As New ToolStripMenuItem()
    Friend Shared WithEvents ToolStripSeparator1 As New ToolStripSeparator()
    Friend Shared WithEvents CutToolStripMenuItem As New ToolStripMenuItem()
    Friend Shared WithEvents CopyToolStripMenuItem As New ToolStripMenuItem()
    Friend Shared WithEvents PasteToolStripMenuItem As New ToolStripMenuItem()

    ''' <summary>
    ''' Cut and Copy need a selection, Paste needs text on the clipboard, and Undo needs CanUndo.
    ''' With no text box, or a disposed one, every item keeps its previous state.
    ''' </summary>
    Private Shared Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        If m_currentTextBox IsNot Nothing Then

            If Not m_currentTextBox.IsDisposed Then


                If m_currentTextBox.SelectionLength = 0 Then
                    CutToolStripMenuItem.Enabled = False
                    CopyToolStripMenuItem.Enabled = False
                Else
                    CutToolStripMenuItem.Enabled = True
                    CopyToolStripMenuItem.Enabled = True
                End If
                If ClipboardWrapper.ContainsAnyText() Then
                    PasteToolStripMenuItem.Enabled = True
                Else
                    PasteToolStripMenuItem.Enabled = False
                End If


                If m_currentTextBox.CanUndo() Then
                    UndoToolStripMenuItem.Enabled = True
                Else
                    UndoToolStripMenuItem.Enabled = False
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Undo is applied only when the recorded text box reports something to undo.
    ''' </summary>
    Private Shared Sub UndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click

        If m_currentTextBox.CanUndo Then
            m_currentTextBox.Undo()
        End If

    End Sub

    ''' <summary>
    ''' Cut and Copy act on the recorded text box's current selection.
    ''' </summary>
    Private Shared Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        m_currentTextBox.Cut()
    End Sub

    Private Shared Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        m_currentTextBox.Copy()
    End Sub

    Private Shared Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        PasteTextUnformatted()
    End Sub

    ''' <summary>
    ''' Pastes into the selection as plain text. RTF is converted through a temporary RichTextBox,
    ''' and if the RTF is rejected with an ArgumentException it falls back to GetAnyText.
    ''' </summary>
    Private Shared Sub PasteTextUnformatted()

        If m_currentTextBox IsNot Nothing Then
            If ClipboardWrapper.ContainsAnyText Then
                Dim textToPaste As String = String.Empty
                If True = ClipboardWrapper.ContainsRtf() Then

                    Using rtb As New RichTextBox()
                        Try
                            'using the temporary RichTextBox control to convert RTF text to plain text.
                            rtb.Rtf = ClipboardWrapper.GetRtf
                            textToPaste = rtb.Text
                            m_currentTextBox.SelectedText = textToPaste
                        Catch ex As ArgumentException
                            textToPaste = ClipboardWrapper.GetAnyText
                            m_currentTextBox.SelectedText = textToPaste
                        End Try
                    End Using
                Else
                    textToPaste = ClipboardWrapper.GetAnyText
                    m_currentTextBox.SelectedText = textToPaste
                End If
            End If
        End If

    End Sub


#End Region

End Class
