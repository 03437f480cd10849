' Builds and draws a 10 by 10 grid of cells that shows a fraction by shading a matching number of
' cells, filled row by row from the top-left. FractionGrid owns a list of Row objects, each
' holding ten Cell objects, plus ten Column objects that only draw vertical lines. Create sizes
' the grid and decides which cells are shaded, but gives nothing a position; SetLocationLeft and
' SetLocationTop must be called afterwards to place rows, cells and columns, and the Adjust
' methods then shift everything by a delta. Draw paints the rows (shading and top lines), then the
' columns, then the bottom and right borders, scaling every coordinate by zoom and subtracting the
' offsets. Clone deep-copies rows, cells and columns so a copy can be moved without touching the
' original.
Namespace Fractions
Public Class FractionGrid
    Implements ICloneable, IDisposable

#Region " Properties "

    ''' <summary>
    ''' Rows span the full grid width and are stacked top to bottom in collection order; Create
    ''' rebuilds them and Clone replaces them with copies.
    ''' </summary>
    Private Rows As MyCollections.TCollection(Of Row) = New MyCollections.TCollection(Of Row)
    ''' <summary>
    ''' Each column draws only its left edge, so the ten columns give the grid's inner and left
    ''' vertical lines; the right edge has no column and is drawn by Draw itself.
    ''' </summary>
    Private Columns As MyCollections.TCollection(Of Column) = New MyCollections.TCollection(Of Column)

    Private _width As Integer
    ''' <summary>
    ''' Width and Height are in unzoomed model units and are set by Create to ten cell widths and
    ''' ten cell heights.
    ''' </summary>
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property

    Private _height As Integer
    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property

    Private _left As Integer
    ''' <summary>
    ''' Setting Left or Top through the property moves only the grid's own outline; use
    ''' SetLocationLeft, SetLocationTop or the Adjust methods so rows, cells and columns move with
    ''' it.
    ''' </summary>
    Public Property [Left] As Integer
        Get
            Return _left
        End Get
        Set(value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top As Integer
        Get
            Return _top
        End Get
        Set(value As Integer)
            _top = value
        End Set
    End Property

    Private _color As Color = Color.White
    Public Property Color As Color
        Get
            Return _color
        End Get
        Set(value As Color)
            _color = value
        End Set
    End Property

    ''' <summary>
    ''' Used only for the bottom and right borders drawn by Draw; rows and columns have their own
    ''' LineWidth, which defaults to 1, and it is scaled by zoom (1 at zoom 2 gives a 2-pixel pen).
    ''' </summary>
    Private _lineWidth As Integer = 1
    Public Property LineWidth As Integer
        Get
            Return _lineWidth
        End Get
        Set(value As Integer)
            _lineWidth = value
        End Set
    End Property

    Private _lineColor As Color = Color.Black
    Public Property LineColor As Color
        Get
            Return _lineColor
        End Get
        Set(value As Color)
            _lineColor = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region

#Region " Public Methods "


    ''' <summary>
    ''' Sizes the grid from cellSize and builds ten columns and ten rows, shading Numerator * (100 \
    ''' Denominator) cells. Every piece keeps Left and Top at 0 until SetLocationLeft and
    ''' SetLocationTop are called.
    ''' </summary>
    Public Sub Create(fraction As Fraction, isKey As Boolean, shadingColor As Color, keyColor As Color, cellSize As Single)

        Dim numberOfCells As Integer = 100
        Dim numberOfCellsAcross As Integer = 10

        Dim numberOfShadedCells As Integer = 1

        ' a 10x10 grid - easy to count and look at for students

        Dim cellWidth As Integer = cellSize * 1.2
        ' The Single product is converted to Integer by rounding to nearest: cellSize 20 gives 24,
        ' and cellSize 10.4 gives 12.48, which becomes 12, so Width is 120 rather than 124.8.
        Dim cellHeight As Integer = cellSize * 1.2

        ' how many cells wide is the grid?
        Width = cellWidth * numberOfCellsAcross
        ' how many cells tall is the grid?
        Height = cellHeight * numberOfCellsAcross

        ' Create the columns along the top
        Dim newLeft As Integer = cellWidth
        Dim newTop As Integer = Height
        ' Clearing first lets Create be called again on the same grid to rebuild it for another
        ' fraction.
        Columns.Clear()
        Dim newColumn As Column
        For j As Integer = 0 To numberOfCellsAcross - 1
            ' Column's constructor takes width then height, so each column is one cell wide and as
            ' tall as the whole grid, for example 24 by 240 when cellSize is 20.
            newColumn = New Column(newLeft, newTop)
            Columns.Add(newColumn)
        Next

        ' Create the rows down the side
        Rows.Clear()
        ' No measuring here - everything is pre-sized and the relationship
        ' between the sizes is known

        Dim newRowWidth As Integer = Width
        Dim newRowHeight As Integer = cellHeight
        ' Integer division scales the fraction to hundredths: 3/4 gives 3 * 25 = 75 cells, while
        ' 1/3 gives 1 * 33 = 33 cells because 100 \ 3 rounds down.
        Dim numberOfShadeCells As Long = (fraction.Numerator * (100 \ fraction.Denominator))
        Dim remainingShadeCells As Long = numberOfShadeCells

        Dim shadedCellsForThisRow As Long
        ' Shading is handed out ten cells per row from the top; with 75 cells, rows 0 to 6 get 10
        ' each, row 7 gets 5, and rows 8 and 9 get none.
        For rowIndex As Integer = 0 To numberOfCellsAcross - 1

            ' determine how many shaded cells do I have for this row?
            If remainingShadeCells > 9 Then
                shadedCellsForThisRow = 10
            Else
                shadedCellsForThisRow = remainingShadeCells
            End If
            ' subtract shaded cells
            remainingShadeCells -= shadedCellsForThisRow

            ' Add this row
            Dim newRow As New Row(newRowWidth, newRowHeight, numberOfCellsAcross, shadedCellsForThisRow, isKey, shadingColor, keyColor)
            ' Rows are added top to bottom, and SetLocationTop stacks them in this same order.
            Rows.Add(newRow)

        Next rowIndex

    End Sub
    ''' <summary>
    ''' Every row starts at the grid's left, and each row then lays its cells side by side from
    ''' there. Columns are placed one column width apart, starting at the left edge.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)
        Me.Left = left

        ' rows are aligned left
        For Each row As Row In Rows
            row.SetLocationLeft(left)
        Next

        ' columns are spaced from the left
        Dim currentLeft As Integer = left
        ' With left 100 and columns 24 wide, the columns land at 100, 124, and so on up to 316;
        ' the right edge at 340 (100 + 240) is drawn by Draw, not by a column.
        For Each column As Column In Me.Columns
            column.SetLocationLeft(currentLeft)
            currentLeft += column.Width
        Next

    End Sub
    ''' <summary>
    ''' Rows are stacked downward from top, each one lower by the previous row's height, while every
    ''' column starts at the grid's top.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)
        Me.Top = top

        ' rows are spaced from the top
        Dim currentTop As Integer = top
        For Each row As Row In Rows
            row.SetLocationTop(currentTop)
            currentTop += row.Height
        Next

        ' columns are aligned top, always
        For Each column As Column In Columns
            ' All columns share the same top and are Height tall, so each vertical line spans the
            ' full grid.
            column.SetLocationTop(top)
        Next

    End Sub
    ''' <summary>
    ''' Moves every part by the same delta without recalculating spacing, so the layout from
    ''' SetLocationLeft is kept; a negative value moves left.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' going to treat this like a rectangle
        ' which means each component shape will get this adjustment
        Me.Left += leftAdjustment

        For Each row As Row In Rows
            row.AdjustLocationLeft(leftAdjustment)
        Next

        For Each column As Column In Columns
            column.AdjustLocationLeft(leftAdjustment)
        Next

    End Sub
    ''' <summary>
    ''' Moves the grid, every row with its cells, and every column down by the delta, keeping the
    ''' layout from SetLocationTop.
    ''' </summary>
    Public Sub AdjustLocationTop(topAdjustment As Integer)

        ' going to treat this like a rectangle
        ' which means each component shape will get this adjustment
        Me.Top += topAdjustment

        For Each row As Row In Rows
            row.AdjustLocationTop(topAdjustment)
        Next

        For Each column As Column In Columns
            column.AdjustLocationTop(topAdjustment)
        Next

    End Sub

    ''' <summary>
    ''' Passes the colour to every cell of every row; a cell uses it only when it is a key cell and
    ''' Draw is called with drawKey True.
    ''' </summary>
    Public Sub SetKeyColor(keyColor As Color)

        For Each row As Row In Rows
            row.SetKeyColor(keyColor)
        Next

    End Sub

    ''' <summary>
    ''' Draws in model units mapped to the surface as value * zoom - offset. Rows go first so their
    ''' fills lie under the column lines, and the outer bottom and right edges are added last.
    ''' </summary>
    Public Sub Draw(myGraphics As Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)

        Dim zoomWidth As Single = Me.LineWidth * zoom

        Dim myPen As New Pen(Me.LineColor, zoomWidth)

        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single


        ' draw the rows
        For Each row As Row In Rows
            ' Each row fills its shaded cells and then draws its own top line; the last row's
            ' bottom comes from the border below.
            row.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
        Next

        ' draw the columns
        For Each column As Column In Me.Columns
            column.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
        Next

        ' put a line along the bottom
        x1 = (Me.Left) * zoom - leftOffset
        x2 = (Me.Left + Me.Width) * zoom - leftOffset
        ' Both ends sit on the bottom edge: with Top 50, Height 240, zoom 2 and topOffset 20, y is
        ' (50 + 240) * 2 - 20 = 560.
        y1 = (Me.Top + Me.Height) * zoom - topOffset
        y2 = (Me.Top + Me.Height) * zoom - topOffset
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)

        ' put a line along the right
        x1 = (Me.Left + Me.Width) * zoom - leftOffset
        ' The right edge is drawn here because the columns only draw their left edges.
        x2 = (Me.Left + Me.Width) * zoom - leftOffset
        y1 = (Me.Top) * zoom - topOffset
        y2 = (Me.Top + Me.Height) * zoom - topOffset
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        ' The pen wraps a GDI+ resource, so it is released as soon as both borders are drawn.
        myPen.Dispose()

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' Returns a copy whose rows, cells and columns are separate objects, so moving or recolouring
    ''' the copy leaves the original as it was.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' MemberwiseClone copies the value fields and the collection references, so the clone
        ' starts out sharing Rows and Columns until they are replaced below.
        Dim myClone As FractionGrid = Me.MemberwiseClone

        ' clone the rows
        Dim newRows As New MyCollections.TCollection(Of Row)
        For Each row As Row In Me.Rows
            newRows.Add(CType(row.Clone, Row))
        Next
        myClone.Rows = newRows

        ' clone the columns
        Dim newColumns As New MyCollections.TCollection(Of Column)
        For Each column As Column In Me.Columns
            newColumns.Add(CType(column.Clone, Column))
        Next
        myClone.Columns = newColumns

        Return myClone

    End Function

