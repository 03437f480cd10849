' Lays out and paints a square-celled coordinate grid with numbered axes and the straight line y =
' mx + b on a GDI+ Graphics. Build creates the row, column and cell collections from a
' SlopeInterceptValueSet's axis maxima and keeps its slope and intercept. Refresh then gives every
' part one cell size from a target grid size, stores fonts and colours, and writes axis numbers
' into cells. SetLocationLeft and SetLocationTop place the parts, and the AdjustLocation methods
' shift them. Draw paints grid lines, arrowed axes, the line, the numbers and the x/y letters,
' each mapped as position × zoom − offset, so calls must run Build, Refresh, then the location
' methods.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Drawing.Drawing2D

Namespace Coordinates

    Public Class SlopeInterceptGrid
        Implements ICloneable

        ''' <summary>
        ''' Slope and intercept are in grid units; DrawCoordinateLine multiplies the intercept by
        ''' m_gridSpacing to reach drawing units.
        ''' </summary>
        Private m_slope As Single
        Private m_intercept As Integer
        Private m_columnWidth As Single
        Private m_rowHeight As Single
        Private m_innerWidth As Single
        Private m_innerHeight As Single
        Private m_innerLeft As Single
        Private m_innerTop As Single
        Private m_centerX As Single
        Private m_centerY As Single
        ''' <summary>
        ''' Drawing distance between neighbouring grid lines; Refresh sets it to the row height,
        ''' which equals the column width because cells are square.
        ''' </summary>
        Private m_gridSpacing As Single

        ''' <summary>
        ''' Cells are stored row-major, so the cell at (row r, column c) sits at index r ×
        ''' columns.Count + c; the axis-label lookups in Refresh depend on this order.
        ''' </summary>
        Private m_columns As New TCollection(Of Column)
        Private m_rows As New TCollection(Of Row)
        Private m_cells As New TCollection(Of Cell)
        Private m_xAxisMaxValue As Integer
        Private m_yAxisMaxValue As Integer
        Private m_showAxesLabels As Boolean

        Private m_font As Font
        Private m_color As Color
        Private m_keyColor As Color
        Private m_gridLineColor As Color
        Private m_gridFontColor As Color
        Private m_axesLineColor As Color

#Region "Constructors"
        Public Sub New()

        End Sub
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Refresh sets Width and Height to the grid's drawing size, with Height 10 units taller to
        ''' leave room for the "y" letter; the location methods set Left and Top.
        ''' </summary>
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer

