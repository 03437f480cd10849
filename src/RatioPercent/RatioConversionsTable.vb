Imports ZallaLor.MathResourceStudio7.Components

Namespace RatioPercent
''' <summary>
''' The grid of a ratio conversions exercise: a title row, then one row per ratio value with its
''' letter, ratio, fraction, percent and decimal. Hidden values are the answers: blank cells on the
''' worksheet, filled in the key colour on the answer key.
''' </summary>
Public Class RatioConversionsTable
    Implements ICloneable

    ''' <summary>
    ''' Holds every cell row by row. Cell finds one at the row times the column count, plus the
    ''' column.
    ''' </summary>
    Private m_cells As New XLabelCollection
    Private m_columnCount As Integer
    Private m_rowCount As Integer
    Private m_columnWidths() As Integer = {}
    Private m_rowHeight As Integer

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Color As Color = Color.Black

    Private Function Cell(ByVal column As Integer, ByVal row As Integer) As XLabel
        ' With 5 columns, column 2 of row 3 is at 3 * 5 + 2 = 17.
        Return m_cells(row * m_columnCount + column)
    End Function

    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        m_cells.Clear()
        m_columnCount = numberOfColumns
        m_rowCount = numberOfRows
        ' One width per column, filled in by Refresh. Until Refresh runs, every width is 0.
        ReDim m_columnWidths(numberOfColumns - 1)
        ' Every cell starts empty and centred. Title text comes later from Refresh and value text
        ' from ApplyItems.
        For i As Integer = 0 To numberOfColumns * numberOfRows - 1
            m_cells.Add(New XLabel With {.Alignment = StringAlignment.Center})
        Next
    End Sub

    Public Sub ApplyItems(ByVal values As MyCollections.TCollection(Of RatioValue))
        ' Row 0 holds the titles, so item i goes to row i + 1. Items beyond the last row are
        ' dropped, and rows beyond the last item keep their old text.
        For row As Integer = 1 To Math.Min(values.Count, m_rowCount - 1)
            Dim value As RatioValue = values(row - 1)
            ' Column 0 takes the item's letter, and columns 1 to 4 take its ratio, fraction,
            ' percent and decimal.
            Cell(0, row).Text = value.IndexValue
            SetValue(Cell(1, row), value.Ratio, value.RatioHidden)
            SetValue(Cell(2, row), value.FractionValue, value.FractionHidden)
            SetValue(Cell(3, row), value.PercentValue, value.PercentHidden)
            SetValue(Cell(4, row), value.DecimalValue, value.DecimalHidden)
        Next
    End Sub

    Private Shared Sub SetValue(ByVal label As XLabel, ByVal text As String, ByVal hidden As Boolean)
        label.Text = text
        ' A hidden value keeps its text but is marked as an answer, so Draw leaves it out unless
        ' it is drawing the key.
        label.IsAnswer = hidden
    End Sub

    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal tableWidth As Integer,
                       ByVal titleRatio As String, ByVal titleFraction As String, ByVal titlePercent As String, ByVal titleDecimal As String)
        Me.Color = color
        ' The letter column has no title, hence the empty first entry.
        Dim titles() As String = {String.Empty, titleRatio, titleFraction, titlePercent, titleDecimal}
        For column As Integer = 0 To Math.Min(titles.Length, m_columnCount) - 1
            Cell(column, 0).Text = titles(column)
        Next
        m_rowHeight = 0
        Dim indexWidth As Integer = 0
        For Each label As XLabel In m_cells
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            label.CalculateDimensions()
            ' Every row takes the height of the tallest cell in the whole table, so all rows are
            ' the same height.
            m_rowHeight = Math.Max(m_rowHeight, label.Height)
        Next
        For row As Integer = 0 To m_rowCount - 1
            ' Measured over the whole letter column, title cell included.
            indexWidth = Math.Max(indexWidth, Cell(0, row).Width)
        Next
        ' Adds 6 units of padding per row; SetLocationTop puts 3 of them above each cell's text.
        m_rowHeight += 6
        ' The letter column is as wide as its widest letter; the others share the rest.
        m_columnWidths(0) = indexWidth + 8
        ' Integer division drops the remainder. A tableWidth of 401 with a 28-unit letter column
        ' gives (401 - 28) \ 4 = 93 per other column, so Width is 28 + 372 = 400. The Max calls
        ' keep a too-narrow table at 0 and avoid dividing by zero when there is one column.
        Dim otherWidth As Integer = Math.Max(0, tableWidth - m_columnWidths(0)) \ Math.Max(1, m_columnCount - 1)
        For column As Integer = 1 To m_columnCount - 1
            m_columnWidths(column) = otherWidth
        Next
        Width = m_columnWidths(0) + otherWidth * (m_columnCount - 1)
        Height = m_rowHeight * m_rowCount
        For column As Integer = 0 To m_columnCount - 1
            For row As Integer = 0 To m_rowCount - 1
                ' Each cell is stretched to its column width and row height, so centred text sits
                ' in the middle of its cell.
                Cell(column, row).Width = m_columnWidths(column)
                Cell(column, row).Height = m_rowHeight
            Next
        Next
    End Sub

    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each label As XLabel In m_cells
            ' Only the key colour changes, so sizes and positions stay valid without calling
            ' Refresh.
            label.KeyColor = keyColor
        Next
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        Dim x As Integer = left
        For column As Integer = 0 To m_columnCount - 1
            For row As Integer = 0 To m_rowCount - 1
                ' Every cell in a column shares one left edge, and x then moves past that column's
                ' width.
                Cell(column, row).Left = x
            Next
            x += m_columnWidths(column)
        Next
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        For row As Integer = 0 To m_rowCount - 1
            For column As Integer = 0 To m_columnCount - 1
                ' The 3 is half the row padding added in Refresh.
                Cell(column, row).Top = top + row * m_rowHeight + 3
            Next
        Next
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifts the table and every cell by the same amount without recomputing the layout.
        Me.Left += leftAdjustment
        For Each label As XLabel In m_cells
            label.Left += leftAdjustment
        Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        For Each label As XLabel In m_cells
            label.Top += topAdjustment
        Next
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                    ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' The pen is at least one unit wide and grows with zoom. Every point below is scaled by
        ' zoom and then moved by the offsets.
        Using myPen As New Pen(Me.Color, Math.Max(1.0F, zoom))
            Dim x As Single = Me.Left
            ' The loop runs one past the last column to draw the right border, giving
            ' m_columnCount + 1 lines; the row loop likewise draws m_rowCount + 1.
            For column As Integer = 0 To m_columnCount
                graphics.DrawLine(myPen, x * zoom - offsetLeft, Me.Top * zoom - offsetTop, x * zoom - offsetLeft, (Me.Top + Height) * zoom - offsetTop)
                If column < m_columnCount Then x += m_columnWidths(column)
            Next
            For row As Integer = 0 To m_rowCount
                Dim y As Single = Me.Top + row * m_rowHeight
                graphics.DrawLine(myPen, Me.Left * zoom - offsetLeft, y * zoom - offsetTop, (Me.Left + Width) * zoom - offsetLeft, y * zoom - offsetTop)
            Next
        End Using
        For Each label As XLabel In m_cells
            ' Answer cells are left blank on the worksheet and shown only on the key.
            If drawKey OrElse Not label.IsAnswer Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As RatioConversionsTable = DirectCast(Me.MemberwiseClone, RatioConversionsTable)
        ' The copy gets its own cell collection from m_cells.Clone and its own copy of the width
        ' array; MemberwiseClone alone would leave it sharing both.
        copy.m_cells = DirectCast(m_cells.Clone, XLabelCollection)
        copy.m_columnWidths = DirectCast(m_columnWidths.Clone, Integer())
        Return copy
    End Function

End Class
End Namespace
