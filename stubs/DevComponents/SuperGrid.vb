' Stand-in for the DevComponents DotNetBar SuperGrid (SuperGridControl, GridPanel, GridColumn, GridRow, GridCell,
' their collections, events and visual styles). The grid holds its rows and cells itself and shows them, for
' viewing and editing, in a Windows Forms DataGridView in virtual mode. Written from the program's callers only.

Imports System.Collections.ObjectModel
Imports DevComponents.DotNetBar.SuperGrid.Style

Namespace Global.DevComponents.DotNetBar.SuperGrid.Style

    Public Enum Alignment
        NotSet
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum
    Public Enum Tbool
        NotSet
        [True]
        [False]
    End Enum
    Public Enum LinePattern
        NotSet = -2
        Inherit = -1
        None = 0
        Solid = 1
        Empty = 2
    End Enum

    Public Class BorderPattern
        Public Property Left As LinePattern
        Public Property Right As LinePattern
        Public Property Top As LinePattern
        Public Property Bottom As LinePattern
    End Class

    Public Class CellVisualStyle
        Public Property Alignment As Alignment
        Public Property ImageAlignment As Alignment
        Public Property Image As Image
        Public Property AllowWrap As Tbool
    End Class

    Public Class CellVisualStyles
        Public ReadOnly Property [Default] As New CellVisualStyle
    End Class

    Public Class GridPanelVisualStyle
        Public Property BorderPattern As BorderPattern
    End Class

    Public Class DefaultVisualStyles
        Public ReadOnly Property CellStyles As New CellVisualStyles
        Public ReadOnly Property GridPanelStyle As New GridPanelVisualStyle
    End Class

End Namespace

