' Lays out and paints a square-celled rectangular coordinate grid, with numbered axes and plotted
' points, from a RectangularCoordinatesValueSet. The calls have to run in order. Build sizes the
' column, row and cell lists from the axis maxima and maps each point to a column and row index.
' Refresh then fixes the cell size from gridSize and writes the axis numbers into cells.
' SetLocationLeft and SetLocationTop then turn indices into positions. The Adjust methods shift
' every element by the same delta. Draw paints grid lines, axes, points and labels, scaling every
' stored position by zoom and subtracting the offsets.
#Region " Imports "

Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

#End Region

Namespace Coordinates

  Public Class RectangularCoordinatesGrid
    Implements ICloneable

#Region " Grid "

    ''' <summary>
    ''' Column width and row height are always made equal by Refresh, so cells are square; both stay
    ''' 0 until a Refresh with a non-empty grid.
    ''' </summary>
    Private m_columnWidth As Single
    Private m_rowHeight As Single
    ''' <summary>
    ''' Full grid extent, which is cell size times column or row count; Refresh also pushes it into
    ''' each row's Width and each column's Height.
    ''' </summary>
    Private m_innerWidth As Single
    Private m_innerHeight As Single
    ''' <summary>
    ''' Kept in step with Left and Top by the SetLocation and AdjustLocation methods.
    ''' </summary>
    Private m_innerLeft As Single
    Private m_innerTop As Single

#End Region

#Region " Columns, Rows and Cells "

    ''' <summary>
    ''' Cells are stored row-major, so the cell at (row r, column c) is at index r * m_columns.Count
    ''' + c; Refresh relies on that formula to find axis-label cells.
    ''' </summary>
    Private m_columns As New TCollection(Of Column)
    Private m_rows As New TCollection(Of Row)
    Private m_cells As New TCollection(Of Cell)

#End Region

#Region " X and Y Max Values "

    ''' <summary>
    ''' Largest absolute axis value; the grid has 2 * max + 2 lines per direction and the axis sits
    ''' at index max + 1.
    ''' </summary>
    Private m_xAxisMaxValue As Integer
    Private m_yAxisMaxValue As Integer

#End Region

#Region " Coordinates "

    ''' <summary>
    ''' Points to plot; Build and SetLocation methods write their Column, Row, Left and Top.
    ''' </summary>
    Private m_coordinates As New TCollection(Of RectangularCoordinate)

#End Region

#Region " Visual "

    ''' <summary>
    ''' Compared against SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints when drawing
    ''' points and their labels.
    ''' </summary>
    Private m_task As Integer
    Private m_showAxesLabels As Boolean

#End Region

#Region " Font and Color "

    Private m_font As Font
    Private m_color, m_keyColor, m_gridLineColor, m_gridFontColor, m_axesLineColor As Color

#End Region

#Region " Properties "

    Private _visible As Boolean = True
    ''' <summary>
    ''' Width and Height are set at the end of Refresh; Left and Top are set by the SetLocation and
    ''' AdjustLocation methods.
    ''' </summary>
    Private _width, _height, _left, _top As Integer

    Public Property Visible() As Boolean
      Get
        Return _visible
      End Get
      Set(ByVal value As Boolean)
        _visible = value
      End Set
    End Property

    Public Property Width() As Integer
      Get
        Return _width
      End Get
      Set(ByVal value As Integer)
        _width = value
      End Set
    End Property

    Public Property Height() As Integer
      Get
        Return _height
      End Get
      Set(ByVal value As Integer)
        _height = value
      End Set
    End Property

    Public Property Left() As Integer
      Get
        Return _left
      End Get
      Set(ByVal value As Integer)
        _left = value
      End Set
    End Property

    Public Property Top() As Integer
      Get
        Return _top
      End Get
      Set(ByVal value As Integer)
        _top = value
      End Set
    End Property

#End Region