#End Region

#Region " IDisposable Support "
    ' To detect redundant calls
    Private disposedValue As Boolean = False        ' IDisposable

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposedValue flag stops a second call from disposing the row and column collections
        ' again.
        If Not Me.disposedValue Then
            If disposing Then
                If Rows IsNot Nothing Then Rows.Dispose()
                If Columns IsNot Nothing Then Columns.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Class Column "

    ''' <summary>
    ''' A vertical grid line with its own position, size and pen settings; it holds only value
    ''' fields.
    ''' </summary>
    Public Class Column
        Implements ICloneable, IDisposable

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
            End Set
        End Property

        Private _left As Integer
        Public Property [Left] As Integer
            Get
                Return _left
            End Get
            Set(value As Integer)
                _left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return _top
            End Get
            Set(value As Integer)
                _top = value
            End Set
        End Property

        Private _lineWidth As Integer = 1
        Public Property LineWidth As Integer
            Get
                Return _lineWidth
            End Get
            Set(value As Integer)
                _lineWidth = value
            End Set
        End Property

        Private _lineColor As Color = Color.Black
        Public Property LineColor As Color
            Get
                Return _lineColor
            End Get
            Set(value As Color)
                _lineColor = value
            End Set
        End Property

        Public Sub New(width As Integer, height As Integer)
            Me.Width = width
            Me.Height = height
        End Sub

        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left
        End Sub
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub
        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Draws a single vertical line at Left, from Top to Top + Height, scaled by zoom and
        ''' shifted by the offsets.
        ''' </summary>
        Public Sub Draw(myGraphics As Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)

            Dim zoomWidth As Single = Me.LineWidth * zoom

            Dim myPen As New Pen(Me.LineColor, zoomWidth)

            Dim x1 As Single = (Me.Left) * zoom - leftOffset
            Dim x2 As Single = (Me.Left) * zoom - leftOffset
            Dim y1 As Single = (Me.Top) * zoom - topOffset
            Dim y2 As Single = (Me.Top + Me.Height) * zoom - topOffset
            myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()

        End Sub

