' Lays out and paints a coordinate grid with square cells, numbered axes, a set of plotted points
' with labels, and one straight line y = slope·x + intercept clipped to the grid. Build sizes the
' grid from a value set's axis maxima and maps each point to a column and row index. Refresh then
' sets the cell size from a size budget and writes the axis numbers into cells. SetLocationLeft
' and SetLocationTop turn those indices into positions, and AdjustLocationLeft/Top shift
' everything afterwards, so Draw depends on these having run in that order. Draw paints grid
' lines, axes, the line, dots and text in a fixed layering, scaling by zoom and subtracting scroll
' offsets; the nested Column, Row and Cell classes each hold one grid line or text box and draw
' themselves.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Coordinates


  Partial Public Class PlotLinesGrid
    Implements ICloneable


#Region " Member Variables "

    ''' <summary>
    ''' Slope and whole-number intercept of the line that DrawCoordinateLine draws, both copied from
    ''' the value set in Build.
    ''' </summary>
    Private m_slope As Single
    Private m_intercept As Integer

    ''' <summary>
    ''' Cell size in unzoomed drawing units. Refresh keeps the two equal, so cells are square and
    ''' one grid step has the same length on both axes.
    ''' </summary>
    Private m_columnWidth As Single
    Private m_rowHeight As Single
    ''' <summary>
    ''' Total grid size: cell size times column or row count, e.g. 18 × 22 = 396 for a 22-column
    ''' grid.
    ''' </summary>
    Private m_innerWidth As Single
    Private m_innerHeight As Single
    ''' <summary>
    ''' Grid origin set by SetLocationLeft/Top and moved by AdjustLocationLeft/Top; m_centerX and
    ''' m_centerY track the middle of the inner area in the same way.
    ''' </summary>
    Private m_innerLeft As Single
    Private m_innerTop As Single
    Private m_centerX As Single
    Private m_centerY As Single
    ''' <summary>
    ''' Length of one axis unit, equal to the row height. DrawCoordinateLine multiplies
    ''' slope-intercept values by it.
    ''' </summary>
    Private m_gridSpacing As Single

    ''' <summary>
    ''' Grid lines and text boxes. Column c stands for x = c − xMax − 1 and row r for y = yMax + 1 −
    ''' r, so index 0 of each is the outer edge. Cells are stored row by row, with cell (r, c) at
    ''' index r × column count + c.
    ''' </summary>
    Private m_columns As New TCollection(Of Column)
    Private m_rows As New TCollection(Of Row)
    Private m_cells As New TCollection(Of Cell)

    ''' <summary>
    ''' Axis maxima from the last Build; they set the grid size and where the axis labels go.
    ''' </summary>
    Private m_xAxisMaxValue As Integer
    Private m_yAxisMaxValue As Integer
    Private m_showAxesLabels As Boolean

    ''' <summary>
    ''' Points to plot. Build fills in their Column and Row, and the location methods fill in their
    ''' Left and Top.
    ''' </summary>
    Private m_coordinates As New TCollection(Of PlotLinesCoordinate)