#Region " Build "

    ''' <summary>
    ''' Rebuilds all grid lists from scratch and assigns each point a column and row index. Cell
    ''' sizes and positions are left for Refresh and the SetLocation methods to compute.
    ''' </summary>
    Public Sub Build(ByVal valueSet As RectangularCoordinatesValueSet)
      ' For XAxisMaxValue = 5 this gives 12 columns, indices 0 to 11, with the y-axis at index 6
      ' (= 12 \ 2 = max + 1).
      Dim totalColumns As Integer = valueSet.XAxisMaxValue * 2 + 2
      Dim totalRows As Integer = valueSet.YAxisMaxValue * 2 + 2
      m_coordinates = valueSet.Coordinates
      m_xAxisMaxValue = valueSet.XAxisMaxValue
      m_yAxisMaxValue = valueSet.YAxisMaxValue

      ' Clearing first makes repeated Builds replace the grid rather than append to it.
      m_columns.Clear()
      m_rows.Clear()
      m_cells.Clear()

      For columnIndex As Integer = 0 To totalColumns - 1
        Dim column As New Column
        m_columns.Add(column)
      Next

      For rowIndex As Integer = 0 To totalRows - 1
        Dim row As New Row
        m_rows.Add(row)
      Next

      ' Row-outer, column-inner order gives the row-major layout that Refresh's index arithmetic
      ' expects.
      For rowIndex As Integer = 0 To m_rows.Count - 1
        For columnIndex As Integer = 0 To m_columns.Count - 1
          Dim cell As New Cell
          cell.RowIndex = rowIndex
          cell.ColumnIndex = columnIndex
          m_cells.Add(cell)
        Next
      Next

      ' rowKey rebases the fixed case table so that row = YAxisMaxValue + 1 - CoordinateY for any
      ' maximum.
      Dim rowKey As Integer = 10 - m_yAxisMaxValue
      For index As Integer = 0 To m_coordinates.Count - 1
        m_coordinates(index).Task = m_task
        ' x runs left to right: x = -max lands on column 1 and x = 0 on column max + 1, the axis
        ' column; for max 5 and x = 3 the column is 9.
        m_coordinates(index).Column = m_coordinates(index).CoordinateX + m_xAxisMaxValue + 1

        ' Only y from -10 to 10 is handled; any other y leaves Row at its previous value. Worked
        ' example: max 5 gives 12 rows and rowKey 5, so y = 3 maps to 12 - 14 + 5 = 3, y = 0 maps
        ' to row 6 (the x-axis) and y = -5 maps to row 11.
        Select Case m_coordinates(index).CoordinateY
          Case -10
            m_coordinates(index).Row = m_rows.Count - 1 + rowKey
          Case -9
            m_coordinates(index).Row = m_rows.Count - 2 + rowKey
          Case -8
            m_coordinates(index).Row = m_rows.Count - 3 + rowKey
          Case -7
            m_coordinates(index).Row = m_rows.Count - 4 + rowKey
          Case -6
            m_coordinates(index).Row = m_rows.Count - 5 + rowKey
          Case -5
            m_coordinates(index).Row = m_rows.Count - 6 + rowKey
          Case -4
            m_coordinates(index).Row = m_rows.Count - 7 + rowKey
          Case -3
            m_coordinates(index).Row = m_rows.Count - 8 + rowKey
          Case -2
            m_coordinates(index).Row = m_rows.Count - 9 + rowKey
          Case -1
            m_coordinates(index).Row = m_rows.Count - 10 + rowKey
          Case 0
            m_coordinates(index).Row = m_rows.Count - 11 + rowKey
          Case 1
            m_coordinates(index).Row = m_rows.Count - 12 + rowKey
          Case 2
            m_coordinates(index).Row = m_rows.Count - 13 + rowKey
          Case 3
            m_coordinates(index).Row = m_rows.Count - 14 + rowKey
          Case 4
            m_coordinates(index).Row = m_rows.Count - 15 + rowKey
          Case 5
            m_coordinates(index).Row = m_rows.Count - 16 + rowKey
          Case 6
            m_coordinates(index).Row = m_rows.Count - 17 + rowKey
          Case 7
            m_coordinates(index).Row = m_rows.Count - 18 + rowKey
          Case 8
            m_coordinates(index).Row = m_rows.Count - 19 + rowKey
          Case 9
            m_coordinates(index).Row = m_rows.Count - 20 + rowKey
          Case 10
            m_coordinates(index).Row = m_rows.Count - 21 + rowKey
        End Select
      Next
    End Sub

#End Region

