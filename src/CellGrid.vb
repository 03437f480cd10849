Imports ZallaLor.MathResourceStudio7.Components

''' <summary>
''' A table of square cells for the puzzles and grid exercises: each cell holds a text, which is
''' either shown or an answer (drawn only with the key, in the key colour). Cells marked Blank
''' have no border and no text; Shaded cells are filled. The tables of the activities fill it.
''' </summary>
Public Class CellGrid
    Implements ICloneable, IDisposable

    ''' <summary>
    ''' The state of one cell. In Draw, Blank overrides every other flag, Plain drops only the
    ''' border, and IsAnswer hides the text unless the key is drawn.
    ''' </summary>
    Protected Class GridCell
        Public Text As String = String.Empty
        Public IsAnswer As Boolean
        Public Blank As Boolean
        Public Shaded As Boolean
        Public Bold As Boolean
        Public Plain As Boolean
    End Class

    ''' <summary>
    ''' The grid starts as a 0 by 0 array, so Rows and Columns are 0 and Draw draws nothing until
    ''' Build is called.
    ''' </summary>
    Private m_cells As GridCell(,) = New GridCell(-1, -1) {}
    Private m_font As Font
    Private m_color As Color = Color.Black
    Private m_keyColor As Color = Color.Red
    Private m_shadeColor As Color = Color.LightGray
    ''' <summary>
    ''' The cell side in sheet units before zoom; Refresh may replace it.
    ''' </summary>
    Private m_cellSize As Integer = 30

    Public Property Left As Integer
    Public Property Top As Integer

    Public ReadOnly Property Rows As Integer
        Get
            Return m_cells.GetLength(0)
        End Get
    End Property

    Public ReadOnly Property Columns As Integer
        Get
            Return m_cells.GetLength(1)
        End Get
    End Property

    Public ReadOnly Property Width As Integer
        Get
            ' The extra unit covers the closing border line: 4 columns at 30 give 121.
            Return Columns * m_cellSize + 1
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return Rows * m_cellSize + 1
        End Get
    End Property

    Public ReadOnly Property CellSize As Integer
        Get
            Return m_cellSize
        End Get
    End Property

    ''' <summary>Makes rows x columns empty cells.</summary>
    Public Overridable Sub Build(ByVal rows As Integer, ByVal columns As Integer)
        ' Build replaces the whole array, so any earlier text and flags are lost, and every cell
        ' is then a new empty GridCell.
        m_cells = New GridCell(rows - 1, columns - 1) {}
        For r As Integer = 0 To rows - 1
            For c As Integer = 0 To columns - 1
                m_cells(r, c) = New GridCell
            Next
        Next
    End Sub

    ''' <summary>Centre of a cell on the sheet (used to draw over the cells).</summary>
    Protected Function CellCenter(ByVal row As Integer, ByVal column As Integer, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single) As PointF
        ' Left 100, column 2, cell size 30 and zoom 1 put the centre at 100 + 2.5 * 30 = 175, less
        ' offsetLeft. As in Draw, zoom scales the sheet position before the offset is subtracted.
        Return New PointF((Left + (column + 0.5F) * m_cellSize) * zoom - offsetLeft, (Top + (row + 0.5F) * m_cellSize) * zoom - offsetTop)
    End Function

    Protected ReadOnly Property Color As Color
        Get
            Return m_color
        End Get
    End Property

    Protected ReadOnly Property KeyColor As Color
        Get
            Return m_keyColor
        End Get
    End Property

    Protected Function Cell(ByVal row As Integer, ByVal column As Integer) As GridCell
        Return m_cells(row, column)
    End Function

    Protected Sub SetCell(ByVal row As Integer, ByVal column As Integer, ByVal text As String, ByVal isAnswer As Boolean)
        m_cells(row, column).Text = text
        m_cells(row, column).IsAnswer = isAnswer
    End Sub

    ''' <summary>Sets the format; a cell size of 0 fits the cells to the widest text.</summary>
    Public Overridable Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, Optional ByVal cellSize As Integer = 0)
        m_font = font
        m_color = color
        m_keyColor = keyColor
        ' A positive cellSize is used as given. Otherwise, with a font, the side is the larger of
        ' the widest cell text and the font height, plus 10: text 24 wide in a 15-high font gives
        ' 34. With neither, the size stays as it was.
        If cellSize > 0 Then
            m_cellSize = cellSize
        ElseIf font IsNot Nothing Then
            Dim widest As Integer = 0
            For Each c As GridCell In m_cells
                If c IsNot Nothing Then widest = Math.Max(widest, Utilities.GetStringWidth(c.Text, font))
            Next
            m_cellSize = Math.Max(widest, font.Height) + 10
        End If
    End Sub

    ''' <summary>
    ''' RefreshKeyColor and ApplyKeyColorChange both only replace the key colour; the cell size and
    ''' the other colours stay.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        m_keyColor = keyColor
    End Sub

    Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_keyColor = keyColor
    End Sub

    Public Property ShadeColor As Color
        Get
            Return m_shadeColor
        End Get
        Set(value As Color)
            m_shadeColor = value
        End Set
    End Property

    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
    End Sub

    ''' <summary>Draws the cells; answers only when drawKey.</summary>
    Public Overridable Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                                ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' Every measure is scaled by zoom, and the pen is at least 1 wide so that borders stay
        ' visible when zoomed out.
        Dim size As Single = m_cellSize * zoom
        Using pen As New Pen(m_color, Math.Max(1.0F, zoom)), shade As New SolidBrush(m_shadeColor),
              format As New StringFormat(StringFormat.GenericDefault)
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            For r As Integer = 0 To Rows - 1
                For c As Integer = 0 To Columns - 1
                    Dim cell As GridCell = m_cells(r, c)
                    ' For each cell, blank cells are skipped entirely, shading is filled before
                    ' the border so the border stays on top, and text is drawn last.
                    If cell.Blank Then Continue For
                    Dim rect As New RectangleF(Left * zoom + c * size - offsetLeft, Top * zoom + r * size - offsetTop, size, size)
                    If cell.Shaded Then graphics.FillRectangle(shade, rect)
                    If Not cell.Plain Then graphics.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                    ' Text needs a font set by Refresh. Answer text is skipped unless drawKey is
                    ' set, but the cell's border and shading are still drawn.
                    If m_font Is Nothing OrElse String.IsNullOrEmpty(cell.Text) Then Continue For
                    If cell.IsAnswer AndAlso Not drawKey Then Continue For
                    ' A font is made for each cell at the zoomed size, with bold added for Bold
                    ' cells, and it is disposed right after drawing.
                    Using font As New Font(m_font.FontFamily, m_font.Size * zoom, If(cell.Bold, m_font.Style Or FontStyle.Bold, m_font.Style), m_font.Unit),
                          brush As New SolidBrush(If(cell.IsAnswer, m_keyColor, m_color))
                        graphics.DrawString(cell.Text, font, brush, rect, format)
                    End Using
                Next
            Next
        End Using
    End Sub

    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone would share the cell array, so a new array is filled with a copy of each
        ' cell, while fields such as the font remain shared references.
        Dim grid As CellGrid = CType(MemberwiseClone(), CellGrid)
        grid.m_cells = New GridCell(Rows - 1, Columns - 1) {}
        For r As Integer = 0 To Rows - 1
            For c As Integer = 0 To Columns - 1
                Dim cell As GridCell = m_cells(r, c)
                grid.m_cells(r, c) = New GridCell With {.Text = cell.Text, .IsAnswer = cell.IsAnswer, .Blank = cell.Blank, .Shaded = cell.Shaded, .Bold = cell.Bold, .Plain = cell.Plain}
            Next
        Next
        Return grid
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose leaves an empty 0 by 0 grid, so Rows, Columns and Draw behave as they did before
        ' Build.
        m_cells = New GridCell(-1, -1) {}
    End Sub
End Class
