' Stand-in for RadGridView of Telerik.WinControls.UI and its row, cell, column and formatting types,
' built on DataGridView: row infos hold their cell values until they are added, then read and write
' the grid's cells; colour cells show a swatch and open the colour dialog on double-click (or F2).
Imports System.ComponentModel
Imports Telerik.WinControls

Namespace Global.Telerik.WinControls.UI
    ''' <summary>
    ''' RadGridView shadows Rows, Columns and SelectedRows with wrappers over the DataGridView's own
    ''' collections. Each DataGridView row carries its GridViewRowInfo in Tag, which is how the
    ''' indexers and event args find row infos again. Formatting events get new element objects
    ''' built for each call, and only a Font set on them is read back into the cell or header style.
    ''' Colour editing raises CellEditorInitialized with a fresh editor before that editor's dialog
    ''' is shown.
    ''' </summary>
    Public Enum GridViewAutoSizeColumnsMode
        None
        Fill
    End Enum
    Public Enum GridViewClipboardCopyMode
        Disable
        Enable
        EnableWithoutHeaderText
    End Enum
    Public Enum GridViewClipboardCutMode
        Disable
        Enable
    End Enum
    Public Enum GridViewClipboardPasteMode
        Disable
        Enable
    End Enum

    Public Class TableViewDefinition
    End Class
    Public Class MasterGridViewTemplate
        ''' <summary>
        ''' The context menu flags and EnableCustomSorting are only stored in this stub, whereas
        ''' RadGridView shows or hides its context menus and sorts by them.
        ''' </summary>
        Public Property AllowCellContextMenu As Boolean = True
        Public Property AllowColumnHeaderContextMenu As Boolean = True
        Public Property AllowRowHeaderContextMenu As Boolean = True
        Public Property EnableCustomSorting As Boolean
    End Class
    Public Class GridViewInfo
        Friend Sub New(grid As RadGridView)
            Me.Grid = grid
        End Sub
        Friend ReadOnly Grid As RadGridView
    End Class
    Public Class GridTableElement
        Inherits LightVisualElement
        Private ReadOnly _grid As RadGridView
        Friend Sub New(grid As RadGridView)
            _grid = grid
        End Sub
        Public Property RowHeaderColumnWidth As Integer
            Get
                Return _grid.RowHeadersWidth
            End Get
            Set(value As Integer)
                _grid.RowHeadersWidth = Math.Max(4, value)
            End Set
        End Property
    End Class

    Public Class GridCellElement
        Inherits LightVisualElement
        Friend Sub New(row As GridViewRowInfo, column As GridViewColumn)
            RowInfo = row
            ColumnInfo = column
        End Sub
        Public ReadOnly Property RowInfo As GridViewRowInfo
        Public ReadOnly Property ColumnInfo As GridViewColumn
    End Class
    Public Class GridDataCellElement
        Inherits GridCellElement
        Friend Sub New(row As GridViewRowInfo, column As GridViewColumn)
            MyBase.New(row, column)
        End Sub
    End Class
    Public Class GridHeaderCellElement
        Inherits GridCellElement
        Friend Sub New(column As GridViewColumn)
            MyBase.New(Nothing, column)
        End Sub
    End Class
    Public Class GridCheckBoxHeaderCellElement
        Inherits GridHeaderCellElement
        Friend Sub New(column As GridViewColumn)
            MyBase.New(column)
        End Sub
        Public ReadOnly Property CheckBox As New RadElement()
    End Class
    Public Class GridRowHeaderCellElement
        Inherits GridCellElement
        Friend Sub New(row As GridViewRowInfo)
            MyBase.New(row, Nothing)
        End Sub
    End Class
    Public Class GridRowElement
        Inherits LightVisualElement
        Friend Sub New(row As GridViewRowInfo)
            RowInfo = row
        End Sub
        Public ReadOnly Property RowInfo As GridViewRowInfo
    End Class

    Public Class CellFormattingEventArgs
        Inherits EventArgs
        Friend Sub New(cell As GridCellElement)
            CellElement = cell
        End Sub
        Public ReadOnly Property CellElement As GridCellElement
    End Class
    Public Delegate Sub CellFormattingEventHandler(sender As Object, e As CellFormattingEventArgs)
    Public Class RowFormattingEventArgs
        Inherits EventArgs
        Friend Sub New(row As GridRowElement)
            RowElement = row
        End Sub
        Public ReadOnly Property RowElement As GridRowElement
    End Class
    Public Delegate Sub RowFormattingEventHandler(sender As Object, e As RowFormattingEventArgs)
    Public Class GridViewCellEventArgs
        Inherits EventArgs
        Friend Sub New(row As GridViewRowInfo, column As GridViewColumn, editor As Object)
            Me.Row = row
            Me.Column = column
            ActiveEditor = editor
        End Sub
        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewColumn
        Public ReadOnly Property ActiveEditor As Object
        Public ReadOnly Property Value As Object
            Get
                Return If(Row Is Nothing OrElse Column Is Nothing, Nothing, Row.Cells(Column.Name).Value)
            End Get
        End Property
    End Class
    Public Delegate Sub GridViewCellEventHandler(sender As Object, e As GridViewCellEventArgs)

    ''' <summary>The editor of a colour cell: a text box and the colour dialog.</summary>
    Public Class GridColorPickerEditor
        Public ReadOnly Property EditorElement As New RadColorPickerEditorElement()
    End Class
    Public Class RadColorPickerEditorElement
        Inherits LightVisualElement
        Public ReadOnly Property TextBoxItem As New RadTextBoxItem(New HostedTextBoxBase())
        Public ReadOnly Property ColorDialog As New RadColorDialog()
    End Class

    Public Class GridViewColumn
        Inherits DataGridViewColumn
        Public Sub New(template As DataGridViewCell)
            MyBase.New(template)
        End Sub
        Public Property IsVisible As Boolean
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property
        Public Property MinWidth As Integer
            Get
                Return MinimumWidth
            End Get
            Set(value As Integer)
                MinimumWidth = Math.Max(2, value)
            End Set
        End Property
        ''' <summary>A width below MinWidth is taken as MinWidth.</summary>
        Public Shadows Property Width As Integer
            Get
                Return MyBase.Width
            End Get
            Set(value As Integer)
                MyBase.Width = Math.Max(value, MinimumWidth)
            End Set
        End Property
        ''' <summary>
        ''' MaxWidth is not enforced as an upper bound on Width here, and Columns.Add only reads it;
        ''' Telerik keeps a column no wider than MaxWidth.
        ''' </summary>
        Public Property MaxWidth As Integer
        Public Property AllowFiltering As Boolean = True
        Public Property AllowSort As Boolean
            Get
                Return SortMode <> DataGridViewColumnSortMode.NotSortable
            End Get
            Set(value As Boolean)
                SortMode = If(value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            End Set
        End Property
    End Class
    Public Class GridViewDataColumn
        Inherits GridViewColumn
        Public Sub New(template As DataGridViewCell)
            MyBase.New(template)
        End Sub
    End Class
    Public Class GridViewTextBoxColumn
        Inherits GridViewDataColumn
        Public Sub New()
            MyBase.New(New DataGridViewTextBoxCell())
        End Sub
    End Class
    Public Class GridViewCheckBoxColumn
        Inherits GridViewDataColumn
        Public Sub New()
            MyBase.New(New DataGridViewCheckBoxCell())
            SortMode = DataGridViewColumnSortMode.NotSortable
        End Sub
        Public Property EnableHeaderCheckBox As Boolean
    End Class
    Public Class GridViewColorColumn
        Inherits GridViewDataColumn
        Public Sub New()
            MyBase.New(New GridColorCell())
            [ReadOnly] = True
        End Sub
    End Class

    ''' <summary>Draws a colour value as a swatch and its name.</summary>
    Friend Class GridColorCell
        Inherits DataGridViewTextBoxCell
        Protected Overrides Sub Paint(g As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            MyBase.Paint(g, clipBounds, cellBounds, rowIndex, cellState, value, String.Empty, errorText, cellStyle, advancedBorderStyle, paintParts)
            If Not TypeOf value Is Color Then Return
            Dim c = DirectCast(value, Color)
            Dim swatch As New Rectangle(cellBounds.X + 4, cellBounds.Y + 5, 16, Math.Max(4, cellBounds.Height - 11))
            Using b As New SolidBrush(c)
                g.FillRectangle(b, swatch)
            End Using
            g.DrawRectangle(Pens.Gray, swatch)
            Dim name = If(c.IsNamedColor, c.Name, String.Format("#{0:X2}{1:X2}{2:X2}", c.R, c.G, c.B))
            Dim selected = (cellState And DataGridViewElementStates.Selected) <> 0
            TextRenderer.DrawText(g, name, cellStyle.Font, New Rectangle(swatch.Right + 4, cellBounds.Y, Math.Max(0, cellBounds.Right - swatch.Right - 4), cellBounds.Height),
                                  If(selected, cellStyle.SelectionForeColor, cellStyle.ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
        End Sub
    End Class

    Public Class GridViewCellInfo
        Private ReadOnly _row As GridViewRowInfo
        Private _value As Object
        Friend Sub New(row As GridViewRowInfo, column As GridViewColumn)
            _row = row
            ColumnInfo = column
        End Sub
        Public ReadOnly Property ColumnInfo As GridViewColumn
        Private ReadOnly Property Cell As DataGridViewCell
            Get
                Return If(_row.DataRow Is Nothing, Nothing, _row.DataRow.Cells(ColumnInfo.Index))
            End Get
        End Property
        Public Property Value As Object
            Get
                Return If(Cell Is Nothing, _value, Cell.Value)
            End Get
            Set(v As Object)
                _value = v
                If Cell IsNot Nothing Then Cell.Value = v
            End Set
        End Property
        Public Property IsSelected As Boolean
            Get
                Return Cell IsNot Nothing AndAlso Cell.Selected
            End Get
            Set(v As Boolean)
                If Cell IsNot Nothing Then Cell.Selected = v
            End Set
        End Property
    End Class

    Public Class GridViewCellInfoCollection
        Implements IEnumerable(Of GridViewCellInfo)
        Private ReadOnly _cells As New List(Of GridViewCellInfo)
        Friend Sub New(row As GridViewRowInfo, columns As IEnumerable(Of GridViewColumn))
            For Each c In columns
                _cells.Add(New GridViewCellInfo(row, c))
            Next
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _cells.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As GridViewCellInfo
            Get
                Return _cells(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As GridViewCellInfo
            Get
                Return _cells.First(Function(c) c.ColumnInfo.Name = name)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of GridViewCellInfo) Implements IEnumerable(Of GridViewCellInfo).GetEnumerator
            Return _cells.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _cells.GetEnumerator()
        End Function
    End Class

    Public Class GridViewRowInfo
        Friend DataRow As DataGridViewRow
        Private ReadOnly _grid As RadGridView
        Private _minHeight As Integer
        Public Sub New(view As GridViewInfo)
            _grid = If(view Is Nothing, Nothing, view.Grid)
            Cells = New GridViewCellInfoCollection(Me, If(_grid Is Nothing, New GridViewColumn() {}, _grid.DataColumns()))
        End Sub
        Public ReadOnly Property Cells As GridViewCellInfoCollection
        Public ReadOnly Property Index As Integer
            Get
                Return If(DataRow Is Nothing, -1, DataRow.Index)
            End Get
        End Property
        Public Property IsSelected As Boolean
            Get
                Return DataRow IsNot Nothing AndAlso DataRow.Selected
            End Get
            Set(value As Boolean)
                If DataRow IsNot Nothing Then DataRow.Selected = value
            End Set
        End Property
        Public Property IsCurrent As Boolean
            Get
                Return DataRow IsNot Nothing AndAlso DataRow.DataGridView.CurrentRow Is DataRow
            End Get
            Set(value As Boolean)
                If Not value OrElse DataRow Is Nothing Then Return
                Dim first = DataRow.Cells.Cast(Of DataGridViewCell)().FirstOrDefault(Function(c) c.Visible)
                If first IsNot Nothing Then DataRow.DataGridView.CurrentCell = first
            End Set
        End Property
        Public Property MinHeight As Integer
            Get
                Return _minHeight
            End Get
            Set(value As Integer)
                _minHeight = value
                If DataRow IsNot Nothing Then
                    DataRow.MinimumHeight = Math.Max(2, value)
                ElseIf _grid IsNot Nothing Then
                    _grid.ColumnHeadersHeight = Math.Max(4, value)
                End If
            End Set
        End Property
    End Class
    Public Class GridViewDataRowInfo
        Inherits GridViewRowInfo
        Public Sub New(view As GridViewInfo)
            MyBase.New(view)
        End Sub
    End Class

    Public Class GridViewRowCollection
        Private ReadOnly _grid As RadGridView
        Friend Sub New(grid As RadGridView)
            _grid = grid
        End Sub
        Public Sub Add(row As GridViewRowInfo)
            _grid.AddRowInfo(row)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _grid.BaseRows.Count - If(_grid.AllowUserToAddRows, 1, 0)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As GridViewRowInfo
            Get
                Return DirectCast(_grid.BaseRows(index).Tag, GridViewRowInfo)
            End Get
        End Property
    End Class
    Public Class GridViewSelectedRowsCollection
        Private ReadOnly _grid As DataGridView
        Friend Sub New(grid As DataGridView)
            _grid = grid
        End Sub
        Private Function Rows() As List(Of DataGridViewRow)
            Return _grid.SelectedRows.Cast(Of DataGridViewRow)().OrderBy(Function(r) r.Index).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _grid.SelectedRows.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As GridViewRowInfo
            Get
                Return DirectCast(Rows()(index).Tag, GridViewRowInfo)
            End Get
        End Property
    End Class
    Public Class GridViewColumnCollection
        Implements IEnumerable(Of GridViewDataColumn)
        Private ReadOnly _grid As DataGridView
        Friend Sub New(grid As DataGridView)
            _grid = grid
        End Sub
        ''' <summary>A column whose widest is its narrowest keeps its width when the others fill.</summary>
        Public Sub Add(column As GridViewColumn)
            If column.MaxWidth > 0 AndAlso column.MaxWidth <= column.MinimumWidth Then column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            _grid.Columns.Add(column)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _grid.Columns.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As GridViewDataColumn
            Get
                Return DirectCast(_grid.Columns(index), GridViewDataColumn)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As GridViewDataColumn
            Get
                Return DirectCast(_grid.Columns(name), GridViewDataColumn)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of GridViewDataColumn) Implements IEnumerable(Of GridViewDataColumn).GetEnumerator
            Return _grid.Columns.OfType(Of GridViewDataColumn)().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A grid of row infos; whole rows are selected, colour cells edit through the colour dialog.</summary>
    Public Class RadGridView
        Inherits DataGridView
        Public Event RowFormatting As RowFormattingEventHandler
        Public Event ViewRowFormatting As RowFormattingEventHandler
        Public Shadows Event CellFormatting As CellFormattingEventHandler
        Public Event ViewCellFormatting As CellFormattingEventHandler
        Public Event CellEditorInitialized As GridViewCellEventHandler
        Public Shadows Event CellDoubleClick As GridViewCellEventHandler

        Public Sub New()
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            BackgroundColor = Color.White
            MasterView = New GridViewInfo(Me)
            Rows = New GridViewRowCollection(Me)
            Columns = New GridViewColumnCollection(Me)
            SelectedRows = New GridViewSelectedRowsCollection(Me)
            TableElement = New GridTableElement(Me)
        End Sub
        Public ReadOnly Property MasterView As GridViewInfo
        Public ReadOnly Property MasterTemplate As New MasterGridViewTemplate()
        Public ReadOnly Property TableElement As GridTableElement
        Public ReadOnly Property GridViewElement As New LightVisualElement()
        Public Shadows ReadOnly Property Rows As GridViewRowCollection
        Public Shadows ReadOnly Property Columns As GridViewColumnCollection
        Public Shadows ReadOnly Property SelectedRows As GridViewSelectedRowsCollection
        Public Property ViewDefinition As TableViewDefinition
        Public Property ThemeName As String
        ''' <summary>
        ''' AutoSizeRows, grouping, filtering, the search row and header cell buttons are only
        ''' stored, and none of them changes this grid, while in RadGridView each one changes what
        ''' the grid shows.
        ''' </summary>
        Public Property AutoSizeRows As Boolean
        Public Property AllowDragToGroup As Boolean
        Public Property AllowSearchRow As Boolean
        Public Property EnableGrouping As Boolean
        Public Property EnableFiltering As Boolean
        Public Property ShowFilteringRow As Boolean
        Public Property ShowHeaderCellButtons As Boolean
        Public Property AllowAddNewRow As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property
        Public Property AllowDeleteRow As Boolean
            Get
                Return AllowUserToDeleteRows
            End Get
            Set(value As Boolean)
                AllowUserToDeleteRows = value
            End Set
        End Property
        Public Property ShowItemToolTips As Boolean
            Get
                Return ShowCellToolTips
            End Get
            Set(value As Boolean)
                ShowCellToolTips = value
            End Set
        End Property
        Public Shadows Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return If(MyBase.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, GridViewAutoSizeColumnsMode.Fill, GridViewAutoSizeColumnsMode.None)
            End Get
            Set(value As GridViewAutoSizeColumnsMode)
                MyBase.AutoSizeColumnsMode = If(value = GridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            End Set
        End Property
        Public Shadows Property ClipboardCopyMode As GridViewClipboardCopyMode
            Get
                Return If(MyBase.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable, GridViewClipboardCopyMode.Disable, GridViewClipboardCopyMode.Enable)
            End Get
            Set(value As GridViewClipboardCopyMode)
                ' EnableWithoutHeaderText is written as EnableWithAutoHeaderText and read back as
                ' Enable, so that value does not survive a round trip, unlike the plain Telerik
                ' property.
                MyBase.ClipboardCopyMode = If(value = GridViewClipboardCopyMode.Disable, DataGridViewClipboardCopyMode.Disable, DataGridViewClipboardCopyMode.EnableWithAutoHeaderText)
            End Set
        End Property
        ''' <summary>
        ''' The cut and paste modes are stored only and no keys are wired to them, whereas in
        ''' RadGridView they turn clipboard cut and paste on or off.
        ''' </summary>
        Public Property ClipboardCutMode As GridViewClipboardCutMode
        Public Property ClipboardPasteMode As GridViewClipboardPasteMode

        Friend ReadOnly Property BaseRows As DataGridViewRowCollection
            Get
                Return MyBase.Rows
            End Get
        End Property
        Friend Function DataColumns() As IEnumerable(Of GridViewColumn)
            Return MyBase.Columns.OfType(Of GridViewColumn)().ToList()
        End Function
        Private Function RowInfoAt(index As Integer) As GridViewRowInfo
            If index < 0 OrElse index >= MyBase.Rows.Count Then Return Nothing
            Return TryCast(MyBase.Rows(index).Tag, GridViewRowInfo)
        End Function

        Friend Sub AddRowInfo(row As GridViewRowInfo)
            Dim dataRow = MyBase.Rows(MyBase.Rows.Add())
            dataRow.Tag = row
            Dim values = row.Cells.Select(Function(c) c.Value).ToList()
            row.DataRow = dataRow
            For i = 0 To values.Count - 1
                row.Cells(i).Value = values(i)
            Next
            Dim e As New RowFormattingEventArgs(New GridRowElement(row))
            RaiseEvent ViewRowFormatting(Me, e)
            RaiseEvent RowFormatting(Me, e)
        End Sub

        ''' <summary>The header row and header cells take their formatting once the grid shows.</summary>
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Dim header As New RowFormattingEventArgs(New GridRowElement(New GridViewRowInfo(MasterView)))
            RaiseEvent ViewRowFormatting(Me, header)
            For Each column In DataColumns()
                Dim cell As GridHeaderCellElement = If(TypeOf column Is GridViewCheckBoxColumn, New GridCheckBoxHeaderCellElement(column), New GridHeaderCellElement(column))
                RaiseEvent ViewCellFormatting(Me, New CellFormattingEventArgs(cell))
                Dim f = If(TypeOf cell Is GridCheckBoxHeaderCellElement, DirectCast(cell, GridCheckBoxHeaderCellElement).CheckBox.Font, cell.Font)
                If f IsNot Nothing Then column.HeaderCell.Style.Font = f
            Next
        End Sub

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            ' Mono's text cell takes "&" as a mnemonic prefix; the grid shows it as it is.
            If TypeOf e.Value Is String Then e.Value = CStr(e.Value).Replace("&", "&&")
            Dim cell As New GridDataCellElement(RowInfoAt(e.RowIndex), TryCast(MyBase.Columns(e.ColumnIndex), GridViewColumn))
            Dim args As New CellFormattingEventArgs(cell)
            RaiseEvent ViewCellFormatting(Me, args)
            RaiseEvent CellFormatting(Me, args)
            ' Only the font a handler sets is applied; ForeColor, BackColor and other settings on
            ' the cell element are dropped, whereas Telerik draws the cell with them.
            If cell.Font IsNot Nothing Then e.CellStyle.Font = cell.Font
        End Sub

        Protected Overrides Sub OnCellDoubleClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(e)
            Dim row = RowInfoAt(e.RowIndex)
            Dim column = If(e.ColumnIndex >= 0, TryCast(MyBase.Columns(e.ColumnIndex), GridViewColumn), Nothing)
            Dim sender As GridCellElement
            If e.RowIndex < 0 Then
                sender = New GridHeaderCellElement(column)
            ElseIf column Is Nothing Then
                sender = New GridRowHeaderCellElement(row)
            Else
                sender = New GridDataCellElement(row, column)
            End If
            If row IsNot Nothing AndAlso TypeOf column Is GridViewColorColumn Then EditColor(row, column)
            RaiseEvent CellDoubleClick(sender, New GridViewCellEventArgs(row, column, Nothing))
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.F2 AndAlso CurrentCell IsNot Nothing AndAlso TypeOf CurrentCell.OwningColumn Is GridViewColorColumn Then
                EditColor(RowInfoAt(CurrentCell.RowIndex), DirectCast(CurrentCell.OwningColumn, GridViewColumn))
            End If
        End Sub

        Private Sub EditColor(row As GridViewRowInfo, column As GridViewColumn)
            Dim editor As New GridColorPickerEditor()
            RaiseEvent CellEditorInitialized(Me, New GridViewCellEventArgs(row, column, editor))
            Dim cell = row.Cells(column.Name)
            Dim dialog = editor.EditorElement.ColorDialog.ColorDialogForm
            If TypeOf cell.Value Is Color Then dialog.SelectedColor = DirectCast(cell.Value, Color)
            If dialog.ShowDialog(FindForm()) = DialogResult.OK Then cell.Value = dialog.SelectedColor
        End Sub
    End Class
End Namespace