#End Region


    '******************************************************
    '
    '  Member Variables
    '
    '******************************************************

    Private m_task As Integer

    ''' <summary>
    ''' Drawing settings captured by Refresh. When m_task equals TaskType.PlotLines_PlotPoints,
    ''' m_color paints the dots, the line and their labels. For any other task, m_keyColor paints
    ''' them, and only when drawKey is set. The grid colors style the lines and the axis numbers.
    ''' </summary>
    Private m_font As Font
    Private m_color As Color
    Private m_keyColor As Color
    Private m_gridLineColor As Color
    Private m_gridFontColor As Color
    Private m_axesLineColor As Color

    Public Property Visible As Boolean = True

    ''' <summary>
    ''' Outer bounds in drawing units. Refresh sets Width and Height, and the location methods set
    ''' Left and Top.
    ''' </summary>
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer


    '******************************************************
    '
    '  Build
    '
    '******************************************************

    Public Sub Build(ByVal valueSet As PlotLinesValueSet)

      '----------------------------------------
      '  Determine the number of rows and columns
      '
      '  Note: For the y axis add
      '        length of y axis * 2 + 2
      '
      '----------------------------------------
      Dim xLength As Integer = valueSet.XAxisMaxValue * 2 + 2
      ' There is one line per whole value from −max to max, plus index 0 for the outer edge at
      ' −max − 1. For example, xMax 10 and yMax 5 give 22 columns and 12 rows. The inner area
      ' still spans −max − 1 to max + 1, because the last column's width reaches past its own
      ' line.
      Dim yLength As Integer = valueSet.YAxisMaxValue * 2 + 2

      '----------------------------------------
      '  Assign the rounded set of coordinates
      '----------------------------------------
      m_coordinates = valueSet.Coordinates

      '----------------------------------------
      '  Store values
      '----------------------------------------
      m_xAxisMaxValue = valueSet.XAxisMaxValue
      ' Stored before the coordinate loop below, which needs m_yAxisMaxValue to compute the row
      ' adjustment.
      m_yAxisMaxValue = valueSet.YAxisMaxValue

      m_slope = valueSet.Slope
      m_intercept = valueSet.Intercept


      '----------------------------------------
      '  Clear columns, rows and cells
      '----------------------------------------
      m_columns.Clear()
      ' Clearing first lets Build run again with a different value set without leaving old lines
      ' or cells behind.
      m_rows.Clear()
      m_cells.Clear()

      Dim myColumn As Column
      Dim myRow As Row
      Dim myCell As Cell

      '----------------------------------------
      '  Add columns
      '----------------------------------------
      For c As Integer = 0 To (xLength - 1)
        myColumn = New Column
        m_columns.Add(myColumn)
      Next c

      '----------------------------------------
      '  Add rows
      '----------------------------------------
      For r As Integer = 0 To (yLength - 1)
        myRow = New Row
        m_rows.Add(myRow)
      Next r

      '----------------------------------------
      '  Add cells to grid
      '----------------------------------------
      For m As Integer = 0 To m_rows.Count - 1
        ' Cells are added row by row, so cell (m, n) lands at index m × column count + n. Refresh
        ' relies on this when it picks the cells that carry axis labels.
        For n As Integer = 0 To m_columns.Count - 1
          myCell = New Cell
          myCell.RowIndex = m
          myCell.ColumnIndex = n
          m_cells.Add(myCell)
        Next n
      Next m


      '----------------------------------------
      '  Assign the row for each coordinate
      '  Assign the column for each coordinate
      '----------------------------------------
      Dim adjustment As Integer = 10 - m_yAxisMaxValue

      '----------------------------------------
      '  Loop through each coordinate
      '----------------------------------------
      For i As Integer = 0 To m_coordinates.Count - 1

        '----------------------------------------
        '  Assign the row based on CoordinateY value
        '----------------------------------------
        m_coordinates(i).Column = CInt(m_coordinates(i).CoordinateX + m_xAxisMaxValue + 1.0F)

        ' Column = CInt(x + xMax + 1) puts x = 0 on column xMax + 1, the y axis; CInt rounds
        ' halves to even, so x = 2.5 with xMax 10 gives 14. Once adjustment = 10 − yMax is added,
        ' each case works out to row = yMax + 1 − y. With yMax 5 there are 12 rows, so y = 0 gives
        ' 12 − 11 + 5 = 6 (the x axis row) and y = 5 gives 1. Only whole values from −10 to 10
        ' match a case; any other value leaves Row as it was. SetLocationTop indexes rows with the
        ' result, so y must lie within ±yMax.
        Select Case m_coordinates(i).CoordinateY
          Case -10.0F
            m_coordinates(i).Row = (m_rows.Count - 1) + adjustment
          Case -9.0F
            m_coordinates(i).Row = (m_rows.Count - 2) + adjustment
          Case -8.0F
            m_coordinates(i).Row = (m_rows.Count - 3) + adjustment
          Case -7.0F
            m_coordinates(i).Row = (m_rows.Count - 4) + adjustment
          Case -6.0F
            m_coordinates(i).Row = (m_rows.Count - 5) + adjustment
          Case -5.0F
            m_coordinates(i).Row = (m_rows.Count - 6) + adjustment
          Case -4.0F
            m_coordinates(i).Row = (m_rows.Count - 7) + adjustment
          Case -3.0F
            m_coordinates(i).Row = (m_rows.Count - 8) + adjustment
          Case -2.0F
            m_coordinates(i).Row = (m_rows.Count - 9) + adjustment
          Case -1.0F
            m_coordinates(i).Row = (m_rows.Count - 10) + adjustment
          Case 0.0F
            m_coordinates(i).Row = (m_rows.Count - 11) + adjustment
          Case 1.0F
            m_coordinates(i).Row = (m_rows.Count - 12) + adjustment
          Case 2.0F
            m_coordinates(i).Row = (m_rows.Count - 13) + adjustment
          Case 3.0F
            m_coordinates(i).Row = (m_rows.Count - 14) + adjustment
          Case 4.0F
            m_coordinates(i).Row = (m_rows.Count - 15) + adjustment
          Case 5.0F
            m_coordinates(i).Row = (m_rows.Count - 16) + adjustment
          Case 6.0F
            m_coordinates(i).Row = (m_rows.Count - 17) + adjustment
          Case 7.0F
            m_coordinates(i).Row = (m_rows.Count - 18) + adjustment
          Case 8.0F
            m_coordinates(i).Row = (m_rows.Count - 19) + adjustment
          Case 9.0F
            m_coordinates(i).Row = (m_rows.Count - 20) + adjustment
          Case 10.0F
            m_coordinates(i).Row = (m_rows.Count - 21) + adjustment
        End Select

      Next i

    End Sub


    '******************************************************
    '
    '  Refresh
    '
    '******************************************************

    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)

      '----------------------------------------
      '  Assign member variables
      '----------------------------------------
      m_font = font
      m_color = color
      m_keyColor = keyColor

      m_gridLineColor = gridLineColor
      m_axesLineColor = axesLineColor
      m_gridFontColor = gridFontColor

      m_showAxesLabels = showAxesLabels

      m_task = task

      '----------------------------------------
      '  Get the number of rows or columns
      '  which are greater
      '----------------------------------------
      If m_columns.Count > m_rows.Count Then
        '----------------------------------------
        '  Adjust column width
        '  column width = rowheight
        '----------------------------------------
        Try : m_columnWidth = gridSize \ m_columns.Count : Catch ex As DivideByZeroException : End Try
        ' The larger count decides the square cell size, so the whole grid fits inside gridSize.
        ' Integer division keeps sizes whole: gridSize 400 with 22 columns and 12 rows gives 400 \
        ' 22 = 18 for both sides.
        m_rowHeight = m_columnWidth
      Else
        '----------------------------------------
        '  Adjust row height
        '  row height = columnWidth
        '----------------------------------------
        Try : m_rowHeight = gridSize \ m_rows.Count : Catch ex As DivideByZeroException : End Try
        ' When both counts are 0 this branch runs. The caught DivideByZeroException leaves
        ' m_rowHeight at its earlier value, which then becomes the column width as well.
        m_columnWidth = m_rowHeight
      End If

      '----------------------------------------
      '  Inner width & height
      '----------------------------------------
      m_innerWidth = m_columnWidth * m_columns.Count
      ' Continuing the example, the inner area is 18 × 22 = 396 wide and 18 × 12 = 216 high; the
      ' side with fewer cells leaves part of gridSize unused.
      m_innerHeight = m_rowHeight * m_rows.Count

      '----------------------------------------
      '  Grid spacing
      '----------------------------------------
      m_gridSpacing = m_rowHeight

      ' Every column line runs the full inner height and every row line the full inner width, so
      ' the location methods only need to set Left and Top.
      For Each column As Column In m_columns
        column.Height = m_innerHeight
        column.Width = m_columnWidth
      Next column

      For Each row As Row In m_rows
        row.Width = m_innerWidth
        row.Height = m_rowHeight
      Next row

      For Each cell As Cell In m_cells
        cell.Width = m_columnWidth
        cell.Height = m_rowHeight

        ' Text and axis flags are cleared on every refresh, so labels from an earlier call
        ' disappear when showAxes is False. Alignment is not reset, but it only matters for cells
        ' that get text below.
        cell.Refresh(font, gridFontColor, keyColor)
        cell.Text = String.Empty
        cell.IsYAxis = False
        cell.IsXAxis = False
      Next cell


      '----------------------------------------
      '  Refresh x axis cells
      '----------------------------------------
      If showAxes = True Then

        '----------------------------------------
        '  Refresh the x axis 
        '----------------------------------------
        Dim currentValue As Integer = MathResourceStudio7.MyMath.Utilities.ChangePositiveToNegative(m_xAxisMaxValue)
        Dim rowIndex As Integer = (m_rows.Count \ 2)
        Dim columnIndex As Integer = (m_columns.Count \ 2)
        Dim myCell As Cell

        '----------------------------------------
        For c As Integer = 1 To m_columns.Count - 1

          ' X labels go in row yMax + 1, the x axis row, one per column starting at 1. The value
          ' rises by one per column from the helper's result. With a result of −10 and xMax 10,
          ' columns 1 to 21 get −10 to 10, and column 11 (the y axis) stays blank because its
          ' value is 0.
          If currentValue <> 0 Then
            myCell = Me.m_cells(m_columns.Count * (m_yAxisMaxValue + 1) + c)
            myCell.Text = CStr(currentValue)
            myCell.IsXAxis = True
            ' Center/Near alignment, together with the half-column shift that Draw passes, centres
            ' each number under its vertical line, just below the axis.
            myCell.Alignment = StringAlignment.Center
            myCell.LineAlignment = StringAlignment.Near
          End If
          currentValue = currentValue + 1
        Next c


        '----------------------------------------
        '  Refresh the y axis 
        '----------------------------------------
        currentValue = MathResourceStudio7.MyMath.Utilities.ChangePositiveToNegative(m_yAxisMaxValue)

        ' Walks the rows from the bottom up, so values rise towards the top. Row Count − 1 takes
        ' the helper's result; row yMax + 1, the x axis, reaches 0 and stays blank when that
        ' result is −yMax.
        For r As Integer = (m_rows.Count - 1) To 1 Step -1

          If currentValue <> 0 Then
            '----------------------------------------
            myCell = Me.m_cells(r * m_columns.Count + m_xAxisMaxValue)
            ' Cell r × column count + xMax is in column xMax, the column just left of the y axis.
            myCell.Text = CStr(currentValue)
            myCell.IsYAxis = True
            ' Far alignment, with the box twice the cell width that Cell.Draw builds, makes each
            ' number end exactly at the y axis line.
            myCell.Alignment = StringAlignment.Far
            myCell.LineAlignment = StringAlignment.Center
          End If
          currentValue = currentValue + 1
        Next r

      End If


      ' Outer size reported to callers. CInt rounds the Single sizes, and Height adds 10 to the
      ' inner height.
      Me.Width = CInt(Me.m_innerWidth)
      Me.Height = CInt(Me.m_innerHeight + 10)

    End Sub


    '******************************************************
    '
    '  RefreshKeyColor
    '
    '******************************************************

    Public Sub RefreshKeyColor(ByVal keyColor As Color)

      '----------------------------------------
      '  Assign member variables
      '----------------------------------------
      For Each cell As Cell In m_cells
        ' Changes only the color that key text in cells is drawn with. m_keyColor, which paints
        ' the dots and the line, is not touched here.
        cell.RefreshKeyColor(keyColor)
      Next cell

    End Sub


    '******************************************************
    '
    '  SetLocationLeft
    '
    '******************************************************

    Public Sub SetLocationLeft(ByVal left As Integer)

      ' Must follow Refresh, because the column spacing used below is the cell width that Refresh
      ' sets.
      Me.Left = left
      Me.m_innerLeft = left

      Dim x As Single = left
      Dim columnSpacing As Single = Me.m_columnWidth
      Dim columnIndex As Integer

      ' Every row line starts at the grid's left edge; only the columns step across.
      For Each row As Row In Me.m_rows
        row.SetLocationLeft(x)
      Next row

      Me.m_centerX = left + (m_innerWidth / 2)

      ' Column c gets left + c × width. For example, left 100 with width 18 puts the y axis column
      ' of a 22-column grid at 100 + 11 × 18 = 298.
      For Each column As Column In Me.m_columns
        column.SetLocationLeft(x)
        x = x + columnSpacing
      Next

      ' Cells and points copy their column's Left, so this must come after the column loop. A
      ' point's Left is then the exact x of its vertical line, and DrawCoordinates centres the dot
      ' on it.
      For Each cell As Cell In Me.m_cells
        cell.SetLocationLeft(Me.m_columns.Item(cell.ColumnIndex).Left)
      Next cell

      '----------------------------------------
      '  Update the Column and Left value
      '  for each coordinate
      '----------------------------------------
      For i As Integer = 0 To Me.m_coordinates.Count - 1
        ' Column must be a valid index from Build, which holds for x from −xMax − 1 to xMax.
        columnIndex = Me.m_coordinates(i).Column
        Me.m_coordinates(i).Left = Me.m_columns(columnIndex).Left
      Next i

    End Sub


    '******************************************************
    '
    '  SetLocationTop
    '
    '******************************************************

    Public Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top
      Me.m_innerTop = top

      Dim y As Single = top
      Dim rowSpacing As Single = Me.m_rowHeight
      Dim rowIndex As Integer

      ' The x axis row yMax + 1 sits at top + (yMax + 1) × height, which equals top + innerHeight
      ' / 2, the same place as m_centerY.
      Me.m_centerY = top + (m_innerHeight / 2)

      For Each column As Column In Me.m_columns
        column.SetLocationTop(y)
      Next column

      ' Row r gets top + r × height, while every column line starts at the grid's top edge.
      For Each row As Row In Me.m_rows
        row.SetLocationTop(y)
        y = y + rowSpacing
      Next row

      For Each cell As Cell In Me.m_cells
        ' Cells and points copy their row's Top, so this must come after the row loop.
        cell.SetLocationTop(m_rows.Item(cell.RowIndex).Top)
      Next cell

      '----------------------------------------
      '  Update the Row and Top value
      '  for each coordinate
      '----------------------------------------
      For i As Integer = 0 To Me.m_coordinates.Count - 1
        ' Row must be a valid index from Build, which requires y within ±yMax.
        rowIndex = Me.m_coordinates(i).Row
        Me.m_coordinates(i).Top = Me.m_rows(rowIndex).Top
      Next i

    End Sub


    '******************************************************
    '
    '  AdjustLocationLeft
    '
    '******************************************************

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      ' Shifts every stored position by the same amount instead of recomputing from indices, so
      ' the layout made by SetLocationLeft is kept. It assumes those positions were set first.
      Me.Left = Me.Left + leftAdjustment
      Me.m_innerLeft += leftAdjustment
      Me.m_centerX += leftAdjustment

      For Each row As Row In Me.m_rows : row.AdjustLocationLeft(leftAdjustment) : Next row
      For Each column As Column In Me.m_columns : column.AdjustLocationLeft(leftAdjustment) : Next column
      For Each cell As Cell In Me.m_cells : cell.AdjustLocationLeft(leftAdjustment) : Next cell
      For Each coordinate As PlotLinesCoordinate In Me.m_coordinates : coordinate.Left += leftAdjustment : Next coordinate

    End Sub


    '******************************************************
    '
    '  AdjustLocationTop
    '
    '******************************************************

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      ' Same shift as AdjustLocationLeft, applied vertically to every row, column, cell and point.
      Me.Top = Me.Top + topAdjustment
      Me.m_innerTop += topAdjustment
      Me.m_centerY += topAdjustment

      For Each row As Row In Me.m_rows : row.AdjustLocationTop(topAdjustment) : Next row
      For Each column As Column In Me.m_columns : column.AdjustLocationTop(topAdjustment) : Next column
      For Each cell As Cell In Me.m_cells : cell.AdjustLocationTop(topAdjustment) : Next cell
      For Each coordinate As PlotLinesCoordinate In Me.m_coordinates : coordinate.Top += topAdjustment : Next coordinate

    End Sub


    '******************************************************
    '
    '  ApplyFontColorChange
    '
    '******************************************************

    Public Sub ApplyFontColorChange(ByVal myColor As Color)

      ' Only the text color changes. Cells receive it as their Color, the same field that Refresh
      ' fills from gridFontColor.
      Me.m_gridFontColor = myColor

      For Each cell As Cell In Me.m_cells
        cell.Color = myColor
      Next cell

    End Sub


    '******************************************************
    '
    '  Draw
    '
    '******************************************************

    Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      '----------------------------------------
      '  Draw columns
      '----------------------------------------
      For c As Integer = 1 To m_columns.Count - 1
        ' Starts at 1 because index 0 is the grid's outer edge, which gets no line. The axis
        ' column is included here and then drawn again below in the axes color.
        m_columns(c).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1.0F)
      Next c

      '----------------------------------------
      '  Draw rows
      '----------------------------------------
      For r As Integer = 1 To m_rows.Count - 1
        ' Same rule for rows: the top edge at index 0 is skipped, and the x axis row is overdrawn
        ' afterwards.
        m_rows(r).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1.0F)
      Next r

      '----------------------------------------
      '  Draw axes lines
      '----------------------------------------
      m_columns(m_columns.Count \ 2).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5F)
      ' Index Count \ 2 is xMax + 1 for columns and yMax + 1 for rows, the lines for x = 0 and y =
      ' 0. They are drawn after the grid, 1.5 times as wide and with arrows at both ends, so they
      ' paint over the grid lines beneath them.
      m_rows(m_rows.Count \ 2).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5F)

      '----------------------------------------
      '  Draw coordinates
      '----------------------------------------
      DrawCoordinateLine(myGraphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)
      ' Runs after DrawCoordinateLine, so the dots paint over the line; all text comes after both.
      DrawCoordinates(myGraphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)

      '----------------------------------------
      '  Draw Text
      '----------------------------------------
      For i As Integer = 0 To Me.m_cells.Count - 1
        ' Only cells marked as axis labels are drawn. Y labels shift up half a row so their box is
        ' centred on the row line; x labels shift left half a column so their box is centred on
        ' the column line.
        If Me.m_cells(i).IsYAxis = True Then Me.m_cells(i).Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 0, m_rowHeight / 2)
        If Me.m_cells(i).IsXAxis = True Then Me.m_cells(i).Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, m_columnWidth / 2, 0)
      Next i

      '----------------------------------------
      '  Draw Coordinate Labels
      '----------------------------------------
      DrawCoordinateLabels(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

      '----------------------------------------
      '  Draw XY Labels
      '----------------------------------------
      If m_showAxesLabels = True Then DrawXYLabels(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub


    '******************************************************
    '
    '  DrawCoordinates
    '
    '******************************************************

    Public Sub DrawCoordinates(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      '----------------------------------------
      '  This routine draws the plot point
      '----------------------------------------
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      ' One brush variable is reused: it is disposed and recreated for each point, then disposed
      ' once more after the loop.
      Dim brush As SolidBrush = Nothing
      Dim left, top, width, height As Single
      Dim myRectangle1 As RectangleF

      For Each coordinate As PlotLinesCoordinate In Me.m_coordinates

        ' Draws an 8 × 8 dot centred on the point, 4 units back from Left and Top, then scaled by
        ' zoom and shifted by the offset. For example, Left 298, zoom 2 and offset 50 give x = 538
        ' and width 16.
        left = ((coordinate.Left - 4.0F) * zoom) - offsetLeft
        top = ((coordinate.Top - 4.0F) * zoom) - offsetTop
        width = 8.0F * zoom
        height = 8.0F * zoom

        myRectangle1 = New RectangleF(left, top, width, height)

        ' For the plot-points task, dots always show in m_color. For any other task they appear
        ' only when drawKey is True, in the key color.
        If m_task = TaskType.PlotLines_PlotPoints Then

          If brush IsNot Nothing Then brush.Dispose()
          brush = New SolidBrush(Me.m_color)
          graphics.FillEllipse(brush, myRectangle1)

        Else
          If drawKey = True Then
            If brush IsNot Nothing Then brush.Dispose()
            brush = New SolidBrush(Me.m_keyColor)
            graphics.FillEllipse(brush, myRectangle1)
          End If

        End If
      Next coordinate

      If brush IsNot Nothing Then brush.Dispose()

    End Sub


    '******************************************************
    '
    '  DrawCoordinateLabels
    '
    '******************************************************

    Public Sub DrawCoordinateLabels(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      '----------------------------------------
      '  This routine draws the plot point
      '  label
      '----------------------------------------
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim brush As SolidBrush = Nothing
      Dim left, top As Single
      ' The font is scaled by zoom so label size follows the grid. fontHeight is a tenth of the
      ' zoomed font's height and is used as the offset unit below.
      Dim myFont As New Font(m_font.Name, m_font.Size * zoom, m_font.Style)
      Dim fontHeight As Single = CSng(myFont.Height / 10)
      ' A clone is changed instead, so the caller's StringFormat keeps its own alignment.
      Dim myStringFormat2 As StringFormat = CType(myStringFormat.Clone, StringFormat)

      myStringFormat2.Alignment = StringAlignment.Near
      myStringFormat2.LineAlignment = StringAlignment.Near


      For Each coordinate As PlotLinesCoordinate In Me.m_coordinates

        ' Each label starts three tenths of a font height to the right of the point and one tenth
        ' below it. Because fontHeight comes from the zoomed font, these gaps scale with zoom.
        left = (coordinate.Left * zoom) + fontHeight * 3.0F - offsetLeft
        top = (coordinate.Top * zoom) + fontHeight * 1.0F - offsetTop

        ' Same color rule as the dots: always shown in m_color for the plot-points task, otherwise
        ' only with the key in the key color.
        If m_task = TaskType.PlotLines_PlotPoints Then

          If brush IsNot Nothing Then brush.Dispose()
          brush = New SolidBrush(Me.m_color)
          graphics.DrawString(coordinate.Label, myFont, brush, left, top, myStringFormat2)

        Else
          If drawKey = True Then
            If brush IsNot Nothing Then brush.Dispose()
            brush = New SolidBrush(Me.m_keyColor)
            graphics.DrawString(coordinate.Label, myFont, brush, left, top, myStringFormat2)
          End If

        End If
      Next coordinate

      If brush IsNot Nothing Then brush.Dispose()
      myFont.Dispose()
      myStringFormat2.Dispose()

    End Sub


    '******************************************************
    '
    '  DrawCoordinateLine
    '
    '******************************************************

    Public Sub DrawCoordinateLine(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim pen As Pen = Nothing
      Dim l1x, l1y, l2x, l2y As Single
      ' The pen is 2 units wide before zoom.
      Dim width As Single = (2 * zoom)

      Try

        ' Works in unzoomed units measured from where the axes cross, with y pointing up. A value
        ' of b grid steps is b × m_gridSpacing, so y = m·x + b becomes y = m·x + bc in these
        ' units.
        Dim m As Single = Me.m_slope        ' Slope of the line
        Dim b As Single = Me.m_intercept    ' Y-intercept of the line

        '----------------------------------------
        '  Define a few numbers
        '----------------------------------------
        ' Left edge of the grid
        Dim i As Integer = (m_columns.Count \ 2)
        Dim j As Integer = (m_rows.Count \ 2)
        ' i = xMax + 1, so the box reaches one cell past the last numbered line, out to the grid's
        ' outer edge. The y half-size j is taken from the row count in the same way.
        Dim leftx As Single = (-i * m_gridSpacing)
        ' The box reaches ±i and ±j grid steps, e.g. ±11 × 18 = ±198 on a 22 × 22 grid with
        ' 18-unit cells.
        Dim rightx As Single = (i * m_gridSpacing)
        Dim bottomy As Single = (j * m_gridSpacing)
        Dim topy As Single = (-j * m_gridSpacing)
        ' With spacing 18 and intercept 3, bc is 54.
        Dim bc As Single = (m_gridSpacing * b)

        '----------------------------------------
        '  Find the endpoint of the line
        '  Starting with the right x value,
        '  work backwards in increments of
        '  1.0, and stop when the point
        '  is found on the grid
        '----------------------------------------
        Dim l2X1 As Single
        Dim l2Y1 As Single

        ' Steps one unit left from twice the right edge. The first point tested lies outside the
        ' box, so the first hit is where the line leaves the box on its right side: slope 2 with
        ' bc 54 stops at x = 72, y = 198, the top edge. If no point from x = 0 rightward lies in
        ' the box, the loop ends without a hit and l2x and l2y keep their initial 0.
        For l2X1 = rightx * 2 To 0 Step -1.0F
          '----------------------------------------
          ' Use the slope and no-intercept after
          ' adding the inner y-intercept
          '----------------------------------------
          l2Y1 = m * l2X1 + (bc)
          '----------------------------------------
          ' Check to see if the point is on the grid,
          ' and stop searching when it is found
          '----------------------------------------
          If l2Y1 <= bottomy And l2Y1 >= topy And l2X1 <= rightx And l2X1 >= leftx Then
            '----------------------------------------
            ' Adjust then return the new values
            '----------------------------------------
            l2x = l2X1 + i * m_gridSpacing + Me.Left
            ' Converts to screen units. x shifts by i steps so the y axis sits at Left + i ×
            ' spacing. y flips because screen y grows downward: with y at most bottomy, |y −
            ' bottomy| equals bottomy − y, so 198 maps to Top. The example point lands at (Left +
            ' 270, Top).
            l2y = Math.Abs(l2Y1 - (bottomy)) + Me.Top
            Exit For
          End If
        Next l2X1


        ' Starting with the left x value,
        ' work up in increments of 1.0 and stop
        ' when the point is found on the grid
        '----------------------------------------
        Dim l1X1 As Single
        Dim l1Y1 As Single

        ' Mirror search from twice the left edge, moving right. The example stops at x = −126, y =
        ' −198, the bottom edge, which maps to (Left + 72, Top + 396). Both searches test whole
        ' units only, so an end can fall up to one unit inside the exact edge.
        For l1X1 = -rightx * 2 To 0 Step 1.0F
          l1Y1 = m * l1X1 + (bc)
          '----------------------------------------
          ' Check to see if the point is on the grid,
          ' and stop searching when it is found
          '----------------------------------------
          If l1Y1 <= bottomy And l1Y1 >= topy And l1X1 <= rightx And l1X1 >= leftx Then
            '----------------------------------------
            ' Adjust then return the new values
            '----------------------------------------
            l1x = l1X1 + i * m_gridSpacing + Me.Left
            l1y = Math.Abs(l1Y1 - (bottomy)) + Me.Top
            Exit For
          End If
        Next l1X1

        ' Zoom and scroll offset are applied only after both ends are found, so the searches run
        ' in the same unzoomed units as the grid positions.
        l1x = (l1x * zoom) - (offsetLeft)
        l2x = (l2x * zoom) - (offsetLeft)
        l1y = (l1y * zoom) - (offsetTop)
        l2y = (l2y * zoom) - (offsetTop)

        ' Same color rule as the dots: always m_color for the plot-points task, otherwise drawn
        ' only with the key, in the key color.
        If m_task = TaskType.PlotLines_PlotPoints Then

          pen = New Pen(Me.m_color, width)
          graphics.DrawLine(pen, l1x, l1y, l2x, l2y)

        Else
          If drawKey = True Then
            pen = New Pen(Me.m_keyColor, width)
            graphics.DrawLine(pen, l1x, l1y, l2x, l2y)
          End If
        End If

      Finally
        ' Finally disposes the pen even if drawing throws; pen stays Nothing when no line is
        ' drawn.
        If pen IsNot Nothing Then pen.Dispose()
      End Try

    End Sub


    '******************************************************
    '
    '  DrawXYLabels
    '
    '******************************************************

    Public Sub DrawXYLabels(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim brush As SolidBrush = Nothing
      Dim left, top As Single

      ' The axis letters use an italic font 2.25 larger than the grid font's size.
      Dim size As Single = CSng(Me.m_font.Size + 2.25)

      Dim myFont As Font = FontUtilities.GetFullStyleSerifFont(size, FontStyle.Italic)
      Dim fontHeight As Single = FontUtilities.GetFontHeight(myFont)


      ' The width of "x" is used to place both letters, the "x" on the left and the "y" below.
      Dim stringWidth As Single = Utilities.GetStringWidth("x", myFont)
      ' Placed by the unzoomed font, drawn in it zoomed, so the letters scale with the grid.
      myFont = New Font(myFont.Name, myFont.Size * zoom, myFont.Style)

      Dim myStringFormat2 As StringFormat = CType(myStringFormat.Clone, StringFormat)
      myStringFormat2.Alignment = StringAlignment.Near
      myStringFormat2.LineAlignment = StringAlignment.Near

      brush = New SolidBrush(Me.m_gridFontColor)
      ' Distance from Top to the x axis row: (yMax + 1) rows.
      Dim spacing As Single = Me.m_rowHeight * (Me.m_rows.Count \ 2)

      ' "x" sits just left of the grid, with its right edge 2 units before Left, and half the font
      ' height is subtracted so it is centred vertically on the x axis line.
      left = ((Me.Left - stringWidth) - 2) * zoom - offsetLeft
      top = ((Me.Top + spacing) - (fontHeight / 2)) * zoom - offsetTop
      graphics.DrawString("x", myFont, brush, left, top, myStringFormat2)

      spacing = Me.m_rowHeight * Me.m_rows.Count
      spacing = Me.m_columnWidth * (Me.m_columns.Count \ 2)
      ' "y" is centred on the y axis column using the measured width of "x", and sits just below
      ' the grid's bottom edge.
      left = ((Me.Left + spacing) - (stringWidth / 2)) * zoom - offsetLeft
      top = (Me.Top + (Me.m_rowHeight * Me.m_rows.Count)) * zoom - offsetTop
      graphics.DrawString("y", myFont, brush, left, top, myStringFormat2)

      If brush IsNot Nothing Then brush.Dispose()


    End Sub


#Region " Column Class "

    '****************************************************************************
    '
    '  Class:  Column
    '
    '****************************************************************************

    Private Class Column
      Implements ICloneable


#Region " Member Variables "

      ''' <summary>
      ''' Position and size in unzoomed units. Refresh sets Height to the whole inner height, so
      ''' each column line spans the grid.
      ''' </summary>
      Public Property Height As Single
      Public Property Left As Single
      Public Property Top As Single
      Public Property Width As Single

#End Region


#Region " SetLocationLeft "

      '******************************************************
      '
      '  SetLocationLeft
      '
      '******************************************************

      Public Sub SetLocationLeft(ByVal left As Single)

        Me.Left = left

      End Sub

#End Region


#Region " SetLocationTop "

      '******************************************************
      '
      '  SetLocationTop
      '
      '******************************************************

      Public Sub SetLocationTop(ByVal top As Single)

        Me.Top = top

      End Sub

#End Region


#Region " AdjustLocationLeft "

      '******************************************************
      '
      '  AdjustLocationLeft
      '
      '******************************************************

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Me.Left += leftAdjustment

      End Sub

#End Region


#Region " AdjustLocationTop "

      '******************************************************
      '
      '  AdjustLocationTop
      '
      '******************************************************

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Me.Top += topAdjustment

      End Sub

#End Region


#Region " Draw "

      '******************************************************
      '
      '  Draw
      '
      '******************************************************

      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean, ByVal lineWidth As Single)

        '----------------------------------------
        '  This routine draws a vertical line.
        '----------------------------------------
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim pen As Pen
        Dim x1, y1, x2, y2 As Single
        Dim width As Single = lineWidth * zoom

        '----------------------------------------
        '  Create pen
        '----------------------------------------
        pen = New Pen(color, width)

        If drawArrows = True Then

          Dim path As New System.Drawing.Drawing2D.GraphicsPath()

          path.AddLine(0, 0, -4, -6)   ' This is the side of the arrow at 0,0
          path.AddLine(0, 0, 4, -6)    ' This is the other side at 0, 0


          ' The cap path is two strokes from the line end back to (±4, −6), forming an open
          ' arrowhead. Setting it as both start and end cap gives arrows at both ends; only the
          ' axes are drawn with drawArrows True.
          Dim custLineCap As New System.Drawing.Drawing2D.CustomLineCap(Nothing, path)
          pen.CustomStartCap = custLineCap
          pen.CustomEndCap = custLineCap
          custLineCap.Dispose()
          path.Dispose()

        End If

        ' Both ends share the same x. For example, Left 298, Top 40, Height 396, zoom 1 and zero
        ' offsets run the line from (298, 40) to (298, 436).
        x1 = (Me.Left) * zoom - offsetLeft
        x2 = (Me.Left) * zoom - offsetLeft
        y1 = (Me.Top) * zoom - offsetTop
        y2 = (Me.Top + Me.Height) * zoom - offsetTop

        graphics.DrawLine(pen, x1, y1, x2, y2)
        pen.Dispose()

      End Sub

#End Region


#Region " Clone "

      '******************************************************
      '
      '  Clone 
      '
      '******************************************************

      Public Function Clone() As Object Implements System.ICloneable.Clone

        '----------------------------------------
        '  Clone this member's values to a
        '  newly created object
        '----------------------------------------
        Return Me.MemberwiseClone

      End Function

#End Region

    End Class

#End Region


#Region " Row Class "

    '****************************************************************************
    '
    '  Class:  Row
    '
    '****************************************************************************

    Private Class Row
      Implements ICloneable


#Region " Member Variables "

      ''' <summary>
      ''' Position and size in unzoomed units. Refresh sets Width to the whole inner width, so each
      ''' row line crosses the grid.
      ''' </summary>
      Public Property Width As Single
      Public Property Left As Single
      Public Property Top As Single
      Public Property Height As Single

#End Region


#Region " SetLocationLeft "

      '******************************************************
      '
      '  SetLocationLeft
      '
      '******************************************************

      Public Sub SetLocationLeft(ByVal left As Single)

        Me.Left = left

      End Sub

#End Region


#Region " SetLocationTop "

      '******************************************************
      '
      '  SetLocationTop
      '
      '******************************************************

      Public Sub SetLocationTop(ByVal top As Single)

        Me.Top = top

      End Sub

#End Region


#Region " AdjustLocationLeft "

      '******************************************************
      '
      '  AdjustLocationLeft
      '
      '******************************************************

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Me.Left += leftAdjustment

      End Sub

#End Region


#Region " AdjustLocationTop "

      '******************************************************
      '
      '  AdjustLocationTop
      '
      '******************************************************

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Me.Top += topAdjustment

      End Sub

#End Region


#Region " Draw "

      '******************************************************
      '
      '  Draw
      '
      '******************************************************

      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean, ByVal lineWidth As Single)

        '----------------------------------------
        '  This routine draws a horizontal line.
        '----------------------------------------
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim pen As Pen
        Dim x1, y1, x2, y2 As Single
        Dim width As Single = lineWidth * zoom

        '----------------------------------------
        '  Create pen
        '----------------------------------------
        pen = New Pen(color, width)

        If drawArrows = True Then

          Dim path As New System.Drawing.Drawing2D.GraphicsPath()

          path.AddLine(0, 0, -4, -6)   ' This is the side of the arrow at 0,0
          path.AddLine(0, 0, 4, -6)    ' This is the other side at 0, 0


          Dim custLineCap As New System.Drawing.Drawing2D.CustomLineCap(Nothing, path)
          pen.CustomStartCap = custLineCap
          pen.CustomEndCap = custLineCap
          custLineCap.Dispose()
          path.Dispose()

        End If

        ' Both ends share the same y; the line runs from Left to Left + Width, scaled by zoom and
        ' shifted by the offsets.
        x1 = (Me.Left) * zoom - offsetLeft
        x2 = (Me.Left + Me.Width) * zoom - offsetLeft
        y1 = (Me.Top) * zoom - offsetTop
        y2 = (Me.Top) * zoom - offsetTop

        graphics.DrawLine(pen, x1, y1, x2, y2)
        pen.Dispose()

      End Sub

#End Region


#Region " Clone "

      '******************************************************
      '
      '  Clone 
      '
      '******************************************************

      Public Function Clone() As Object Implements System.ICloneable.Clone

        '----------------------------------------
        '  Clone this member's values to a
        '  newly created object
        '----------------------------------------
        Return Me.MemberwiseClone

      End Function

#End Region

    End Class

#End Region


#Region " Cell Class "

    '****************************************************************************
    '
    '  Class:  Cell
    '
    '****************************************************************************

    Private Class Cell
      Implements ICloneable


#Region " Member Variables "

      ''' <summary>
      ''' Position in the grid: the cell's index in the grid's collection is RowIndex × column count
      ''' + ColumnIndex.
      ''' </summary>
      Public Property ColumnIndex As Integer
      Public Property RowIndex As Integer

      Public Property Width As Single
      Public Property Height As Single

      Public Property Left As Single
      Public Property Top As Single
      ''' <summary>
      ''' Empty except in the axis-label cells that Refresh fills.
      ''' </summary>
      Public Property Text As String = String.Empty

      ''' <summary>
      ''' Set by Refresh: Color is the grid font color and KeyColor the key color.
      ''' ApplyFontColorChange and RefreshKeyColor later replace one or the other.
      ''' </summary>
      Public Property Font As Font
      Public Property Color As Color
      Public Property KeyColor As Color

      Public Property Alignment As System.Drawing.StringAlignment
      Public Property LineAlignment As System.Drawing.StringAlignment

      ''' <summary>
      ''' These flags decide which cells the grid draws at all and how Draw offsets each cell's box.
      ''' </summary>
      Public Property IsXAxis As Boolean
      Public Property IsYAxis As Boolean

      ''' <summary>
      ''' Read-only here; Draw uses it to choose between the key brush and the normal brush.
      ''' </summary>
      Public ReadOnly Property Answer As Boolean