#Region " Refresh "

    ''' <summary>
    ''' Applies fonts, colours and task, derives the square cell size from gridSize, resets every
    ''' cell and optionally writes axis numbers into cells. It needs Build to have filled the lists,
    ''' and it must run before SetLocationLeft/Top, which read the cell size.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)

      m_font = font
      m_color = color
      m_keyColor = keyColor
      m_gridLineColor = gridLineColor
      m_axesLineColor = axesLineColor
      m_gridFontColor = gridFontColor
      m_showAxesLabels = showAxesLabels

      m_task = task

      ' The larger of the two counts decides the size so the whole grid fits inside gridSize. With
      ' gridSize 400 and 12 columns by 12 rows, rows are used: 400 \ 12 = 33, giving a 396 by 396
      ' grid.
      If m_columns.Count > m_rows.Count Then
        Try
          ' Integer division drops the remainder. An empty grid (no Build yet) divides by zero,
          ' which is swallowed, leaving the previous cell size in place.
          m_columnWidth = gridSize \ m_columns.Count
        Catch ex As DivideByZeroException
        End Try
        m_rowHeight = m_columnWidth
      Else
        Try
          m_rowHeight = gridSize \ m_rows.Count
        Catch ex As DivideByZeroException
        End Try
        m_columnWidth = m_rowHeight
      End If

      ' These totals can be smaller than gridSize by up to count - 1 because of the truncated
      ' division.
      m_innerWidth = m_columnWidth * m_columns.Count
      m_innerHeight = m_rowHeight * m_rows.Count

      For Each column As Column In m_columns
        column.Height = m_innerHeight
      Next

      For Each row As Row In m_rows
        row.Width = m_innerWidth
      Next

      ' Every cell is cleared of text and axis flags, so a Refresh with showAxes False removes any
      ' earlier numbers.
      For Each cell As Cell In m_cells
        cell.Width = m_columnWidth
        cell.Height = m_rowHeight
        cell.Refresh(font, gridFontColor, keyColor)
        cell.Text = String.Empty
        cell.IsYAxis = False
        cell.IsXAxis = False
      Next

      ' x numbers go into cells of the x-axis row (index YAxisMaxValue + 1), one per column from 1
      ' upward. y numbers go into the column just left of the y-axis (index XAxisMaxValue), one
      ' per row from the bottom upward. Each loop raises its value by 1 per step and skips 0.
      If showAxes Then
        Dim xValue As Integer = MyMath.Utilities.ChangePositiveToNegative(m_xAxisMaxValue)
        Dim rowIndexOfAxis As Integer = m_rows.Count \ 2
        Dim columnIndexOfAxis As Integer = m_columns.Count \ 2
        Dim cell As Cell
        For columnIndex As Integer = 1 To m_columns.Count - 1
          If xValue <> 0 Then
            ' Row-major index of row YAxisMaxValue + 1, column columnIndex. For a 12 by 12 grid
            ' and columnIndex 3 this is 12 * 6 + 3 = 75.
            cell = m_cells(m_columns.Count * (m_yAxisMaxValue + 1) + columnIndex)
            ' The integer is converted implicitly to the cell's string Text.
            cell.Text = xValue
            cell.IsXAxis = True
            cell.Alignment = StringAlignment.Center
            cell.LineAlignment = StringAlignment.Near
          End If
          xValue += 1
        Next
        Dim yValue As Integer = MyMath.Utilities.ChangePositiveToNegative(m_yAxisMaxValue)
        ' Walks from the bottom row up, so the values increase going up the grid, matching Build's
        ' row mapping.
        For rowIndex As Integer = m_rows.Count - 1 To 1 Step -1
          If yValue <> 0 Then
            cell = m_cells(rowIndex * m_columns.Count + m_xAxisMaxValue)
            cell.Text = yValue
            cell.IsYAxis = True
            cell.Alignment = StringAlignment.Far
            cell.LineAlignment = StringAlignment.Center
          End If
          yValue += 1
        Next
      End If

      ' Task has to be pushed into existing points here because Build copies m_task only at build
      ' time.
      For index As Integer = 0 To m_coordinates.Count - 1
        m_coordinates(index).Task = m_task
      Next

      ' Width matches the grid exactly, while Height reports 10 more than the grid; the Singles
      ' round to Integer here.
      Width = m_innerWidth - 0
      Height = m_innerHeight + 10

    End Sub

#End Region

