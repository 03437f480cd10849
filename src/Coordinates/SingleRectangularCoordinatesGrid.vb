' Lays out and paints a square-celled coordinate grid with axes, numeric axis labels, plotted
' points and their labels, all scaled by a zoom factor. Build sizes the column, row and cell
' collections from a value set and maps each point to a column and row. Refresh then fixes the
' cell size and axis numbers, and SetLocationLeft and SetLocationTop place everything from the
' cell sizes and point indexes. Calls must run in that order before Draw. After that the Adjust
' methods only shift positions, and Draw paints lines, points and text in layers.
Imports System.Drawing.Drawing2D

Namespace Coordinates
   Public Class SingleRectangularCoordinatesGrid
      Implements ICloneable

      ''' <summary>
      ''' Side of one cell; Refresh sets column width and row height to the same value, so cells are
      ''' square.
      ''' </summary>
      Private m_columnWidth As Single
      Private m_rowHeight As Single
      Private m_innerWidth As Single
      Private m_innerHeight As Single
      Private m_innerLeft As Single
      Private m_innerTop As Single
      ''' <summary>
      ''' Cells are stored row by row, so the cell at row r and column c is at index r * column
      ''' count + c. Axis code relies on this layout.
      ''' </summary>
      Private m_columns As MyCollections.TCollection(Of Column) = New MyCollections.TCollection(Of Column)
      Private m_rows As MyCollections.TCollection(Of Row) = New MyCollections.TCollection(Of Row)
      Private m_cells As MyCollections.TCollection(Of Cell) = New MyCollections.TCollection(Of Cell)
      Private m_coordinates As MyCollections.TCollection(Of SingleRectangularCoordinate) = New MyCollections.TCollection(Of SingleRectangularCoordinate)
      Private m_task As Integer
      Private m_showAxesLabels As Boolean
      Private m_font As Font
      Private m_color As Color
      Private m_keyColor As Color
      Private m_gridLineColor As Color
      Private m_gridFontColor As Color
      Private m_axesLineColor As Color

      Property Visible As Boolean = True
      Property Width As Integer
      Property Height As Integer
      Property Left As Integer
      Property Top As Integer

      ''' <summary>
      ''' Builds one more column and row than needed beyond the value range. Column 0 lies left of
      ''' the y-axis and the last row lies below the x-axis. Uses m_task from the previous Refresh.
      ''' </summary>
      Public Sub Build(  valueSet As SingleRectangularCoordinatesValueSet )
         Const INSET As Integer = 2
         ' With XAxisMaxValue = 10 this gives 12 columns, indices 0 to 11.
         Dim xLimit As Integer = valueSet.XAxisMaxValue + INSET
         Dim yLimit As Integer = valueSet.YAxisMaxValue + INSET
         ' Keeps the value set's own coordinate collection, so position changes below are made on
         ' those coordinate objects.
         m_coordinates = valueSet.Coordinates

         ' Clearing first lets Build be called again for a new value set without leftover columns,
         ' rows or cells.
         m_columns.Clear()
         m_rows.Clear()
         m_cells.Clear()
         Dim column As Column
         Dim row As Row
         Dim cell As Cell

         For ctr As Integer = 0 To xLimit - 1
            column = New Column
            m_columns.Add( column )
         Next

         For ctr As Integer = 0 To yLimit - 1
            row = New Row
            m_rows.Add( row )
         Next

         For rowIndex As Integer = 0 To m_rows.Count - 1
            For columnIndex As Integer = 0 To m_columns.Count - 1
               cell = New Cell
               cell.RowIndex = rowIndex
               cell.ColumnIndex = columnIndex
               m_cells.Add( cell )
            Next
         Next

         For ctr As Integer = 0 To m_coordinates.Count - 1
            m_coordinates.Item( ctr ).Task = m_task
            ' Column 1 is the y-axis, so x = 0 sits on it. For example, x = 3 gives column 4,
            ' whose left edge is the grid line for 3.
            m_coordinates.Item( ctr ).Column = m_coordinates.Item( ctr ).CoordinateX + 1
            ' Rows are numbered downward, so y = 0 maps to the last row, whose top edge is the
            ' x-axis line. With 12 rows, y = 3 gives row 8. Only y values of 0 or more set Row; a
            ' negative value leaves Row as it was.
            Select Case m_coordinates.Item( ctr ).CoordinateY
               Case 0 : m_coordinates.Item( ctr ).Row = m_rows.Count - 1
               Case 1 : m_coordinates.Item( ctr ).Row = m_rows.Count - 2
               Case 2 : m_coordinates.Item( ctr ).Row = m_rows.Count - 3
               Case 3 : m_coordinates.Item( ctr ).Row = m_rows.Count - 4
               Case 4 : m_coordinates.Item( ctr ).Row = m_rows.Count - 5
               Case 5 : m_coordinates.Item( ctr ).Row = m_rows.Count - 6
               Case 6 : m_coordinates.Item( ctr ).Row = m_rows.Count - 7
               Case 7 : m_coordinates.Item( ctr ).Row = m_rows.Count - 8
               Case 8 : m_coordinates.Item( ctr ).Row = m_rows.Count - 9
               Case 9 : m_coordinates.Item( ctr ).Row = m_rows.Count - 10
               Case Is > 9 : m_coordinates.Item( ctr ).Row = m_rows.Count - 1 - m_coordinates.Item( ctr ).CoordinateY
            End Select
         Next

      End Sub

      ''' <summary>
      ''' Needs Build first, because cell size comes from the column and row counts. Positions stay
      ''' stale until SetLocationLeft and SetLocationTop run again.
      ''' </summary>
      Public Sub Refresh( font As Font,
                          color As Color,
                          keyColor As Color,
                          gridSize As Integer,
                          showAxes As Boolean,
                          task As Integer,
                          gridLineColor As Color,
                          axesLineColor As Color,
                          gridFontColor As Color,
                          showAxesLabels As Boolean )

         m_font = font
         m_color = color
         m_keyColor = keyColor
         m_gridLineColor = gridLineColor
         m_axesLineColor = axesLineColor
         m_gridFontColor = gridFontColor
         m_showAxesLabels = showAxesLabels
         m_task = task

         ' The larger count sets the cell size, so the whole grid fits in gridSize both ways. With
         ' gridSize 300, 12 columns and 10 rows, cells are 25 wide, the grid is 300 by 250, and
         ' integer division drops any remainder.
         If m_columns.Count > m_rows.Count Then
            Try
               ' If the count is zero, the division throws, the exception is swallowed, and the
               ' previous width stays.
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
         m_innerWidth = m_columnWidth * m_columns.Count
         m_innerHeight = m_rowHeight * m_rows.Count

         For Each column In m_columns
            column.Height = m_innerHeight
         Next
         For Each row In m_rows
            row.Width = m_innerWidth
         Next
         ' Every cell's text is cleared each time, so axis numbers exist only while showAxes is
         ' passed as True.
         For Each cell In m_cells
            cell.Width = m_columnWidth
            cell.Height = m_rowHeight
            cell.Refresh(font, gridFontColor, keyColor)
            cell.Text = String.Empty
         Next

         Dim label As Integer
         Dim c As Cell
         If showAxes Then
            ' X-axis numbers go in the bottom row, starting at column 1 (the y-axis) with 0. With
            ' 12 columns, columns 1 to 11 get 0 to 10. The integer label is turned into text on
            ' assignment.
            For ctr As Integer = 1 To m_columns.Count - 1
               c = m_cells.Item( (m_columns.Count * (m_rows.Count - 1)) + ctr)
               c.Text = label
               c.Alignment = StringAlignment.Center
               c.LineAlignment = StringAlignment.Far
               label += 1
            Next

            label = 0
            ' Y-axis numbers go in column 0, from the bottom row upward, starting at 0. Row 0 gets
            ' none.
            For ctr As Integer = m_rows.Count - 1 To 1 Step -1
               c = m_cells.Item( ctr * m_columns.Count )
               c.Text = label
               c.Alignment = StringAlignment.Near
               c.LineAlignment = StringAlignment.Center
               label += 1
            Next
         End If

         ' Lets a task change take effect without calling Build again.
         For ctr As Integer = 0 To m_coordinates.Count - 1
            m_coordinates.Item( ctr ).Task = m_task
         Next

         Width = m_innerWidth
         ' Adds 10 units of height below the grid, beyond the rows themselves.
         Height = m_innerHeight + 10
      End Sub
      Public Sub RefreshKeyColor( keyColor As Color )

         For Each cell In m_cells
            cell.RefreshKeyColor( keyColor )
         Next

      End Sub
      ''' <summary>
      ''' Every row starts at the grid's left edge, and each column steps one cell width further
      ''' right. Cells and points then take their column's left edge, so a point sits on a vertical
      ''' grid line, not in a cell's middle.
      ''' </summary>
      Public Sub SetLocationLeft( left As Integer )
         Dim targetLeft As Single

         Me.Left = left

         m_innerLeft = left
         targetLeft = left
         For Each row In m_rows
            row.SetLocationLeft(targetLeft)
         Next

         For Each column In m_columns
            column.SetLocationLeft(targetLeft)
            targetLeft += m_columnWidth
         Next

         For Each cell In m_cells
            cell.SetLocationLeft(m_columns.Item(cell.ColumnIndex).Left)
         Next

         For ctr As Integer = 0 To m_coordinates.Count - 1
            ' Uses the Column index set by Build, which must fall within the column collection.
            m_coordinates.Item( ctr ).Left = m_columns.Item( m_coordinates.Item( ctr ).Column ).Left
         Next

      End Sub
      ''' <summary>
      ''' Mirror of SetLocationLeft: columns share the top edge and rows step down by one row
      ''' height. A point takes the top edge of its row, which is a horizontal grid line.
      ''' </summary>
      Public Sub SetLocationTop( top As Integer )
         Dim targetTop As Single

         Me.Top = top

         m_innerTop = top
         targetTop = top
         For Each column In m_columns
            column.SetLocationTop(targetTop)
         Next

         For Each row In m_rows
            row.SetLocationTop(targetTop)
            targetTop += m_rowHeight
         Next

         For Each cell In m_cells
            cell.SetLocationTop(m_rows.Item(cell.RowIndex).Top)
         Next

         For ctr As Integer = 0 To m_coordinates.Count - 1
            m_coordinates.Item( ctr ).Top = m_rows.Item( m_coordinates.Item( ctr ).Row ).Top
         Next

      End Sub
      ''' <summary>
      ''' Shifts every part by the same amount without recomputing layout, so spacing set by
      ''' SetLocationLeft is kept.
      ''' </summary>
      Public Sub AdjustLocationLeft( leftAdjustment As Integer )

         Left += leftAdjustment

         m_innerLeft += leftAdjustment
         For Each row In m_rows
            row.AdjustLocationLeft(leftAdjustment)
         Next

         For Each column In m_columns
            column.AdjustLocationLeft(leftAdjustment)
         Next

         For Each cell In m_cells
            cell.AdjustLocationLeft(leftAdjustment)
         Next

         For Each coordinate In m_coordinates
            coordinate.Left += leftAdjustment
         Next

      End Sub
      ''' <summary>
      ''' Vertical counterpart of AdjustLocationLeft; relative positions are unchanged.
      ''' </summary>
      Public Sub AdjustLocationTop( topAdjustment As Integer )

         Top += topAdjustment

         m_innerTop += topAdjustment
         For Each row In m_rows
            row.AdjustLocationTop(topAdjustment)
         Next

         For Each column In m_columns
            column.AdjustLocationTop(topAdjustment)
         Next

         For Each cell In m_cells
            cell.AdjustLocationTop(topAdjustment)
         Next

         For Each coordinate In m_coordinates
            coordinate.Top += topAdjustment
         Next

      End Sub
      ''' <summary>
      ''' Stores the colour for the x and y letters too, since DrawXYLabels reads m_gridFontColor.
      ''' </summary>
      Public Sub ApplyFontColorChange( myColor As Color )

         m_gridFontColor = myColor

         For Each cell In m_cells
            cell.Color = myColor
         Next
      End Sub
      ''' <summary>
      ''' Paints in layers: thin grid lines, then the two axes over them, then points, axis numbers,
      ''' point labels and, optionally, the x and y letters. Later layers cover earlier ones.
      ''' </summary>
      Public Sub Draw( myGraphics As Graphics,
                       offsetLeft As Integer,
                       offsetTop As Integer,
                       zoom As Single,
                       myStringFormat As StringFormat,
                       drawKey As Boolean,
                       toPrinter As Boolean )

         ' Starts at index 1, so column 0's left edge and row 0's top edge, the outer borders, get
         ' no line.
         For ctr As Integer = 1 To m_columns.Count - 1
            m_columns.Item( ctr ).Draw( myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1 )
         Next

         For ctr As Integer = 1 To m_rows.Count - 1
            m_rows.Item( ctr ).Draw( myGraphics, offsetLeft, offsetTop, zoom, m_gridLineColor, False, 1 )
         Next

         ' Column 1 and the last row are redrawn as the axes in the axis colour, thicker and with
         ' arrowheads.
         m_columns.Item( 1 ).Draw( myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5 )
         m_rows.Item( m_rows.Count - 1 ).Draw( myGraphics, offsetLeft, offsetTop, zoom, m_axesLineColor, True, 1.5 )

         DrawCoordinates( myGraphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter )

         For ctr As Integer = 1 To m_columns.Count - 1
            ' Shifting left by half a column centres each x number on the vertical line at its
            ' cell's left edge.
            m_cells.Item( (m_columns.Count * (m_rows.Count - 1)) + ctr ).Draw( myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, m_columnWidth / 2, 0 )
         Next

         For ctr As Integer = 1 To m_rows.Count - 1
            ' Shifting up by half a row centres each y number on the horizontal line at its cell's
            ' top edge.
            m_cells.Item( (ctr * m_columns.Count) ).Draw( myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, 0, m_rowHeight / 2 )
         Next

         DrawCoordinateLabels( myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter )

         If m_showAxesLabels Then
            DrawXYLabels( myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter )
         End If

      End Sub
      ''' <summary>
      ''' Draws each point as a circle 8 grid units across, centred on its stored position. With
      ''' Left 100, Top 50, zoom 2 and no offset, the rectangle is 192, 92, 16, 16, centred on 200,
      ''' 100. Offsets are taken away after zooming, so they are in screen units.
      ''' </summary>
      Public Sub DrawCoordinates( graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean )
         If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

         Dim brush As SolidBrush = Nothing
         Dim left, top, width, height As Single
         Dim layoutRectangle As RectangleF

         For Each coordinate In m_coordinates

            left = ((coordinate.Left - 4) * zoom) - offsetLeft
            top = ((coordinate.Top - 4) * zoom) - offsetTop
            width = 8 * zoom
            height = 8 * zoom
            layoutRectangle = New RectangleF( left, top, width, height )

            ' IdentifyPoints points are always shown in the main colour. Points of any other task
            ' appear only when drawKey is set, in the key colour.
            If ( coordinate.Task = Enumerations.SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints ) Then
               brush = New SolidBrush( m_color )
               graphics.FillEllipse( brush, layoutRectangle )
               brush.Dispose()
            Else
               If drawKey Then
                  brush = New SolidBrush( m_keyColor )
                  graphics.FillEllipse( brush, layoutRectangle )
                  brush.Dispose()
               End If
            End If

         Next

         If ( brush IsNot Nothing ) Then
            brush.Dispose()
         End If
      End Sub
      ''' <summary>
      ''' Writes each point's label just below and to the right of it. The gap is a tenth of the
      ''' zoomed font's height, three of these to the right and one down. With a font height of 20,
      ''' the text starts 6 units right and 2 down from the point.
      ''' </summary>
      Public Sub DrawCoordinateLabels( graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean )
         If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
         Dim brush As SolidBrush = Nothing
         Dim left, top As Single
         Dim font As Font = New Font( m_font.Name, m_font.Size * zoom, m_font.Style )
         Dim yPos As Single = font.Height / 10.0
         ' Works on a clone so the caller's StringFormat keeps its alignment.
         Dim sf As StringFormat = CType( myStringFormat.Clone, StringFormat )
         sf.Alignment = StringAlignment.Near
         sf.LineAlignment = StringAlignment.Near

         For Each coordinate In m_coordinates
            left = (coordinate.Left * zoom) + (yPos * 3) - offsetLeft
            top = (coordinate.Top * zoom) + (yPos * 1) - offsetTop

            ' Same colour and visibility rule as DrawCoordinates, so a label shows only when its
            ' point does.
            If coordinate.Task = Enumerations.SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints Then
               brush = New SolidBrush( m_color )
               graphics.DrawString( coordinate.Label, font, brush, left, top, sf )
               brush.Dispose()
            Else
               If drawKey Then
                  brush = New SolidBrush( m_keyColor )
                  graphics.DrawString( coordinate.Label, font, brush, left, top, sf )
                  brush.Dispose()
               End If
            End If
         Next
         If brush IsNot Nothing Then
            brush.Dispose()
         End If
         font.Dispose()
         sf.Dispose()
      End Sub
      ''' <summary>
      ''' Places the letter x just left of the grid, vertically centred on the x-axis line. Places y
      ''' centred on the y-axis line (column 1's left edge), just below the grid's bottom edge.
      ''' Positions use grid units and are zoomed afterward.
      ''' </summary>
      Public Sub DrawXYLabels( graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean )
         If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
         Dim brush As SolidBrush = Nothing
         Dim left, top As Single
         Dim fontSize As Single = m_font.Size + 2.25
         Dim font As Font = FontUtilities.GetFullStyleSerifFont( fontSize, FontStyle.Italic )
         Dim yPos As Single = FontUtilities.GetFontHeight( font )
         Dim xPos As Single = Utilities.GetStringWidth( "x", font )
         ' Placed by the unzoomed font, drawn in it zoomed, so the letters scale with the grid.
         font = New Font( font.Name, font.Size * zoom, font.Style )
         Dim sf As StringFormat = CType( myStringFormat.Clone, StringFormat )
         sf.Alignment = StringAlignment.Near
         sf.LineAlignment = StringAlignment.Near

         brush = New SolidBrush( m_gridFontColor )
         Dim verticalOffset As Single

         ' The top of the last row is the x-axis line.
         verticalOffset = m_rowHeight * (m_rows.Count - 1)
         left = Me.Left - xPos - 2
         top = Me.Top + verticalOffset - yPos / 2
         left = (left * zoom) - offsetLeft
         top = (top * zoom) - offsetTop
         graphics.DrawString( "x", font, brush, left, top, sf )

         verticalOffset = m_rowHeight * (m_rows.Count)
         left = Me.Left + m_columnWidth - xPos / 2
         top = Me.Top + verticalOffset
         left = (left * zoom) - offsetLeft
         top = (top * zoom) - offsetTop
         graphics.DrawString( "y", font, brush, left, top, sf )

         If brush IsNot Nothing Then
            brush.Dispose()
         End If
      End Sub
      ''' <summary>
      ''' MemberwiseClone copies field references, so the copy is given collections from each
      ''' collection's own Clone instead. Font and colours are shared with the original.
      ''' </summary>
      Public Function Clone() As Object Implements ICloneable.Clone
         Dim retVal As SingleRectangularCoordinatesGrid = CType( MemberwiseClone(), SingleRectangularCoordinatesGrid )
         retVal.m_columns = CType( m_columns.Clone(), MyCollections.TCollection(Of Column) )
         retVal.m_rows = CType( m_rows.Clone(), MyCollections.TCollection(Of Row) )
         retVal.m_cells = CType( m_cells.Clone(), MyCollections.TCollection(Of Cell) )
         retVal.m_coordinates = CType( m_coordinates.Clone(), MyCollections.TCollection(Of SingleRectangularCoordinate) )
         Return retVal
      End Function

      ''' <summary>
      ''' One vertical grid line at Left, running from Top down by Height. Draw scales it by zoom,
      ''' and drawArrows puts an arrowhead at the top end.
      ''' </summary>
      Private Class Column
         Implements ICloneable

         Property Height As Single
         Property Left As Single
         Property Top As Single

         Public Sub SetLocationLeft( left As Single )

            Me.Left = left

         End Sub
         Public Sub SetLocationTop( top As Single )

            Me.Top = top

         End Sub
         Public Sub AdjustLocationLeft( leftAdjustment As Integer )

            Left += leftAdjustment

         End Sub
         Public Sub AdjustLocationTop( topAdjustment As Integer )

            Top += topAdjustment

         End Sub
         Public Sub Draw( graphics As Graphics,
                          offsetLeft As Integer,
                          offsetTop As Integer,
                          zoom As Single,
                          color As Color,
                          drawArrows As Boolean,
                          lineWidth As Single )
            If ( graphics Is Nothing ) Then Throw New ArgumentNullException("graphics")
            Dim lX, lY, uX, uY As Single
            ' Line width grows with zoom, so 1.5 becomes 3 at zoom 2.
            Dim w As Single = lineWidth * zoom
            Using pen As New Pen( color, w )

               Dim path As GraphicsPath = Nothing
               Dim cap As CustomLineCap = Nothing

               If drawArrows Then
                  path = New GraphicsPath
                  ' Two strokes from the tip form a V. As a stroke cap, its size scales with the
                  ' pen width.
                  path.AddLine( 0, 0, -4, -6 )
                  path.AddLine( 0, 0, 4, -6 )
                  cap = New CustomLineCap( Nothing, path )
                  ' The start point is the top end, so the arrow points up.
                  pen.CustomStartCap = cap
               End If

               lX = (Left * zoom) - offsetLeft
               uX = (Left * zoom) - offsetLeft
               lY = (Top * zoom) - offsetTop
               uY = ((Top + Height) * zoom) - offsetTop

               graphics.DrawLine( pen, lX, lY, uX, uY )
               If path IsNot Nothing Then
                  path.Dispose()
               End If
               If cap IsNot Nothing Then
                  cap.Dispose()
               End If
            End Using
         End Sub
         Public Function Clone() As Object Implements ICloneable.Clone

            Dim retVal As Column = CType( MemberwiseClone(), Column )
            Return retVal

         End Function
      End Class
      ''' <summary>
      ''' One horizontal grid line at Top, running from Left rightward by Width. With drawArrows, it
      ''' ends in an arrowhead at the right end.
      ''' </summary>
      Private Class Row
         Implements ICloneable

         Property Width As Single
         Property Left As Single
         Property Top As Single

         Public Sub SetLocationLeft( left As Single )

            Me.Left = left

         End Sub
         Public Sub SetLocationTop( top As Single )

            Me.Top = top

         End Sub
         Public Sub AdjustLocationLeft( leftAdjustment As Integer )

            Left += leftAdjustment

         End Sub
         Public Sub AdjustLocationTop( topAdjustment As Integer )

            Top += topAdjustment

         End Sub
         Public Sub Draw( graphics As Graphics,
                          offsetLeft As Integer,
                          offsetTop As Integer,
                          zoom As Single,
                          color As Color,
                          drawArrows As Boolean,
                          lineWidth As Single )
            If ( graphics Is Nothing ) Then Throw New ArgumentNullException("graphics")
            Dim lX, lY, uX, uY As Single
            Dim w As Single = lineWidth * zoom
            Using pen As New Pen( color, w )

               Dim path As GraphicsPath = Nothing
               Dim cap As CustomLineCap = Nothing

               If drawArrows Then
                  path = New GraphicsPath
                  path.AddLine( 0, 0, -4, -6 )
                  path.AddLine( 0, 0, 4, -6 )
                  cap = New CustomLineCap( Nothing, path )
                  ' The end point is the right end, so the arrow points right.
                  pen.CustomEndCap = cap
               End If

               lX = (Left * zoom) - offsetLeft
               uX = ((Left + Width) * zoom) - offsetLeft
               lY = (Top * zoom) - offsetTop
               uY = (Top * zoom) - offsetTop

               graphics.DrawLine( pen, lX, lY, uX, uY )
               If cap IsNot Nothing Then
                  cap.Dispose()
               End If
               If path IsNot Nothing Then
                  path.Dispose()
               End If

            End Using
         End Sub
         Public Function Clone() As Object Implements ICloneable.Clone

            Dim retVal As Row = CType( MemberwiseClone(), Row )
            Return retVal

         End Function
      End Class
      ''' <summary>
      ''' One grid cell holding optional text, such as an axis number. It has its own font, colours
      ''' and alignment, and is laid out in the cell rectangle when drawn.
      ''' </summary>
      Private Class Cell
         Implements ICloneable

         Property ColumnIndex As Integer
         Property RowIndex As Integer
         Property Width As Single
         Property Height As Single
         Property Left As Single
         Property Top As Single
         Property Text As String = String.Empty
         Property Font As Font
         Property Color As Color
         Property KeyColor As Color
         Property Alignment As StringAlignment
         Property LineAlignment As StringAlignment
         ReadOnly Property Answer As Boolean

         Public Sub SetLocationLeft( left As Single )

            Me.Left = left

         End Sub
         Public Sub SetLocationTop( top As Single )

            Me.Top = top

         End Sub
         Public Sub AdjustLocationLeft( leftAdjustment As Integer )

            Left += leftAdjustment

         End Sub
         Public Sub AdjustLocationTop( topAdjustment As Integer )

            Top += topAdjustment

         End Sub
         Public Sub Refresh( font As Font,
                             color As Color,
                             keyColor As Color )

            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor

         End Sub
         Public Sub RefreshKeyColor( keyColor As Color )

            Me.KeyColor = keyColor

         End Sub
         ''' <summary>
         ''' adjustLeft and adjustTop move the text rectangle up or left in grid units before
         ''' zooming. Draw uses them to centre axis numbers on grid lines.
         ''' </summary>
         Public Sub Draw( graphics As Graphics,
                          offsetLeft As Integer,
                          offsetTop As Integer,
                          zoom As Single,
                          myStringFormat As StringFormat,
                          drawKey As Boolean,
                          adjustLeft As Single,
                          adjustTop As Single )
            If ( graphics Is Nothing ) Then Throw New ArgumentNullException("graphics")
            If ( myStringFormat Is Nothing ) Then Throw New ArgumentNullException("stringFormat")

            Dim brush As New SolidBrush( Me.Color )
            Dim keyBrush As New SolidBrush( Me.KeyColor )
            Dim font As New Font( Me.Font.Name, (Me.Font.Size * zoom), Me.Font.Style )
            Dim layoutRectangle As RectangleF
            Dim left, top, width, height As Single

            left = ((Me.Left - adjustLeft) * zoom) - offsetLeft
            top = ((Me.Top - adjustTop) * zoom) - offsetTop
            width = Me.Width * zoom
            height = Me.Height * zoom
            layoutRectangle = New RectangleF( left, top, width, height )

            ' Cloned so each cell's own alignment doesn't change the caller's StringFormat.
            Dim sf As StringFormat = CType( myStringFormat.Clone, StringFormat )
            sf.Alignment = Me.Alignment
            sf.LineAlignment = Me.LineAlignment

            ' Text marked as an answer is drawn only when drawKey is set, in the key colour. Other
            ' text is always drawn in the normal colour.
            If Me.Answer Then
               If drawKey Then
                  graphics.DrawString( Me.Text, font, keyBrush, layoutRectangle, sf )
               End If
            Else
               graphics.DrawString( Me.Text, font, brush, layoutRectangle, sf )
            End If

            brush.Dispose()
            keyBrush.Dispose()
            font.Dispose()

         End Sub
         Public Function Clone() As Object Implements ICloneable.Clone

            ' Copies field values only; the Font object is shared with the original cell.
            Dim retVal As Cell = CType( MyBase.MemberwiseClone(), Cell )
            Return retVal

         End Function
      End Class
   End Class
End Namespace