Namespace Global.DevComponents.DotNetBar.SuperGrid

    Public Enum ColumnAutoSizeMode
        NotSet
        None
        Fill
    End Enum
    Public Enum ColumnSortMode
        None
        [Single]
        Multiple
    End Enum
    Public Enum RelativeRow
        None
        FirstRow
        LastRow
        InsertRow
    End Enum
    Public Enum RelativeSelection
        None
        Primary
        Row
    End Enum
    Public Enum TabSelection
        Cell
        CellSameRow
        Control
        CurrentCellOnEditEntry
        CurrentDown
        NextCell
    End Enum
    Public Enum TopLeftHeaderSelectBehavior
        NoSelection
        SelectAll
        SelectAllRows
        ZoomAll
    End Enum

    Public Class FilterExprColors
        Public Property SysFunction As Color
    End Class

    ' Editor types named by the columns' EditorType; the grid picks its cell kind from them.
    Public Class GridTextBoxXEditControl
        Inherits DevComponents.DotNetBar.Controls.TextBoxX
    End Class
    Public Class GridCheckBoxXEditControl
        Inherits CheckBox
    End Class
    Public Class GridImageEditControl
        Inherits Control
    End Class
    Public Class GridComboBoxExEditControl
        Inherits DevComponents.DotNetBar.Controls.ComboBoxEx
    End Class
    Public Class GridDoubleInputEditControl
        Inherits Control
        Public Property Increment As Double = 1
        Public Property FreeTextEntryMode As Boolean
    End Class

    Public Class GridElement
    End Class

    Public Class GridColumn
        Inherits GridElement

        Private m_editControl As Control
        Friend Panel As GridPanel

        Public Property Name As String = ""
        Public Property HeaderText As String = ""
        Public Property Width As Integer = 100
        Public Property MinimumWidth As Integer = 5
        Public Property Visible As Boolean = True
        Public Property AllowEdit As Boolean = True
        Public Property AutoSizeMode As ColumnAutoSizeMode
        Public Property ColumnSortMode As ColumnSortMode
        Public Property DefaultNewRowCellValue As Object
        Public Property EditorType As Type = GetType(GridTextBoxXEditControl)
        ''' <summary>
        ''' MarkRowDirtyOnCellValueChange is stored but never read in this stub, so a value change
        ''' never marks its row dirty. In the SuperGrid control, this setting makes an edited cell
        ''' flag its row as changed.
        ''' </summary>
        Public Property MarkRowDirtyOnCellValueChange As Boolean
        Public ReadOnly Property CellStyles As New CellVisualStyles

        ''' <summary>The column's editor, made from EditorType.</summary>
        Public ReadOnly Property EditControl As Control
            Get
                If m_editControl Is Nothing Then m_editControl = CType(Activator.CreateInstance(EditorType), Control)
                Return m_editControl
            End Get
        End Property

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return If(Panel Is Nothing, -1, Panel.Columns.IndexOf(Me))
            End Get
        End Property
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)

        Private ReadOnly m_panel As GridPanel

        Friend Sub New(panel As GridPanel)
            m_panel = panel
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As GridColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.Name = name)
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.Panel = m_panel
            MyBase.InsertItem(index, item)
            m_panel.Grid.ColumnsChanged()
        End Sub
    End Class

    Public Class GridCell
        Inherits GridElement

        Private m_value As Object
        Friend Row As GridRow

        Public ReadOnly Property GridColumn As GridColumn
        Public ReadOnly Property CellStyles As New CellVisualStyles

        Friend Sub New(row As GridRow, column As GridColumn)
            Me.Row = row
            GridColumn = column
        End Sub

        Public Property Value As Object
            Get
                Return m_value
            End Get
            Set(value As Object)
                If Object.Equals(value, m_value) Then Return
                Dim oldValue = m_value
                m_value = value
                Dim grid = Row.Grid
                If grid IsNot Nothing Then grid.OnCellValueChanged(Me, oldValue)
            End Set
        End Property

        Public ReadOnly Property IsValueNull As Boolean
            Get
                Return m_value Is Nothing OrElse TypeOf m_value Is DBNull
            End Get
        End Property

        Public ReadOnly Property GridRow As GridRow
            Get
                Return Row
            End Get
        End Property

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return GridColumn.ColumnIndex
            End Get
        End Property

        Public ReadOnly Property RowIndex As Integer
            Get
                Return Row.Index
            End Get
        End Property

        ''' <summary>Setting it repaints the cell.</summary>
        Public Property EditorDirty As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
                If Row.Grid IsNot Nothing Then Row.Grid.Invalidate(True)
            End Set
        End Property

        ''' <summary>Commits the edit in progress in this cell to its value.</summary>
        Public Sub EndEdit()
            If Row.Grid IsNot Nothing Then Row.Grid.EndEdit(Me)
        End Sub

        Public Overrides Function ToString() As String
            Return If(IsValueNull, "", m_value.ToString())
        End Function
    End Class

    Public Class GridCellCollection
        Inherits Collection(Of GridCell)

        Default Public Overloads ReadOnly Property Item(name As String) As GridCell
            Get
                Return Me.FirstOrDefault(Function(c) c.GridColumn.Name = name)
            End Get
        End Property
    End Class

    Public Class GridRow
        Inherits GridElement

        Private m_height As Integer
        Friend Panel As GridPanel

        Public ReadOnly Property Cells As New GridCellCollection
        Public ReadOnly Property IsInsertRow As Boolean

        Friend ReadOnly Property Grid As SuperGridControl
            Get
                Return If(Panel Is Nothing, Nothing, Panel.Grid)
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(Panel Is Nothing, -1, Panel.Rows.IndexOf(Me))
            End Get
        End Property

        Public Property RowHeight As Integer
            Get
                Return m_height
            End Get
            Set(value As Integer)
                m_height = value
                If Grid IsNot Nothing Then Grid.ShowRowHeight(Me)
            End Set
        End Property

        Public Sub EnsureVisible()
            If Grid IsNot Nothing Then Grid.ShowRow(Index)
        End Sub
    End Class

    ''' <summary>The rows of a panel; adding, removing and clearing show in the grid.</summary>
    Public Class GridItemsCollection
        Inherits Collection(Of GridElement)

        Private ReadOnly m_panel As GridPanel
        Friend Quiet As Boolean

        Friend Sub New(panel As GridPanel)
            m_panel = panel
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridElement)
            CType(item, GridRow).Panel = m_panel
            MyBase.InsertItem(index, item)
            If Not Quiet Then m_panel.Grid.RowInserted(index, CType(item, GridRow))
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            CType(Me(index), GridRow).Panel = Nothing
            MyBase.RemoveItem(index)
            If Not Quiet Then m_panel.Grid.RowRemoved(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each row As GridRow In Me
                row.Panel = Nothing
            Next
            MyBase.ClearItems()
            m_panel.Grid.RowsCleared()
        End Sub
    End Class

    Public Class SelectedElementCollection
        Inherits List(Of GridElement)
    End Class

    Public Class GridPanel
        Inherits GridElement

        Friend ReadOnly Grid As SuperGridControl

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property Rows As GridItemsCollection
        Public Property MinRowHeight As Integer
        Public Property DefaultRowHeight As Integer
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode
        ''' <summary>
        ''' InitialActiveRow and InitialSelection are stored but never read here, so the view starts
        ''' with whatever current cell the DataGridView picks itself. In the SuperGrid control,
        ''' these choose the row that is first made active and selected.
        ''' </summary>
        Public Property InitialActiveRow As RelativeRow
        Public Property InitialSelection As RelativeSelection
        ''' <summary>
        ''' KeepRowsSorted is stored but never read in this stub, and rows stay in the order they
        ''' were inserted. In the SuperGrid control, it keeps a sorted grid sorted as rows are added
        ''' or changed.
        ''' </summary>
        Public Property KeepRowsSorted As Boolean
        Public Property ShowInsertRow As Boolean
        Public Property ShowInsertRowImage As Boolean
        ''' <summary>
        ''' ShowRowDirtyMarker is stored but never read here, so no changed-row marker is ever
        ''' drawn. In the SuperGrid control, it shows a marker in the header of rows that have been
        ''' edited.
        ''' </summary>
        Public Property ShowRowDirtyMarker As Boolean
        ''' <summary>
        ''' TopLeftHeaderSelectBehavior is stored but never read here, so a click on the top-left
        ''' header does only what the DataGridView does by default. In the SuperGrid control, this
        ''' setting picks whether that click selects all cells or all rows.
        ''' </summary>
        Public Property TopLeftHeaderSelectBehavior As TopLeftHeaderSelectBehavior

        Friend Sub New(grid As SuperGridControl)
            Me.Grid = grid
            Columns = New GridColumnCollection(Me)
            Rows = New GridItemsCollection(Me)
        End Sub

        ''' <summary>A new row, not yet in the grid, with a cell for each column.</summary>
        Public Function NewRow() As GridRow
            Dim row As New GridRow
            For Each column In Columns
                row.Cells.Add(New GridCell(row, column))
            Next
            Return row
        End Function

        Public Function GetSelectedRows() As SelectedElementCollection
            Return Grid.SelectedRows()
        End Function
    End Class

    Public Class GridCellClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property GridCell As GridCell
        Public Sub New(cell As GridCell)
            GridCell = cell
        End Sub
    End Class

    Public Class GridCellDoubleClickEventArgs
        Inherits GridCellClickEventArgs
        Public Sub New(cell As GridCell)
            MyBase.New(cell)
        End Sub
    End Class

    Public Class GridCellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property GridCell As GridCell
        Public ReadOnly Property OldValue As Object
        Public Sub New(cell As GridCell, oldValue As Object)
            GridCell = cell
            Me.OldValue = oldValue
        End Sub
    End Class

    Public Class GridEditEventArgs
        Inherits EventArgs
        Public ReadOnly Property GridCell As GridCell
        Public ReadOnly Property EditControl As Control
        Public Property Cancel As Boolean
        Public Sub New(cell As GridCell, editControl As Control)
            GridCell = cell
            Me.EditControl = editControl
        End Sub
    End Class

    Public Class GridRowAddedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Index As Integer
        Public Sub New(index As Integer)
            Me.Index = index
        End Sub
    End Class

    Public Class GridRowDeletedEventArgs
        Inherits EventArgs
        Public ReadOnly Property GridRow As GridRow
        Public Sub New(row As GridRow)
            GridRow = row
        End Sub
    End Class

    Public Class SuperGridControl
        Inherits Control

        Private ReadOnly m_view As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .AllowUserToAddRows = False,
            .AllowUserToResizeRows = False, .BorderStyle = BorderStyle.None, .BackgroundColor = SystemColors.Window, .RowHeadersWidth = 24,
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize, .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2}
        Private Shared ReadOnly BlankImage As New Bitmap(1, 1)
        Private m_viewBuilt As Boolean
        Private m_pending As GridRow

        Public Event BeginEdit As EventHandler(Of GridEditEventArgs)
        Public Event CellClick As EventHandler(Of GridCellClickEventArgs)
        Public Event CellDoubleClick As EventHandler(Of GridCellDoubleClickEventArgs)
        Public Event CellValueChanged As EventHandler(Of GridCellValueChangedEventArgs)
        Public Event RowAdded As EventHandler(Of GridRowAddedEventArgs)
        Public Event RowDeleted As EventHandler(Of GridRowDeletedEventArgs)

        Public ReadOnly Property PrimaryGrid As GridPanel
        Public ReadOnly Property DefaultVisualStyles As New DefaultVisualStyles
        Public ReadOnly Property FilterExprColors As New FilterExprColors
        ''' <summary>
        ''' LicenseKey is kept but never read in this stub. The DotNetBar controls read it for their
        ''' license check.
        ''' </summary>
        Public Property LicenseKey As String
        ''' <summary>
        ''' TabSelection is stored but never read here, so the Tab key moves as the DataGridView's
        ''' default handling moves it. In the SuperGrid control, this setting decides where Tab goes
        ''' next.
        ''' </summary>
        Public Property TabSelection As TabSelection

        ''' <summary>The cell of the view's current cell, or Nothing.</summary>
        Public ReadOnly Property ActiveCell As GridCell
            Get
                Dim cell = m_view.CurrentCell
                If cell Is Nothing OrElse Not IsModelCell(cell.RowIndex, cell.ColumnIndex) Then Return Nothing
                Return CellAt(cell.RowIndex, cell.ColumnIndex)
            End Get
        End Property

        Public Sub New()
            PrimaryGrid = New GridPanel(Me)
            Controls.Add(m_view)
            AddHandler m_view.CellValueNeeded, AddressOf ViewCellValueNeeded
            AddHandler m_view.CellValuePushed, AddressOf ViewCellValuePushed
            AddHandler m_view.NewRowNeeded, Sub(s, e) m_pending = NewInsertRow()
            AddHandler m_view.UserAddedRow, AddressOf ViewUserAddedRow
            AddHandler m_view.CancelRowEdit, Sub(s, e) m_pending = Nothing
            AddHandler m_view.UserDeletingRow, AddressOf ViewUserDeletingRow
            AddHandler m_view.CellClick, Sub(s, e) If IsModelCell(e.RowIndex, e.ColumnIndex) Then RaiseEvent CellClick(Me, New GridCellClickEventArgs(CellAt(e.RowIndex, e.ColumnIndex)))
            AddHandler m_view.CellDoubleClick, Sub(s, e) If IsModelCell(e.RowIndex, e.ColumnIndex) Then RaiseEvent CellDoubleClick(Me, New GridCellDoubleClickEventArgs(CellAt(e.RowIndex, e.ColumnIndex)))
            AddHandler m_view.CellBeginEdit, AddressOf ViewCellBeginEdit
            AddHandler m_view.EditingControlShowing, AddressOf ViewEditingControlShowing
            AddHandler m_view.CurrentCellDirtyStateChanged, AddressOf ViewDirtyStateChanged
            AddHandler m_view.DataError, Sub(s, e) e.ThrowException = False
            AddHandler m_view.CellFormatting, Sub(s, e) If e.RowIndex >= PrimaryGrid.Rows.Count AndAlso TypeOf m_view.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then e.Value = BlankImage
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            BuildView()
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            m_view.BackgroundColor = BackColor
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            m_view.ContextMenuStrip = ContextMenuStrip
        End Sub