#End Region


#Region " SetLocationLeft "

      '******************************************************
      '
      '  SetLocationLeft
      '
      '******************************************************

      Public Sub SetLocationLeft(ByVal left As Single)

        Me.Left = left

      End Sub

#End Region


#Region " SetLocationTop "

      '******************************************************
      '
      '  SetLocationTop
      '
      '******************************************************

      Public Sub SetLocationTop(ByVal top As Single)

        Me.Top = top

      End Sub

#End Region


#Region " AdjustLocationLeft "

      '******************************************************
      '
      '  AdjustLocationLeft
      '
      '******************************************************

      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Me.Left += leftAdjustment

      End Sub

#End Region


#Region " AdjustLocationTop "

      '******************************************************
      '
      '  AdjustLocationTop
      '
      '******************************************************

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Me.Top += topAdjustment

      End Sub

#End Region


#Region " Refresh "

      '******************************************************
      '
      '  Refresh
      '
      '******************************************************

      Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        '----------------------------------------
        '  Assign member variables
        '----------------------------------------
        Me.Font = font
        Me.Color = color
        Me.KeyColor = keyColor

      End Sub

#End Region


#Region " RefreshKeyColor "

      '******************************************************
      '
      '  RefreshKeyColor
      '
      '******************************************************

      Public Sub RefreshKeyColor(ByVal keyColor As Color)

        '----------------------------------------
        '  Assign member variable
        '----------------------------------------
        Me.KeyColor = keyColor

      End Sub