#Region " RefreshKeyColor "

    ''' <summary>
    ''' Changes only the key colour held by cells, without resetting their text or sizes as Refresh
    ''' does.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
      For Each cell As Cell In m_cells
        cell.RefreshKeyColor(keyColor)
      Next
    End Sub

#End Region

#Region " Set Location "

    ''' <summary>
    ''' Positions everything horizontally from left. Each row starts at left, and column i sits at
    ''' left + i * columnWidth. Cells and points copy their column's Left, so a point lies on its
    ''' column's vertical line. Build must have run, and Refresh must have run first, or every
    ''' column collapses onto left. A point whose Column is outside 0..Count-1 makes the lookup
    ''' throw.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)

      Me.Left = left
      m_innerLeft = left

      Dim currentLeft As Single = left
      Dim columnWidth As Single = m_columnWidth
      ' All rows share the same left edge and span Width from there.
      For Each row As Row In m_rows
        row.SetLocationLeft(currentLeft)
      Next
      For Each column As Column In m_columns
        column.SetLocationLeft(currentLeft)
        currentLeft += columnWidth
      Next
      For Each cell As Cell In m_cells
        ' Must follow the column loop, since it reads the columns' freshly set Left.
        cell.SetLocationLeft(m_columns(cell.ColumnIndex).Left)
      Next
      For index As Integer = 0 To m_coordinates.Count - 1
        ' Example: left 10, width 33, x = 0 with max 5 gives column 6 and Left 10 + 6 * 33 = 208,
        ' the y-axis line.
        m_coordinates(index).Left = m_columns(m_coordinates(index).Column).Left
      Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of SetLocationLeft. Row j sits at top + j * rowHeight, and cells and
    ''' points take their row's Top, so a point lies on its row's horizontal line.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top
      m_innerTop = top

      Dim currentTop As Single = top
      Dim rowHeight As Single = m_rowHeight
      For Each column As Column In m_columns
        column.SetLocationTop(currentTop)
      Next
      For Each row As Row In m_rows
        row.SetLocationTop(currentTop)
        currentTop += rowHeight
      Next
      For Each cell As Cell In m_cells
        cell.SetLocationTop(m_rows(cell.RowIndex).Top)
      Next
      For index As Integer = 0 To m_coordinates.Count - 1
        m_coordinates(index).Top = m_rows(m_coordinates(index).Row).Top
      Next
    End Sub

#End Region

#Region " Adjust Location "

    ''' <summary>
    ''' Shifts every stored left by the same delta instead of recomputing from the cell size, so
    ''' relative placement set by SetLocationLeft is kept.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      Me.Left += leftAdjustment
      m_innerLeft += leftAdjustment

      For Each row As Row In m_rows
        row.AdjustLocationLeft(leftAdjustment)
      Next
      For Each column As Column In m_columns
        column.AdjustLocationLeft(leftAdjustment)
      Next
      For Each cell As Cell In m_cells
        cell.AdjustLocationLeft(leftAdjustment)
      Next
      ' Points are shifted directly, not re-read from their column, so they move the same amount
      ' as the lines.
      For Each coordinate As RectangularCoordinate In m_coordinates
          coordinate.Left += leftAdjustment
      Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      Me.Top += topAdjustment
      m_innerTop += topAdjustment

      For Each row As Row In m_rows
        row.AdjustLocationTop(topAdjustment)
      Next
      For Each column As Column In m_columns
        column.AdjustLocationTop(topAdjustment)
      Next
      For Each cell As Cell In m_cells
        cell.AdjustLocationTop(topAdjustment)
      Next
      For Each coordinate As RectangularCoordinate In m_coordinates
        coordinate.Top += topAdjustment
      Next
    End Sub

#End Region

#Region " Font Color Change "

    ''' <summary>
    ''' Sets the cell colour directly and keeps the value for the x and y letters drawn by
    ''' DrawXYLabels.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal myColor As Color)
      m_gridFontColor = myColor
      For Each cell As Cell In m_cells
        cell.Color = myColor
      Next
    End Sub

#End Region

#Region " Drawing "