#Region " View "

        ''' <summary>Makes the view's columns from the model's, then shows every row.</summary>
        Private Sub BuildView()
            m_viewBuilt = True
            m_view.Rows.Clear()
            m_view.Columns.Clear()
            m_view.AllowUserToAddRows = PrimaryGrid.ShowInsertRow
            m_view.AutoSizeColumnsMode = If(PrimaryGrid.ColumnAutoSizeMode = ColumnAutoSizeMode.Fill, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            m_view.RowTemplate.Height = Math.Max(PrimaryGrid.MinRowHeight, If(PrimaryGrid.DefaultRowHeight > 0, PrimaryGrid.DefaultRowHeight, 22))
            Dim wrap = DefaultVisualStyles.CellStyles.Default.AllowWrap = Tbool.True
            For Each column In PrimaryGrid.Columns
                m_view.Columns.Add(ViewColumn(column, wrap))
            Next
            If PrimaryGrid.Rows.Count > 0 Then m_view.Rows.Add(PrimaryGrid.Rows.Count)
            For Each row As GridRow In PrimaryGrid.Rows
                ShowRowHeight(row)
            Next
        End Sub

        Private Shared Function ViewColumn(column As GridColumn, wrap As Boolean) As DataGridViewColumn
            Dim result As DataGridViewColumn
            Dim editor = column.EditorType
            If GetType(GridCheckBoxXEditControl).IsAssignableFrom(editor) Then
                result = New DataGridViewCheckBoxColumn
            ElseIf GetType(GridImageEditControl).IsAssignableFrom(editor) Then
                result = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom, .ReadOnly = True}
                result.DefaultCellStyle.NullValue = Nothing
            ElseIf GetType(GridComboBoxExEditControl).IsAssignableFrom(editor) Then
                result = New DataGridViewComboBoxColumn With {.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton}
                SyncItems(column, CType(result, DataGridViewComboBoxColumn))
            Else
                result = New DataGridViewTextBoxColumn
                If GetType(GridDoubleInputEditControl).IsAssignableFrom(editor) Then result.ValueType = GetType(Decimal)
                If wrap Then result.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End If
            result.Name = column.Name
            result.HeaderText = column.HeaderText
            result.Visible = column.Visible
            result.MinimumWidth = Math.Max(2, column.MinimumWidth)
            result.Width = Math.Max(result.MinimumWidth, column.Width)
            If column.AutoSizeMode = ColumnAutoSizeMode.Fill Then result.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' Every column is made not sortable here, whatever its ColumnSortMode says, so
            ' clicking a header never reorders rows in this stub. In the SuperGrid control, a
            ' column whose sort mode is not None sorts the rows when its header is clicked.
            result.SortMode = DataGridViewColumnSortMode.NotSortable
            If Not column.AllowEdit Then result.ReadOnly = True
            Dim align = column.CellStyles.Default.Alignment
            If align <> Alignment.NotSet Then result.DefaultCellStyle.Alignment = CType([Enum].Parse(GetType(DataGridViewContentAlignment), align.ToString()), DataGridViewContentAlignment)
            Return result
        End Function

        Private Shared Sub SyncItems(column As GridColumn, viewColumn As DataGridViewComboBoxColumn)
            Dim items = CType(column.EditControl, ComboBox).Items
            If viewColumn.Items.Count = items.Count Then Return
            viewColumn.Items.Clear()
            For Each item In items
                viewColumn.Items.Add(item.ToString())
            Next
        End Sub

        Friend Sub ColumnsChanged()
            If m_viewBuilt Then BuildView()
        End Sub

        Friend Sub RowInserted(index As Integer, row As GridRow)
            If Not m_viewBuilt Then Return
            m_view.Rows.Insert(index, 1)
            ShowRowHeight(row)
        End Sub

        Friend Sub RowRemoved(index As Integer)
            If m_viewBuilt Then m_view.Rows.RemoveAt(index)
        End Sub

        Friend Sub RowsCleared()
            If m_viewBuilt Then m_view.Rows.Clear()
        End Sub

        Friend Sub ShowRowHeight(row As GridRow)
            Dim index = row.Index
            If Not m_viewBuilt OrElse index < 0 OrElse index >= m_view.Rows.Count Then Return
            Dim height = If(row.RowHeight > 0, row.RowHeight, m_view.RowTemplate.Height)
            m_view.Rows(index).Height = Math.Max(height, Math.Max(PrimaryGrid.MinRowHeight, 2))
        End Sub

        Friend Sub ShowRow(index As Integer)
            If m_viewBuilt AndAlso index >= 0 AndAlso index < m_view.Rows.Count AndAlso m_view.Rows(index).Displayed = False Then
                m_view.FirstDisplayedScrollingRowIndex = index
            End If
        End Sub

        Friend Sub OnCellValueChanged(cell As GridCell, oldValue As Object)
            Dim row = cell.Row.Index
            If m_viewBuilt AndAlso row >= 0 AndAlso row < m_view.Rows.Count Then m_view.InvalidateCell(cell.ColumnIndex, row)
            RaiseEvent CellValueChanged(Me, New GridCellValueChangedEventArgs(cell, oldValue))
        End Sub

        Friend Function SelectedRows() As SelectedElementCollection
            Dim indexes As New SortedSet(Of Integer)
            For Each r As DataGridViewRow In m_view.SelectedRows
                indexes.Add(r.Index)
            Next
            For Each c As DataGridViewCell In m_view.SelectedCells
                indexes.Add(c.RowIndex)
            Next
            Dim result As New SelectedElementCollection
            For Each index In indexes
                If index >= 0 AndAlso index < PrimaryGrid.Rows.Count Then result.Add(PrimaryGrid.Rows(index))
            Next
            Return result
        End Function

        Friend Sub EndEdit(cell As GridCell)
            If m_view.IsCurrentCellInEditMode AndAlso ActiveCell Is cell Then m_view.EndEdit()
        End Sub

        Private Function IsModelCell(row As Integer, column As Integer) As Boolean
            Return row >= 0 AndAlso column >= 0 AndAlso row < PrimaryGrid.Rows.Count AndAlso column < PrimaryGrid.Columns.Count
        End Function

        Private Function CellAt(row As Integer, column As Integer) As GridCell
            If row < PrimaryGrid.Rows.Count Then Return CType(PrimaryGrid.Rows(row), GridRow).Cells(column)
            If m_pending Is Nothing Then m_pending = NewInsertRow()
            Return m_pending.Cells(column)
        End Function

        Private Function NewInsertRow() As GridRow
            Dim row = PrimaryGrid.NewRow()
            For Each cell In row.Cells
                cell.Value = cell.GridColumn.DefaultNewRowCellValue
            Next
            Return row
        End Function

        Private Sub ViewCellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            If e.ColumnIndex >= PrimaryGrid.Columns.Count Then Return
            Dim hasCell = e.RowIndex < PrimaryGrid.Rows.Count OrElse m_pending IsNot Nothing
            If TypeOf m_view.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then
                ' An empty image cell shows a blank, not the missing-image mark.
                Dim image As Image = If(hasCell, CellAt(e.RowIndex, e.ColumnIndex).CellStyles.Default.Image, Nothing)
                e.Value = If(If(image, PrimaryGrid.Columns(e.ColumnIndex).CellStyles.Default.Image), BlankImage)
            ElseIf hasCell Then
                e.Value = CellAt(e.RowIndex, e.ColumnIndex).Value
            End If
        End Sub

        Private Sub ViewCellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs)
            If e.ColumnIndex < PrimaryGrid.Columns.Count Then CellAt(e.RowIndex, e.ColumnIndex).Value = e.Value
        End Sub

        Private Sub ViewUserAddedRow(sender As Object, e As DataGridViewRowEventArgs)
            If m_pending Is Nothing Then m_pending = NewInsertRow()
            Dim row = m_pending
            m_pending = Nothing
            PrimaryGrid.Rows.Quiet = True
            PrimaryGrid.Rows.Add(row)
            PrimaryGrid.Rows.Quiet = False
            RaiseEvent RowAdded(Me, New GridRowAddedEventArgs(row.Index))
        End Sub

        Private Sub ViewUserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs)
            Dim index = e.Row.Index
            If index < 0 OrElse index >= PrimaryGrid.Rows.Count Then Return
            Dim row = CType(PrimaryGrid.Rows(index), GridRow)
            PrimaryGrid.Rows.Quiet = True
            PrimaryGrid.Rows.RemoveAt(index)
            PrimaryGrid.Rows.Quiet = False
            RaiseEvent RowDeleted(Me, New GridRowDeletedEventArgs(row))
        End Sub

        Private Sub ViewCellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim combo = TryCast(m_view.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            If combo IsNot Nothing Then SyncItems(PrimaryGrid.Columns(e.ColumnIndex), combo)
        End Sub

        ''' <summary>Raises BeginEdit with the column's editor; a text editor is the view's own text box.</summary>
        Private Sub ViewEditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            Dim cell = m_view.CurrentCell
            If cell Is Nothing OrElse cell.ColumnIndex >= PrimaryGrid.Columns.Count Then Return
            Dim column = PrimaryGrid.Columns(cell.ColumnIndex)
            Dim editor As Control = e.Control
            If Not TypeOf e.Control Is TextBox OrElse TypeOf column.EditControl Is GridDoubleInputEditControl Then editor = column.EditControl
            RaiseEvent BeginEdit(Me, New GridEditEventArgs(CellAt(cell.RowIndex, cell.ColumnIndex), editor))
            If editor IsNot e.Control AndAlso editor.ContextMenuStrip IsNot Nothing Then e.Control.ContextMenuStrip = editor.ContextMenuStrip
        End Sub

        Private Sub ViewDirtyStateChanged(sender As Object, e As EventArgs)
            If m_view.IsCurrentCellDirty AndAlso TypeOf m_view.CurrentCell Is DataGridViewCheckBoxCell Then
                m_view.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End Sub

#End Region

    End Class

End Namespace