#End Region


#Region " Draw "

      '******************************************************
      '
      '  Draw
      '
      '******************************************************

      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal adjustLeft As Single, ByVal adjustTop As Single)

        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Both brushes and the zoomed font are created on every call and disposed at the end of
        ' it.
        Dim brush As New SolidBrush(Me.Color)
        Dim keyBrush As New SolidBrush(Me.KeyColor)
        Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)


        Dim x, y, w, h As Single
        Dim myRectangle As RectangleF

        ' The box is twice the cell width. X-axis labels move back half a width plus adjustLeft,
        ' so with Center alignment they centre on Left. Y-axis labels move back a full width, so
        ' with Far alignment their text ends at Left + Width, the next column's line.
        If Me.IsXAxis = True Then
          x = (Me.Left - Me.Width / 2 - adjustLeft) * zoom - offsetLeft

        ElseIf Me.IsYAxis = True Then
          x = (Me.Left - Me.Width - adjustLeft) * zoom - offsetLeft

        Else
          x = (Me.Left - adjustLeft) * zoom - offsetLeft
        End If

        ' Top minus adjustTop: when half a row is passed in, the box is centred on the row line,
        ' so y labels line up with their grid line.
        y = (Me.Top - adjustTop) * zoom - offsetTop
        w = (Me.Width * 2) * zoom
        h = (Me.Height) * zoom

        myRectangle = New RectangleF(x, y, w, h)


        ' A clone takes this cell's alignment, so the caller's StringFormat is left unchanged.
        Dim stringFormat2 As StringFormat = CType(myStringFormat.Clone, StringFormat)

        stringFormat2.Alignment = Me.Alignment
        stringFormat2.LineAlignment = Me.LineAlignment

        ' Answer text is drawn only when the key is shown, in KeyColor; all other text is always
        ' drawn in Color.
        If Me.Answer = True Then

          If drawKey = True Then
            graphics.DrawString(Me.Text, myFont, keyBrush, myRectangle, stringFormat2)
          End If

        Else
          graphics.DrawString(Me.Text, myFont, brush, myRectangle, stringFormat2)
        End If

        brush.Dispose()
        keyBrush.Dispose()
        myFont.Dispose()

      End Sub