#Region " Draw "

    ''' <summary>
    ''' Paints layers in order, later ones on top: grid lines, the two axes with arrows, points,
    ''' axis numbers, point labels, then the optional x and y letters. Every position is stored
    ''' unzoomed and drawn as value * zoom - offset.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)
      ' Starts at 1, so column 0 (the left border) and row 0 (the top border) are never drawn as
      ' grid lines.
      For columnIndex As Integer = 1 To m_columns.Count - 1
        m_columns(columnIndex).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1)
      Next
      For rowIndex As Integer = 1 To m_rows.Count - 1
        m_rows(rowIndex).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1)
      Next
      ' Index Count \ 2 equals max + 1, the axis line; it is redrawn over its grid line in the
      ' axes colour, 1.5 units thick, with arrow caps.
      m_columns(m_columns.Count \ 2).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5)
      m_rows(m_rows.Count \ 2).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5)

      DrawCoordinates(myGraphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)

      ' x-axis numbers are shifted by half a column so the text is centred on a vertical line.
      ' y-axis numbers are shifted up half a row so the text is centred on a horizontal line.
      For index As Integer = 0 To m_cells.Count - 1
        If m_cells(index).IsYAxis Then
          m_cells(index).Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 0, m_rowHeight / 2)
        End If
        If m_cells(index).IsXAxis Then
          m_cells(index).Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, m_columnWidth / 2, 0)
        End If
      Next
      DrawCoordinateLabels(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

      If m_showAxesLabels Then
        DrawXYLabels(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      End If

    End Sub

#Region " DrawCoordinates "

    ''' <summary>
    ''' Fills an 8 by 8 unit circle centred on each point's Left/Top, scaled by zoom. Points whose
    ''' Task is IdentifyPoints always appear in the main colour. Other points appear only when
    ''' drawKey is set, in the key colour.
    ''' </summary>
    Public Sub DrawCoordinates(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean, toPrinter As Boolean)
      If graphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      Dim brush As SolidBrush = Nothing
      For Each coordinate As RectangularCoordinate In m_coordinates
        ' Subtracting 4 before scaling centres the circle: a point at Left 208 with zoom 2 and no
        ' offset gives x = 408 and width 16.
        Dim x As Single = (coordinate.Left - 4) * zoom - offsetLeft
        Dim y As Single = (coordinate.Top - 4) * zoom - offsetTop
        Dim w As Single = 8 * zoom
        Dim h As Single = 8 * zoom
        Dim r As New RectangleF(x, y, w, h)
        ' One brush is created and disposed per drawn point.
        If coordinate.Task = Enumerations.SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints Then
          brush = New SolidBrush(m_color)
          graphics.FillEllipse(brush, r)
          brush.Dispose()
        Else
          If drawKey Then
            brush = New SolidBrush(m_keyColor)
            graphics.FillEllipse(brush, r)
            brush.Dispose()
          End If
        End If
      Next
      If brush IsNot Nothing Then
        brush.Dispose()
      End If
    End Sub

#End Region

#Region " DrawCoordinateLabels "

    ''' <summary>
    ''' Draws each point's Label down and to the right of its dot, using the same task and drawKey
    ''' rules as DrawCoordinates, with a zoomed copy of the grid font.
    ''' </summary>
    Public Sub DrawCoordinateLabels(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)
      If graphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      Dim brush As SolidBrush = Nothing
      Dim font As New Font(m_font.Name, m_font.Size * zoom, m_font.Style)
      ' The offsets scale with the zoomed font: a font height of 20 gives adjustY 2, so a label
      ' starts 6 pixels right of and 2 pixels below the point's scaled position.
      Dim adjustY As Single = font.Height / 10

      ' The caller's StringFormat is cloned so that changing alignment here leaves it untouched.
      Dim mySF As StringFormat = CType(myStringFormat.Clone(), StringFormat)
      mySF.Alignment = StringAlignment.Near
      mySF.LineAlignment = StringAlignment.Near

      For Each coordinate As RectangularCoordinate In m_coordinates
        Dim x As Single = coordinate.Left * zoom + adjustY * 3 - offsetLeft
        Dim y As Single = coordinate.Top * zoom + adjustY * 1 - offsetTop
        If coordinate.Task = Enumerations.SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints Then
          brush = New SolidBrush(m_color)
          graphics.DrawString(coordinate.Label, font, brush, x, y, mySF)
          brush.Dispose()
        Else
          If drawKey Then
            brush = New SolidBrush(m_keyColor)
            graphics.DrawString(coordinate.Label, font, brush, x, y, mySF)
            brush.Dispose()
          End If
        End If
      Next
      If brush IsNot Nothing Then
        brush.Dispose()
      End If
      font.Dispose()
      mySF.Dispose()
    End Sub

#End Region

#Region " DrawXYLabels "

    ''' <summary>
    ''' Writes the italic letters x and y in the grid font colour. The x sits outside the left
    ''' border, vertically centred on the horizontal axis. The y sits below the bottom border,
    ''' horizontally centred on the vertical axis.
    ''' </summary>
    Public Sub DrawXYLabels(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)
      If graphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      Dim brush As SolidBrush = Nothing
      ' The letters are 2.25 points larger than the grid font; height and width are measured
      ' before zooming, as the layout below works in unzoomed units.
      Dim fontSize As Single = m_font.Size + 2.25
      Dim font As Font = FontUtilities.GetFullStyleSerifFont(fontSize, FontStyle.Italic)
      Dim fontHeight As Single = FontUtilities.GetFontHeight(font)
      Dim fontWidth As Single = Utilities.GetStringWidth("x", font)
      ' Placed by the unzoomed font, drawn in it zoomed, so the letters scale with the grid.
      font = New Font(font.Name, font.Size * zoom, font.Style)

      Dim mySF As StringFormat = CType(myStringFormat.Clone(), StringFormat)
      mySF.Alignment = StringAlignment.Near
      mySF.LineAlignment = StringAlignment.Near

      brush = New SolidBrush(m_gridFontColor)

      ' Offset of the horizontal axis from the grid top: rowHeight * (rows \ 2), for example 33 *
      ' 6 = 198.
      Dim relTop As Single = m_rowHeight * (m_rows.Count \ 2)
      ' The x letter's right edge ends 2 units before the grid's left edge.
      Dim x As Single = (Me.Left - fontWidth - 2) * zoom - offsetLeft
      Dim y As Single = (Me.Top + relTop - fontHeight / 2) * zoom - offsetTop
      graphics.DrawString("x", font, brush, x, y, mySF)

      ' The y letter starts at the grid's bottom edge, centred on the vertical axis at columnWidth
      ' * (columns \ 2).
      relTop = m_rowHeight * m_rows.Count
      Dim relLeft As Single = m_columnWidth * (m_columns.Count \ 2)
      x = (Me.Left + relLeft - fontWidth / 2) * zoom - offsetLeft
      y = (Me.Top + relTop) * zoom - offsetTop
      graphics.DrawString("y", font, brush, x, y, mySF)

      If brush IsNot Nothing Then
        brush.Dispose()
      End If
    End Sub

#End Region

#End Region

#End Region

#Region " Interface "

#Region " ICloneable "

    ''' <summary>
    ''' MemberwiseClone copies all fields, so the font reference is shared with the original. The
    ''' four collection fields are then replaced with the results of TCollection.Clone instead of
    ''' keeping the original references.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim copy As RectangularCoordinatesGrid = CType(Me.MemberwiseClone(), RectangularCoordinatesGrid)
      copy.m_columns = CType(m_columns.Clone(), TCollection(Of Column))
      copy.m_rows = CType(m_rows.Clone(), TCollection(Of Row))
      copy.m_cells = CType(m_cells.Clone(), TCollection(Of Cell))
      copy.m_coordinates = CType(m_coordinates.Clone(), TCollection(Of RectangularCoordinate))
      Return copy
    End Function

#End Region

#End Region

#Region " Column "

    ''' <summary>
    ''' One vertical grid line. Left and Top are its start, and Height comes from Refresh as the
    ''' full grid height.
    ''' </summary>
    Private Class Column
      Implements ICloneable

      Private _height, _left, _top As Single

#Region " Properties "

      Public Property Height() As Single
        Get
          Return _height
        End Get
        Set(ByVal value As Single)
          _height = value
        End Set
      End Property
      Public Property Left() As Single
        Get
          Return _left
        End Get
        Set(ByVal value As Single)
          _left = value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return _top
        End Get
        Set(ByVal value As Single)
          _top = value
        End Set
      End Property

#End Region

#Region " SetLocation "

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub
      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

#End Region

#Region " AdjustLocation "

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
      End Sub
      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
      End Sub

#End Region

#Region " Drawing "

      ''' <summary>
      ''' Draws the line from (Left, Top) down to (Left, Top + Height). Positions are scaled by zoom
      ''' and shifted by the offsets, and the pen width is lineWidth * zoom.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean, ByVal lineWidth As Single)
        If graphics Is Nothing Then
          Throw New ArgumentNullException("graphics")
        End If

        Dim penWidth As Single = lineWidth * zoom
        Dim pen As New Pen(color, penWidth)
        If drawArrows Then
          ' A V of two strokes from the tip (0, 0) back to (±4, -6), used as the same open
          ' arrowhead cap on both ends.
          Dim myPath As New GraphicsPath()
          myPath.AddLine(0, 0, -4, -6)
          myPath.AddLine(0, 0, 4, -6)
          Dim arrowCap As New CustomLineCap(Nothing, myPath)
          pen.CustomStartCap = arrowCap
          pen.CustomEndCap = arrowCap
          arrowCap.Dispose()
          myPath.Dispose()
        End If
        Dim x1 As Single = Left * zoom - offsetLeft
        Dim x2 As Single = Left * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = (Top + Height) * zoom - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)
        pen.Dispose()
      End Sub

#End Region

#Region " Interface "

#Region " ICloneable "

      Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As Column = CType(Me.MemberwiseClone(), Column)

        Return copy
      End Function

#End Region

#End Region

    End Class

#End Region

#Region " Row "

    Private Class Row
      Implements ICloneable

      Private _width, _left, _top As Single

#Region " Properties "

      Public Property Width() As Single
        Get
          Return _width
        End Get
        Set(ByVal value As Single)
          _width = value
        End Set
      End Property
      Public Property Left() As Single
        Get
          Return _left
        End Get
        Set(ByVal value As Single)
          _left = value
        End Set
      End Property
      Public Property Top() As Single
        Get
          Return _top
        End Get
        Set(ByVal value As Single)
          _top = value
        End Set
      End Property

#End Region

#Region " SetLocation "

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub
      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

#End Region

#Region " AdjustLocation "

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
      End Sub
      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
      End Sub

#End Region

#Region " Drawing "

      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean, ByVal lineWidth As Single)
        If graphics Is Nothing Then
          Throw New ArgumentNullException("graphics")
        End If

        Dim penWidth As Single = lineWidth * zoom
        Dim pen As New Pen(color, penWidth)
        If drawArrows Then
          Dim myPath As New GraphicsPath()
          myPath.AddLine(0, 0, -4, -6)
          myPath.AddLine(0, 0, 4, -6)
          Dim arrowCap As New CustomLineCap(Nothing, myPath)
          pen.CustomStartCap = arrowCap
          pen.CustomEndCap = arrowCap
          arrowCap.Dispose()
          myPath.Dispose()
        End If
        Dim x1 As Single = Left * zoom - offsetLeft
        Dim x2 As Single = (Left + Width) * zoom - offsetLeft
        Dim y1 As Single = Top * zoom - offsetTop
        Dim y2 As Single = Top * zoom - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)
        pen.Dispose()
      End Sub

#End Region

#Region " Interface "

#Region " ICloneable "

      Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As Row = CType(Me.MemberwiseClone(), Row)

        Return copy
      End Function

#End Region

#End Region

    End Class

#End Region

#Region " Cell "

    ''' <summary>
    ''' One grid cell, addressed by its row and column index. Only cells flagged as axis cells are
    ''' drawn by the grid; their Text holds an axis number.
    ''' </summary>
    Private Class Cell
      Implements ICloneable

      Private _columnIndex, _rowIndex As Integer
      Private _width, _height, _left, _top As Single
      Private _text As String = String.Empty
      Private _font As Font
      Private _color, _keyColor As Color
      Private _alignment, _lineAlignment As StringAlignment
      ''' <summary>
      ''' No method shown sets _answer, so it keeps its initial value unless changed elsewhere.
      ''' </summary>
      Private _isXAxis, _isYAxis, _answer As Boolean

#Region " Properties "

      Public Property ColumnIndex() As Integer
        Get
          Return _columnIndex
        End Get
        Set(ByVal value As Integer)
          _columnIndex = value
        End Set
      End Property

      Public Property RowIndex() As Integer
        Get
          Return _rowIndex
        End Get
        Set(ByVal value As Integer)
          _rowIndex = value
        End Set
      End Property

      Public Property Width() As Single
        Get
          Return _width
        End Get
        Set(ByVal value As Single)
          _width = value
        End Set
      End Property
      Public Property Height() As Single
        Get
          Return _height
        End Get
        Set(ByVal value As Single)
          _height = value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return _left
        End Get
        Set(ByVal value As Single)
          _left = value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return _top
        End Get
        Set(ByVal value As Single)
          _top = value
        End Set
      End Property

      Public Property Text() As String
        Get
          Return _text
        End Get
        Set(ByVal value As String)
          _text = value
        End Set
      End Property

      Public Property Font() As Font
        Get
          Return _font
        End Get
        Set(ByVal value As Font)
          _font = value
        End Set
      End Property

      Public Property Color() As Color
        Get
          Return _color
        End Get
        Set(ByVal value As Color)
          _color = value
        End Set
      End Property

      Public Property KeyColor() As Color
        Get
          Return _keyColor
        End Get
        Set(ByVal value As Color)
          _keyColor = value
        End Set
      End Property

      Public Property Alignment() As StringAlignment
        Get
          Return _alignment
        End Get
        Set(ByVal value As StringAlignment)
          _alignment = value
        End Set
      End Property

      Public Property LineAlignment() As StringAlignment
        Get
          Return _lineAlignment
        End Get
        Set(ByVal value As StringAlignment)
          _lineAlignment = value
        End Set
      End Property

      Public Property IsXAxis() As Boolean
        Get
          Return _isXAxis
        End Get
        Set(ByVal value As Boolean)
          _isXAxis = value
        End Set
      End Property

      Public Property IsYAxis() As Boolean
        Get
          Return _isYAxis
        End Get
        Set(ByVal value As Boolean)
          _isYAxis = value
        End Set
      End Property

      ''' <summary>
      ''' When true, Draw shows the text only if drawKey is set, and then in the key colour.
      ''' </summary>
      Public ReadOnly Property Answer() As Boolean
        Get
          Return _answer
        End Get
      End Property

#End Region

#Region " SetLocation "

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub
      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

#End Region

#Region " AdjustLocation "

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
      End Sub
      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
      End Sub

#End Region

#Region " Refresh "

      Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Font = font
        Me.Color = color
        Me.KeyColor = keyColor
      End Sub

      Public Sub RefreshKeyColor(ByVal keyColor As Color)
        Me.KeyColor = keyColor
      End Sub

#End Region

#Region " Drawing "

      ''' <summary>
      ''' Draws Text in a rectangle two cells wide and one cell high. The x position depends on the
      ''' axis flag, so the text lines up with the grid lines, and adjustLeft/adjustTop shift the
      ''' rectangle before scaling.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal adjustLeft As Single, ByVal adjustTop As Single)
        If graphics Is Nothing Then
          Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
          Throw New ArgumentNullException("stringFormat")
        End If

        Dim brush As New SolidBrush(Me.Color)
        Dim keyBrush As New SolidBrush(Me.KeyColor)
        Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        Dim rect As RectangleF

        Dim x As Single
        ' With the grid's adjustLeft of half a cell, an x-axis cell's rectangle spans Left - Width
        ' to Left + Width. Centre alignment then puts the number on the column's own line. A
        ' y-axis rectangle ends at Left + Width, the y-axis line, so far alignment presses the
        ' number against the axis.
        If IsXAxis Then
          x = (Left - Width / 2 - adjustLeft) * zoom - offsetLeft
        Else
          If IsYAxis Then
            x = (Left - Width - adjustLeft) * zoom - offsetLeft
          Else
            x = (Left - adjustLeft) * zoom - offsetLeft
          End If
        End If
        Dim y As Single = (Top - adjustTop) * zoom - offsetTop
        ' Double width lets a multi-digit number such as -10 spill past a single cell.
        Dim w As Single = Width * 2 * zoom
        Dim h As Single = Height * zoom
        rect = New RectangleF(x, y, w, h)

        Dim mySF As StringFormat = CType(myStringFormat.Clone(), StringFormat)
        mySF.Alignment = Alignment
        mySF.LineAlignment = LineAlignment

        ' Cells not flagged as answers always draw in Color, regardless of drawKey.
        If Answer Then
          If drawKey Then
            graphics.DrawString(Text, font, keyBrush, rect, mySF)
          End If
        Else
          graphics.DrawString(Text, font, brush, rect, mySF)
        End If

        brush.Dispose()
        keyBrush.Dispose()
        font.Dispose()
        mySF.Dispose()

      End Sub

#End Region

#Region " Interface "

#Region " ICloneable "

      Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As Cell = CType(Me.MemberwiseClone(), Cell)

        Return copy
      End Function

#End Region

#End Region

    End Class

#End Region

  End Class

End Namespace