#Region " Clone "

        ''' <summary>
        ''' Every field is a value type, so a memberwise copy is fully independent of the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim myClone As Column = Me.MemberwiseClone

            Return myClone

        End Function

#End Region

#Region " IDisposable Support "
        ' To detect redundant calls
        Private disposedValue As Boolean = False        ' IDisposable

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#End Region

#Region " Class Row "

    ''' <summary>
    ''' One horizontal strip of cells; it draws its shaded cells and a line along its top.
    ''' </summary>
    Private Class Row
        Implements ICloneable, IDisposable

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
            End Set
        End Property

        Private _left As Integer
        Public Property [Left] As Integer
            Get
                Return _left
            End Get
            Set(value As Integer)
                _left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return _top
            End Get
            Set(value As Integer)
                _top = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the row's cells from left to right; SetLocationLeft places them in this order.
        ''' </summary>
        Private _cells As New MyCollections.TCollection(Of Cell)
        Public Property Cells As MyCollections.TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(value As MyCollections.TCollection(Of Cell))
                _cells = value
            End Set
        End Property

        Private _lineWidth As Integer = 1
        Public Property LineWidth As Integer
            Get
                Return _lineWidth
            End Get
            Set(value As Integer)
                _lineWidth = value
            End Set
        End Property

        Private _lineColor As Color = Color.Black
        Public Property LineColor As Color
            Get
                Return _lineColor
            End Get
            Set(value As Color)
                _lineColor = value
            End Set
        End Property

        ''' <summary>
        ''' Splits the width evenly into numberOfCells cells, using integer division (240 \ 10 gives
        ''' 24), each as tall as the row, and shades the first numberOfShadedCells from the left.
        ''' </summary>
        Public Sub New(width As Integer, height As Integer, numberOfCells As Integer, numberOfShadedCells As Long, isKey As Boolean, shadingColor As Color, keyColor As Color)
            Me.Width = width
            Me.Height = height
            ' Add the correct number of cells and determine which ones are colored in

            ' how many cells is the width divided into?
            Dim cellWidth As Integer = Me.Width \ numberOfCells
            Dim cellHeight As Integer = Me.Height

            ' The counter starts at 0, so the first numberOfShadedCells cells are shaded; with 5,
            ' cells 0 to 4 are shaded, and a count of zero or less shades none.
            Dim numberOfShadedCellsSoFar As Integer

            For cellIndex As Integer = 0 To numberOfCells - 1

                'make a new cell with my cell width
                Dim newCell As New Cell(cellWidth, cellHeight, shadingColor, keyColor)

                ' Does this cell need to be colored?
                If numberOfShadedCellsSoFar < numberOfShadedCells Then
                    newCell.Shaded = True
                    ' Only shaded cells can be key cells, so the key colour never reaches an
                    ' unshaded cell.
                    newCell.IsKey = isKey
                    numberOfShadedCellsSoFar += 1
                End If

                ' add it to my collection
                Me.Cells.Add(newCell)

            Next

        End Sub

        ''' <summary>
        ''' Sets the row's left and lays its cells out side by side: with left 100 and cells 24
        ''' wide, cells start at 100, 124, 148 and so on.
        ''' </summary>
        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left

            ' cells get moved from the left
            Dim currentLeft As Integer = left

            For Each cell As Cell In Cells
                cell.SetLocationLeft(currentLeft)
                currentLeft += cell.Width
            Next

        End Sub
        ''' <summary>
        ''' Every cell in a row shares the row's top.
        ''' </summary>
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top

            ' cells get moved from the top
            For Each cell As Cell In Cells
                cell.SetLocationTop(top)
            Next

        End Sub
        ''' <summary>
        ''' Shifts the row and each of its cells by the same amount, keeping their spacing.
        ''' </summary>
        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            ' going to treat this like a rectangle
            ' which means each component shape will get this adjustment
            Me.Left += leftAdjustment

            For Each cell As Cell In Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next

        End Sub
        ''' <summary>
        ''' Shifts the row and each of its cells down by the same amount.
        ''' </summary>
        Public Sub AdjustLocationTop(topAdjustment As Integer)

            ' going to treat this like a rectangle
            ' which means each component shape will get this adjustment
            Me.Top += topAdjustment

            For Each cell As Cell In Cells
                cell.AdjustLocationTop(topAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' Sets the key colour on every cell, shaded or not; only shaded key cells ever paint with
        ''' it.
        ''' </summary>
        Public Sub SetKeyColor(keyColor As Color)

            For Each cell As Cell In Cells
                cell.KeyColor = keyColor
            Next

        End Sub

        ''' <summary>
        ''' Fills only the shaded cells, so unshaded cells show whatever is already on the surface.
        ''' It then draws the top line over the fills.
        ''' </summary>
        Public Sub Draw(myGraphics As Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)

            ' draw the shading first
            For Each cell As Cell In Cells
                If cell.Shaded Then
                    cell.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
                End If
            Next

            Dim zoomWidth As Single = Me.LineWidth * zoom

            Dim myPen As New Pen(Me.LineColor, zoomWidth)

            ' Horizontal line along the row's top: with Left 100, Width 240, zoom 1 and leftOffset
            ' 0 it runs from x 100 to x 340.
            Dim x1 As Single = (Me.Left) * zoom - leftOffset
            Dim x2 As Single = (Me.Left + Me.Width) * zoom - leftOffset
            Dim y1 As Single = (Me.Top) * zoom - topOffset
            Dim y2 As Single = (Me.Top) * zoom - topOffset
            myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            myPen.Dispose()


        End Sub

#Region " Clone "

        ''' <summary>
        ''' Gives the copy its own new cell collection of cloned cells, so the copy and the original
        ''' share no cells.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim myClone As Row = Me.MemberwiseClone

            'clone the cells
            'Go through each cell and clone it.
            'add it to a new cell collection
            Dim newCells As New MyCollections.TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                newCells.Add(CType(cell.Clone, Cell))
            Next
            myClone.Cells = newCells

            Return myClone

        End Function

#End Region

#Region " IDisposable Support "
        ' To detect redundant calls
        Private disposedValue As Boolean = False        ' IDisposable

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Disposes this row's own cell collection; after Clone, each copy holds a
                    ' separate collection to dispose.
                    If Cells IsNot Nothing Then Cells.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#End Region

#Region " Class Cell "

    ''' <summary>
    ''' One square of the grid holding its geometry, its two colours and whether it is shaded or a
    ''' key cell; only shaded cells are ever drawn.
    ''' </summary>
    Private Class Cell
        Implements ICloneable, IDisposable

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
            End Set
        End Property

        Private _left As Integer
        Public Property [Left] As Integer
            Get
                Return _left
            End Get
            Set(value As Integer)
                _left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return _top
            End Get
            Set(value As Integer)
                _top = value
            End Set
        End Property

        ''' <summary>
        ''' These defaults are always replaced by the constructor's arguments.
        ''' </summary>
        Private _shadingColor As Color = Color.CornflowerBlue
        Public Property ShadingColor As Color
            Get
                Return _shadingColor
            End Get
            Set(value As Color)
                _shadingColor = value
            End Set
        End Property

        Private _keyColor As Color = Color.Red
        Public Property KeyColor As Color
            Get
                Return _keyColor
            End Get
            Set(value As Color)
                _keyColor = value
            End Set
        End Property

        Private _shaded As Boolean
        Public Property Shaded As Boolean
            Get
                Return _shaded
            End Get
            Set(value As Boolean)
                _shaded = value
            End Set
        End Property

        ''' <summary>
        ''' Set by Row only on shaded cells when the grid is created as a key; it switches the fill
        ''' to KeyColor, or hides the cell when keys are not being drawn.
        ''' </summary>
        Private _isKey As Boolean
        Public Property IsKey As Boolean
            Get
                Return _isKey
            End Get
            Set(value As Boolean)
                _isKey = value
            End Set
        End Property

        Public Sub New(width As Integer, height As Integer, shadingColor As Color, keyColor As Color)
            Me.Width = width
            Me.Height = height
            Me.ShadingColor = shadingColor
            Me.KeyColor = keyColor
        End Sub

        Public Sub SetLocationLeft(left As Integer)
            Me.Left = left
        End Sub
        Public Sub SetLocationTop(top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub
        Public Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Fills the cell's rectangle, choosing KeyColor or ShadingColor; it is called only for
        ''' shaded cells.
        ''' </summary>
        Public Sub Draw(myGraphics As Graphics, leftOffset As Integer, topOffset As Integer, zoom As Single, drawKey As Boolean, toPrinter As Boolean)

            ' Key cells are skipped entirely when drawKey is False, so they are not drawn at all
            ' rather than drawn in the shading colour.
            If Me.IsKey AndAlso (Not drawKey) Then Exit Sub

            'create a solid brush
            Dim brush1 As SolidBrush
            ' After the check above, a key cell reaching here always has drawKey True, so key
            ' cells use KeyColor and all other cells use ShadingColor.
            If drawKey And Me.IsKey Then
                brush1 = New SolidBrush(Me.KeyColor)
            Else
                brush1 = New SolidBrush(Me.ShadingColor)
            End If

            Dim x As Single
            Dim y As Single
            Dim width As Single
            Dim height As Single

            ' Position and size both scale by zoom, but only position is offset: with Left 124,
            ' zoom 2 and leftOffset 50, x is 198 and a width of 24 becomes 48.
            x = Me.Left * zoom - leftOffset
            y = Me.Top * zoom - topOffset
            width = Me.Width * zoom
            height = Me.Height * zoom

            'draw the rectangle
            myGraphics.FillRectangle(brush1, x, y, width, height)
            brush1.Dispose()

        End Sub

#Region " Clone "

        ''' <summary>
        ''' All fields are value types, so the memberwise copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim myClone As Cell = Me.MemberwiseClone

            Return myClone

        End Function

#End Region

#Region " IDisposable Support "
        ' To detect redundant calls
        Private disposedValue As Boolean = False        ' IDisposable

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#End Region

End Class
End Namespace