#End Region


#Region " Clone "

      '******************************************************
      '
      '  Clone 
      '
      '******************************************************

      Public Function Clone() As Object Implements System.ICloneable.Clone

        '----------------------------------------
        '  Clone this member's values to a
        '  newly created object
        '----------------------------------------
        Return Me.MemberwiseClone

      End Function

#End Region

    End Class

#End Region


#Region " ICloneable "

    '******************************************************
    '
    '  Clone 
    '
    '******************************************************

    Public Function Clone() As Object Implements System.ICloneable.Clone

      '----------------------------------------
      '  Clone this member's values to a
      '  newly created object
      '----------------------------------------
      Dim x As PlotLinesGrid = CType(Me.MemberwiseClone, PlotLinesGrid)

      ' MemberwiseClone copies field values, so each of the four collection fields is replaced
      ' with that collection's Clone result. Whether the items inside are copied is up to
      ' TCollection.Clone, and the font and colors stay as MemberwiseClone copied them.
      x.m_columns = CType(Me.m_columns.Clone, TCollection(Of Column))
      x.m_rows = CType(Me.m_rows.Clone, TCollection(Of Row))
      x.m_cells = CType(Me.m_cells.Clone, TCollection(Of Cell))
      x.m_coordinates = CType(Me.m_coordinates.Clone, TCollection(Of PlotLinesCoordinate))

      Return x

    End Function

#End Region


  End Class

End Namespace