#End Region

        Public Sub Build(valueSet As SlopeInterceptValueSet)
            ' Each axis gets twice its maximum plus two cells, e.g. XAxisMaxValue 10 and
            ' YAxisMaxValue 5 give 22 columns and 12 rows, so the axes fall on the lines at index
            ' 11 and 6.
            Dim numColumns As Integer = (valueSet.XAxisMaxValue * 2) + 2
            Dim numRows As Integer = (valueSet.YAxisMaxValue * 2) + 2
            m_slope = valueSet.Slope
            m_intercept = valueSet.Intercept

            m_xAxisMaxValue = valueSet.XAxisMaxValue
            m_yAxisMaxValue = valueSet.YAxisMaxValue
            ' Clearing lets Build run again for a new value set; the new parts have zero size and
            ' position until Refresh and the location methods run.
            m_columns.Clear()
            m_rows.Clear()
            m_cells.Clear()

            ' Add columns

            For col As Integer = 0 To numColumns - 1
                Dim column As New Column()
                m_columns.Add(column)
            Next

            ' Add rows
            For row As Integer = 0 To numRows - 1
                Dim rowx As New Row()
                m_rows.Add(rowx)
            Next


            ' Rows outer and columns inner produce the row-major order the index arithmetic in
            ' Refresh relies on.
            For rowIndex As Integer = 0 To m_rows.Count - 1
                For colIndex As Integer = 0 To m_columns.Count - 1
                    Dim cell As New Cell()
                    cell.RowIndex = rowIndex
                    cell.ColumnIndex = colIndex
                    m_cells.Add(cell)
                Next
            Next

        End Sub

        ''' <summary>
        ''' Needs Build first, since sizes are divided out of the column and row counts and axis
        ''' numbers are written into existing cells.
        ''' </summary>
        Public Sub Refresh(font As Font, color As Color, keyColor As Color, gridSize As Integer, showAxes As Boolean,
                           gridLineColor As Color, axesLineColor As Color, gridFontColor As Color, showAxesLabels As Boolean)

            m_font = font
            m_color = color
            m_keyColor = keyColor
            m_gridLineColor = gridLineColor
            m_axesLineColor = axesLineColor
            m_gridFontColor = gridFontColor
            m_showAxesLabels = showAxesLabels

            ' The dimension with more parts is sized from gridSize, so the longer side fits; e.g.
            ' gridSize 440 with 22 columns and 12 rows gives 20 × 20 cells and a 440 × 240 inner
            ' area.
            If m_columns.Count > m_rows.Count Then

                ' size the columns first
                Try
                    ' Integer division truncates, so gridSize 450 over 22 columns still gives 20
                    ' and an inner width of 440, not 450.
                    m_columnWidth = gridSize \ m_columns.Count
                Catch ex As DivideByZeroException
                End Try
                m_rowHeight = m_columnWidth
            Else
                ' size the rows first
                Try

                    m_rowHeight = gridSize \ m_rows.Count
                Catch ex As DivideByZeroException

                End Try
                m_columnWidth = m_rowHeight
            End If


            m_innerWidth = m_columnWidth * m_columns.Count
            m_innerHeight = m_rowHeight * m_rows.Count

            m_gridSpacing = m_rowHeight

            ' Size the columns
            For Each column As Column In m_columns

                column.Height = m_innerHeight
                column.Width = m_columnWidth
            Next

            ' Size the rows
            For Each row As Row In m_rows

                row.Width = m_innerWidth
                row.Height = m_rowHeight
            Next


            ' Text and axis flags are cleared on every pass so numbers from an earlier Refresh do
            ' not remain when showAxes is off or the axis maxima change.
            For Each cell As Cell In m_cells

                cell.Width = m_columnWidth
                cell.Height = m_rowHeight
                cell.Refresh(font, gridFontColor, keyColor)
                cell.Text = String.Empty
                cell.IsYAxis = False
                cell.IsXAxis = False

            Next

            If showAxes Then


                Dim value As Integer = ChangePositiveToNegative(m_xAxisMaxValue)
                Dim cell As Cell

                Dim midX As Integer = m_rows.Count \ 2
                Dim midY As Integer = m_columns.Count \ 2

                'max index
                Dim max1 As Integer
                max1 = m_columns.Count - 1
                For xValueIndex As Integer = 1 To max1
                    If value <> 0 Then
                        ' X-axis numbers go in row YAxisMaxValue + 1, the x-axis row; with 22
                        ' columns and yMax 5 that is row 6, so indexes 133 to 153 for xValueIndex
                        ' 1 to 21.
                        cell = m_cells(m_columns.Count * (m_yAxisMaxValue + 1) + xValueIndex)
                        cell.Text = value
                        cell.IsXAxis = True
                        cell.Alignment = StringAlignment.Center
                        cell.LineAlignment = StringAlignment.Near
                    End If
                    ' The value starts from what ChangePositiveToNegative returns for the x
                    ' maximum and rises by one per column; a zero value is skipped so no number
                    ' lands on the origin.
                    value = value + 1
                Next  ' xval


                Dim yValue As Integer = ChangePositiveToNegative(m_yAxisMaxValue)

                ' Walking rows from the bottom up pairs the first, lowest value with the bottom
                ' row, so values rise toward the top of the grid.
                For yValueIndex As Integer = m_rows.Count - 1 To 1 Step -1
                    If yValue <> 0 Then
                        ' Column XAxisMaxValue is the one just left of the y axis (column count \
                        ' 2 = xMax + 1); Far alignment in Cell.Draw pushes each number against
                        ' that axis.
                        cell = m_cells(yValueIndex * m_columns.Count + m_xAxisMaxValue)

                        cell.Text = yValue
                        cell.IsYAxis = True
                        cell.Alignment = StringAlignment.Far
                        cell.LineAlignment = StringAlignment.Center
                    End If
                    yValue = yValue + 1
                Next

            End If

            ' The extra 10 units in Height match the space DrawXYLabels uses for the "y" letter
            ' below the grid.
            Width = CInt(m_innerWidth)
            Height = CInt(m_innerHeight + 10.0F)

        End Sub

        ''' <summary>
        ''' Only the cells' key colour changes; m_keyColor, which DrawCoordinateLine uses for the
        ''' line, keeps the value from Refresh.
        ''' </summary>
        Public Sub RefreshKeyColor(keyColor As Color)

            For Each cell As Cell In m_cells
                cell.RefreshKeyColor(keyColor)
            Next

        End Sub


        ''' <summary>
        ''' Needs Refresh first because column steps use m_columnWidth; every row starts at the
        ''' grid's left edge and spans its full width.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)

            Me.Left = left
            m_innerLeft = left
            Dim colLeft As Single = left
            Dim colWidth As Single = m_columnWidth

            For Each row As Row In m_rows

                row.SetLocationLeft(colLeft)
            Next

            ' center lines
            m_centerX = left + (m_innerWidth / 2)
            ' Columns are placed left to right one width apart, e.g. left 50 and width 20 put
            ' columns at 50, 70, 90 and so on.
            For Each column As Column In m_columns
                column.SetLocationLeft(colLeft)
                colLeft += colWidth
            Next

            For Each cell As Cell In m_cells
                ' Cells copy their column's left, so the column loop must run before this one.
                cell.SetLocationLeft(m_columns(cell.ColumnIndex).Left)
            Next


        End Sub

        ''' <summary>
        ''' Every column starts at the grid's top and spans its height, while rows are stepped down
        ''' one row height each; cells then copy their row's top.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)

            Me.Top = top
            m_innerTop = top
            Dim rowTop As Single = top
            Dim rowHeight As Single = m_rowHeight

            ' Vertical center line
            m_centerY = top + (m_innerHeight / 2)

            For Each column As Column In m_columns
                column.SetLocationTop(rowTop)
            Next

            For Each row As Row In m_rows
                row.SetLocationTop(rowTop)
                rowTop += rowHeight
            Next

            For Each cell As Cell In m_cells
                cell.SetLocationTop(m_rows(cell.RowIndex).Top)
            Next

        End Sub


        ''' <summary>
        ''' Every part moves by the same amount, so relative layout from the Set methods is kept
        ''' without recomputing it.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)

            Left += leftAdjustment
            m_innerLeft += leftAdjustment
            m_centerX += leftAdjustment

            For Each row As Row In m_rows
                row.AdjustLocationLeft(leftAdjustment)
            Next

            For Each column As Column In m_columns
                column.AdjustLocationLeft(leftAdjustment)
            Next

            For Each cell As Cell In m_cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next

        End Sub

        Public Sub AdjustLocationTop(topAdjustment As Integer)

            Top += topAdjustment
            m_innerTop += topAdjustment
            m_centerY += topAdjustment

            For Each row As Row In m_rows
                row.AdjustLocationTop(topAdjustment)
            Next

            For Each column As Column In m_columns
                column.AdjustLocationTop(topAdjustment)
            Next

            For Each cell As Cell In m_cells
                cell.AdjustLocationTop(topAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' m_gridFontColor is also the brush colour for the x/y letters, so both the numbers and
        ''' the letters pick up the change.
        ''' </summary>
        Public Sub ApplyFontColorChange(myColor As Color)
            m_gridFontColor = myColor

            For Each cell As Cell In m_cells
                cell.Color = myColor
            Next
        End Sub

        ''' <summary>
        ''' Order matters: grid lines, then axes over them, then the line, then numbers and letters
        ''' on top.
        ''' </summary>
        Public Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ' Index 0 starts at 1, so the line at the outer left edge and the one at the top edge
            ' are not drawn; the rest mark cell boundaries.
            For x As Integer = 1 To m_columns.Count - 1
                m_columns(x).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1.0F)
            Next

            For y As Integer = 1 To m_rows.Count - 1
                m_rows(y).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1.0F)
            Next

            ' Index Count \ 2 is the centre line, e.g. column 11 of 22 and row 6 of 12; it is
            ' drawn thicker and with arrow caps as an axis.
            m_columns(m_columns.Count \ 2).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5F)
            m_rows(m_rows.Count \ 2).Draw(myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5F)

            DrawCoordinateLine(myGraphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)

            For index As Integer = 0 To m_cells.Count - 1
                If m_cells(index).IsYAxis Then
                    ' Y-axis numbers shift up half a row so their vertically centred text sits on
                    ' the row's top line, which is the grid line for that value.
                    m_cells(index).Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 0, m_rowHeight / 2)
                End If
                If m_cells(index).IsXAxis Then
                    ' X-axis numbers shift left half a column, which with Cell.Draw's own
                    ' half-width shift centres the text on the column's left line.
                    m_cells(index).Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, m_columnWidth / 2, 0)
                End If
            Next

            If m_showAxesLabels Then
                DrawXYLabels(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End Sub

        ''' <summary>
        ''' Draws the x(y) key.
        ''' </summary>
        ''' <param name="graphics">Graphics.</param>
        ''' <exception cref="ArgumentNullException">graphics is null.</exception>
        Public Sub DrawCoordinateLine(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim pen1 As Pen = Nothing
            Dim x1 As Single
            Dim y1 As Single
            Dim x2 As Single
            Dim y2 As Single
            ' Line thickness scales with zoom so it keeps its proportion to the grid.
            Dim lineWidth As Single = 2.0F * zoom

            Try


                Dim mySlope As Single = m_slope
                Dim myIntercept As Single = m_intercept
                ' The x bounds come from the column count and the y bounds from the row count, so
                ' the box is ±(columns \ 2) and ±(rows \ 2) grid spacings, centred where the axes
                ' cross. For example, xMax 10 and yMax 5 give 22 columns and 12 rows; with spacing
                ' 20 the box runs from -220 to 220 across and -120 to 120 up, the grid's outer edge
                ' including the margin cell.
                Dim midOffset As Integer = m_columns.Count \ 2
                ' top to bottom
                Dim minY As Single = -((m_rows.Count \ 2) * m_gridSpacing)
                Dim maxY As Single = ((m_rows.Count \ 2) * m_gridSpacing)

                ' left to right
                Dim minX As Single = -(midOffset * m_gridSpacing)
                Dim maxX As Single = (midOffset * m_gridSpacing)

                ' gridspacing represents the actual distance between
                ' grid lines. this must be used to equate to y = mx+b
                ' where x, m and b represent the number of grid lines to
                ' the left or right of the y -intercept.
                myIntercept = m_gridSpacing * myIntercept

                ' A slope of exactly 10 takes the vertical branch: x is the scaled intercept
                ' shifted by maxX, running from Top down the full 2 × maxY height.
                If mySlope = 10.0F Then
                    ' treat as vertical line located at the y-intercept
                    x1 = Me.Left + myIntercept + maxX
                    y1 = Me.Top
                    x2 = Me.Left + myIntercept + maxX
                    y2 = Me.Top + (maxY * 2)

                Else
                    Dim myX As Single      ' x variable from equation
                    Dim my As Single

                    Dim localGridSpacing As Single = maxX * 4

                    ' This scans x from 4 × maxX down to minX, one unit at a time, and the first
                    ' point inside the box becomes the right-hand end. Values above maxX always
                    ' fail the test. If no point lands inside, x2 and y2 stay 0.
                    For i As Single = localGridSpacing To minX Step -1.0F
                        ' high point
                        myX = i
                        ' Steps are one drawing unit, not one grid line; e.g. slope 1, intercept
                        ' 2, spacing 20, maxX 220, maxY 120: myIntercept is 40, and the first x
                        ' from 880 down with y ≤ 120 is 80.
                        my = (mySlope * myX) + myIntercept
                        If my <= maxY AndAlso my >= minY AndAlso myX <= maxX AndAlso myX >= minX Then
                            ' Adding maxX and Left moves the origin from the grid centre to the
                            ' left edge; in the example x2 = 80 + 220 + Left = Left + 300.
                            x2 = myX + maxX + Me.Left
                            ' Screen y grows downward, so maxY − y flips the axis; in the example
                            ' y = 120 gives y2 = Top, and the low end y = −120 at x = −160 gives
                            ' y1 = Top + 240.
                            y2 = Math.Abs(my - maxY) + Me.Top
                            Exit For
                        End If
                    Next


                    localGridSpacing = -(maxX * 4)
                    ' This mirrors the scan, from -4 × maxX up to maxX, to find the low end. If no
                    ' point lands inside, x1 and y1 stay 0.
                    For i As Single = localGridSpacing To maxX Step 1.0F
                        ' low point
                        myX = i
                        my = (mySlope * myX) + myIntercept
                        If my <= maxY AndAlso my >= minY AndAlso myX <= maxX AndAlso myX >= minX Then
                            x1 = (myX + maxX + Me.Left)
                            y1 = Math.Abs(my - maxY) + Me.Top
                            Exit For
                        End If
                    Next

                End If

                ' Zoom and offset are applied after the box mapping, the same transform the grid
                ' lines use, so the line stays aligned with them.
                x1 = x1 * zoom - offsetLeft
                x2 = x2 * zoom - offsetLeft
                y1 = y1 * zoom - offsetTop
                y2 = y2 * zoom - offsetTop

                ' When drawKey is false nothing is drawn and no pen is created; the Finally block
                ' only disposes a pen that exists.
                If drawKey Then
                    pen1 = New Pen(m_keyColor, lineWidth)
                    graphics.DrawLine(pen1, x1, y1, x2, y2)
                End If
            Finally
                If pen1 IsNot Nothing Then
                    pen1.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Places an italic "x" left of the x axis and a "y" under the y axis, sized a little above
        ''' the grid font.
        ''' </summary>
        Public Sub DrawXYLabels(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer,
                                zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim brush1 As SolidBrush = Nothing
            Dim x1 As Single
            Dim y1 As Single
            ' m_font is only set by Refresh, so Refresh must have run before labels are drawn.
            Dim myFontsize As Single = m_font.Size + 2.25
            Dim labelFont As Font = FontUtilities.GetFullStyleSerifFont(myFontsize, FontStyle.Italic)
            Dim fontHeight As Single = FontUtilities.GetFontHeight(labelFont)
            Dim fontWidth As Single = Utilities.GetStringWidth("x", labelFont)
            ' Placed by the unzoomed font, drawn in it zoomed, so the letters scale with the grid.
            labelFont = New Font(labelFont.Name, labelFont.Size * zoom, labelFont.Style)

            Dim labelFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
            labelFormat.Alignment = StringAlignment.Near
            labelFormat.LineAlignment = StringAlignment.Near
            brush1 = New SolidBrush(m_gridFontColor)

            ' Half the rows times the row height is the x axis's depth below Top, e.g. 6 × 20 =
            ' 120.
            Dim gridSize As Single = m_rowHeight * (m_rows.Count \ 2)

            ' The letter sits its own width plus 2 units left of the grid edge.
            x1 = (Left - fontWidth - 2) * zoom - offsetLeft
            ' Subtracting half the font height centres the letter on the x-axis line.
            y1 = (Top + gridSize - fontHeight / 2) * zoom - offsetTop
            ' print  "x"
            graphics.DrawString("x", labelFont, brush1, x1, y1, labelFormat)

            ' The full grid height puts the "y" just below the bottom edge, inside the extra 10
            ' units Refresh adds to Height.
            gridSize = m_rowHeight * m_rows.Count

            Dim gridsize2 As Single = m_columnWidth * (m_columns.Count \ 2)

            ' Half the columns times the width is the y axis's distance from Left; subtracting
            ' half the letter width centres the "y" under it.
            x1 = (Left + gridsize2 - fontWidth / 2) * zoom - offsetLeft
            y1 = (Top + gridSize) * zoom - offsetTop
            ' Print  "y"
            graphics.DrawString("y", labelFont, brush1, x1, y1, labelFormat)

            If brush1 IsNot Nothing Then
                brush1.Dispose()
            End If

        End Sub

        ''' <summary>
        ''' MemberwiseClone shares every reference field, so the three collections are replaced with
        ''' what their own Clone returns; the font reference stays shared with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim newGrid As SlopeInterceptGrid = DirectCast(Me.MemberwiseClone(), SlopeInterceptGrid)
            newGrid.m_columns = DirectCast(Me.m_columns.Clone(), TCollection(Of Column))
            newGrid.m_rows = DirectCast(Me.m_rows.Clone(), TCollection(Of Row))
            newGrid.m_cells = DirectCast(Me.m_cells.Clone(), TCollection(Of Cell))
            Return newGrid

        End Function


#Region "Row and Column Classes"
        ' ReSharper disable once MemberCanBePrivate.Local
        Private Class Column
            Implements ICloneable

#Region "Constructors"
            Public Sub New()
            End Sub
#End Region

#Region "Public Properties"
            Public Property Height As Single
            Public Property Left As Single
            Public Property Top As Single
            Public Property Width As Single
#End Region

#Region "Public Methods"
            ''' <summary>
            ''' Left and Top are absolute, unzoomed positions; zoom and offset are only applied when
            ''' drawing.
            ''' </summary>
            Public Sub SetLocationLeft(left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Draws one vertical line at this column's left edge from Top to Top + Height, mapped
            ''' by position × zoom − offset.
            ''' </summary>
            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, color As Color,
                            drawArrows As Boolean, lineWidth As Single)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                Dim pen1 As Pen
                Dim x1 As Single
                Dim y1 As Single
                Dim x2 As Single
                Dim y2 As Single
                Dim adjustedLineWidth As Single = lineWidth * zoom
                pen1 = New Pen(color, adjustedLineWidth)

                If drawArrows Then
                    ' Return a GraphicsPath
                    Dim path As New GraphicsPath()
                    ' Two strokes from the origin to (−4, −6) and (4, −6) form a V used as a
                    ' stroke cap at both ends, scaled by GDI+ with the pen width.
                    path.AddLine(0, 0, -4, -6)
                    path.AddLine(0, 0, 4, -6)
                    Dim arrowCap1 As New CustomLineCap(Nothing, path)
                    pen1.CustomStartCap = arrowCap1
                    pen1.CustomEndCap = arrowCap1
                End If

                x1 = Me.Left * zoom - offsetLeft
                x2 = Me.Left * zoom - offsetLeft
                y1 = Me.Top * zoom - offsetTop
                y2 = (Me.Top + Height) * zoom - offsetTop
                graphics.DrawLine(pen1, x1, y1, x2, y2)
                pen1.Dispose()
            End Sub

            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
#End Region

        End Class

        ' ReSharper disable once MemberCanBePrivate.Local
        Private Class Row
            Implements ICloneable

#Region "Constructors"
            Public Sub New()
            End Sub
#End Region

#Region "Public Properties"

            Public Property Width As Single
            Public Property Left As Single
            Public Property Top As Single
            Public Property Height As Single
#End Region

#Region "Public Methods"
            Public Sub SetLocationLeft(left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Single)
                Me.Top = top
            End Sub


            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Draws one horizontal line at this row's top edge from Left to Left + Width, with the
            ''' same zoom, offset and arrow handling as Column.Draw.
            ''' </summary>
            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer,
                            zoom As Single,
                            color As Color, drawArrows As Boolean, lineWidth As Single)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                Dim pen1 As Pen
                Dim x1 As Single
                Dim y1 As Single
                Dim x2 As Single
                Dim y2 As Single
                Dim adjustedLineWidth As Single = lineWidth * zoom
                pen1 = New Pen(color, adjustedLineWidth)

                If drawArrows Then
                    ' Return a GraphicsPath
                    Dim path As New GraphicsPath()
                    path.AddLine(0, 0, -4, -6)
                    path.AddLine(0, 0, 4, -6)
                    Dim arrowCap1 As New CustomLineCap(Nothing, path)
                    pen1.CustomStartCap = arrowCap1
                    pen1.CustomEndCap = arrowCap1
                End If

                x1 = Me.Left * zoom - offsetLeft
                x2 = (Me.Left + Width) * zoom - offsetLeft
                y1 = Me.Top * zoom - offsetTop
                y2 = Me.Top * zoom - offsetTop
                graphics.DrawLine(pen1, x1, y1, x2, y2)
                pen1.Dispose()
            End Sub


            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
#End Region

        End Class

        ' ReSharper disable once MemberCanBePrivate.Local
        Private Class Cell
            Implements ICloneable

#Region "Constructors"
            ''' <summary>
            ''' Text starts empty so DrawString never receives Nothing before Refresh sets axis
            ''' numbers.
            ''' </summary>
            Public Sub New()
                Text = String.Empty

            End Sub
#End Region

#Region "Public Properties"

            ''' <summary>
            ''' Indexes into the grid's row and column collections; SetLocationLeft and
            ''' SetLocationTop use them to copy positions.
            ''' </summary>
            Public Property RowIndex As Integer
            Public Property ColumnIndex As Integer
            Public Property Width As Single
            Public Property Height As Single
            Public Property Left As Single
            Public Property Top As Single
            Public Property Text As String
            Public Property Font As Font
            Public Property Color As Color
            Public Property KeyColor As Color
            Public Property Alignment As StringAlignment
            Public Property LineAlignment As StringAlignment

            Public Property IsXAxis As Boolean
            Public Property IsYAxis As Boolean

            ''' <summary>
            ''' Cells with Answer set are drawn in the key colour and only when drawKey is true;
            ''' other cells are drawn in Color.
            ''' </summary>
            Public ReadOnly Property Answer As Boolean

#End Region

            Public Sub SetLocationLeft(left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(topAdjustment As Integer)
                Top += topAdjustment
            End Sub

            Public Sub Refresh(font As Font, color As Color, keyColor As Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub

            Public Sub RefreshKeyColor(keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

            ''' <summary>
            ''' The text box is two cells wide so a number can spread across a grid line; the shift
            ''' depends on whether the cell is an x-axis or y-axis label.
            ''' </summary>
            Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat,
                            drawKey As Boolean, adjustLeft As Single, adjustTop As Single)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                If myStringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                Dim brush1 As New SolidBrush(Color)
                Dim brushKey As New SolidBrush(KeyColor)
                Dim font1 As New Font(Font.Name, Font.Size * zoom, Font.Style)
                Dim rect1 As RectangleF
                Dim x1 As Single

                If IsXAxis Then
                    ' For x-axis cells the rectangle runs from Left − Width to Left + Width once
                    ' the caller's half-width shift is added, so centred text straddles the
                    ' column's left line.
                    x1 = (Left - (Width / 2) - adjustLeft) * zoom - offsetLeft
                ElseIf IsYAxis Then
                    ' For y-axis cells the box spans one column either side of Left, and Far
                    ' alignment ends the text at Left + Width, the y-axis line.
                    x1 = (Me.Left - Me.Width - adjustLeft) * zoom - offsetLeft
                Else
                    x1 = (Me.Left - adjustLeft) * zoom - offsetLeft
                End If
                Dim y1 As Single = (Me.Top - adjustTop) * zoom - offsetTop
                ' Doubling the width gives room for multi-digit or negative numbers wider than one
                ' cell.
                Dim w1 As Single = Width * 2 * zoom
                Dim h1 As Single = Height * zoom

                rect1 = New RectangleF(x1, y1, w1, h1)
                ' The caller's format is cloned so setting this cell's alignment does not change
                ' it for other cells.
                Dim stringFormat1 As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)

                stringFormat1.Alignment = Alignment
                stringFormat1.LineAlignment = LineAlignment

                If Answer Then
                    If drawKey Then
                        graphics.DrawString(Text, font1, brushKey, rect1, stringFormat1)
                    End If
                Else
                    graphics.DrawString(Text, font1, brush1, rect1, stringFormat1)
                End If

                ' Brushes and the zoomed font are made per call and disposed here.
                brush1.Dispose()
                brushKey.Dispose()
                font1.Dispose()

            End Sub

            ''' <summary>
            ''' MemberwiseClone copies the value fields and shares the Font reference with the
            ''' original cell.
            ''' </summary>
            Public Function Clone() As Object Implements ICloneable.Clone
                Return Me.MemberwiseClone()
            End Function
        End Class
#End Region

    End Class

End Namespace
