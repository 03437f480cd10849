Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Geometry

    ''' <summary>
    ''' The square grid of an area shape: the cells listed in visibleCells ("3|4|8", row by row)
    ''' form the shape, those in enclosedCells are marked inside it.
    ''' </summary>
    Public Class AreaTable
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' One cell per grid square, in row-major order; Build refills it, and Refresh, the
        ''' location methods and Draw walk it.
        ''' </summary>
        Private m_cells As New TCollection(Of AreaCell)
        Private m_columns As Integer
        Private m_rows As Integer
        ''' <summary>
        ''' Edge length of a square, in the units of Left and Top. It stays 20 until Refresh sets
        ''' it, and Width and Height read it.
        ''' </summary>
        Private m_cellSize As Integer = 20

        Public Property Left As Integer
        Public Property Top As Integer

        ''' <summary>
        ''' One more than the span of the squares: 4 columns of 20 give 81.
        ''' </summary>
        Public ReadOnly Property Width As Integer
            Get
                Return m_columns * m_cellSize + 1
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return m_rows * m_cellSize + 1
            End Get
        End Property

        ''' <summary>
        ''' Turns "3|4|8" into 3, 4 and 8. Null or empty input gives an empty list, and a part that
        ''' is not an invariant-culture integer is skipped rather than failing.
        ''' </summary>
        Private Shared Function ParseIndexes(ByVal cells As String) As List(Of Integer)
            Dim result As New List(Of Integer)
            If String.IsNullOrEmpty(cells) Then Return result
            For Each part As String In cells.Split("|"c)
                Dim index As Integer
                If Integer.TryParse(part, NumberStyles.Integer, CultureInfo.InvariantCulture, index) Then result.Add(index)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Rebuilds the cells from scratch without giving them a size or position, so Refresh must
        ''' run before Draw. Cell i sits at row i \ columns and column i Mod columns: with 5
        ''' columns, cell 8 is row 1, column 3. Indexes outside 0 to rows*columns-1 match no cell,
        ''' and when rows*columns is 0 no cell is made.
        ''' </summary>
        Public Sub Build(ByVal rows As Integer, ByVal columns As Integer, ByVal visibleCells As String, ByVal enclosedCells As String)
            m_rows = rows
            m_columns = columns
            m_cells.Clear()
            Dim visible As List(Of Integer) = ParseIndexes(visibleCells)
            Dim enclosed As List(Of Integer) = ParseIndexes(enclosedCells)
            For i As Integer = 0 To rows * columns - 1
                m_cells.Add(New AreaCell With {.RowIndex = i \ columns, .ColumnIndex = i Mod columns, .Visible = visible.Contains(i), .Enclosed = enclosed.Contains(i)})
            Next
        End Sub

        ''' <summary>
        ''' Places each cell absolutely from the table's own Left and Top, so a later move needs
        ''' only the Adjust methods. For example, Left 100, cell size 20 and column 3 give a cell
        ''' Left of 160.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal cellColor As Color, ByVal borderColor As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal backgroundCellColor As String)
            m_cellSize = cellSize
            For Each cell As AreaCell In m_cells
                cell.Refresh(cellColor, borderColor)
                cell.Width = cellSize
                cell.Height = cellSize
                cell.Left = Left + cell.ColumnIndex * cellSize
                cell.Top = Top + cell.RowIndex * cellSize
            Next
        End Sub

        ''' <summary>
        ''' Turns an absolute position into a shift, so the cells move by the same amount and keep
        ''' their place in the grid.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            AdjustLocationLeft(left - Me.Left)
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            AdjustLocationTop(top - Me.Top)
        End Sub

        ''' <summary>
        ''' Shifts the table and every cell alike, which keeps the positions set by Refresh valid
        ''' without placing the cells again.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            For Each cell As AreaCell In m_cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            For Each cell As AreaCell In m_cells
                cell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>Draws the faint grid, then the cells (the shape's cells filled and outlined).</summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' Each cell draws itself first. The dotted outlines then go on top, and only around
            ' the cells that are not part of the shape.
            For Each cell As AreaCell In m_cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            ' The pen width follows zoom but never drops below 1, so the outlines stay visible
            ' when zoomed out.
            Using pen As New Pen(Color.LightGray, Math.Max(1.0F, zoom))
                pen.DashStyle = Drawing2D.DashStyle.Dot
                For Each cell As AreaCell In m_cells
                    ' Model coordinates are scaled by zoom, then shifted back by the offsets.
                    If Not cell.Visible Then graphics.DrawRectangle(pen, cell.Left * zoom - offsetLeft, cell.Top * zoom - offsetTop, cell.Width * zoom, cell.Height * zoom)
                Next
            End Using
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone alone would leave both tables sharing one cell collection, so the
            ' copy is given its own from m_cells.Clone.
            Dim table As AreaTable = CType(MemberwiseClone(), AreaTable)
            table.m_cells = CType(m_cells.Clone, TCollection(Of AreaCell))
            Return table
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposes the cell collection, the only disposable field the table holds.
            m_cells.Dispose()
        End Sub
    End Class

    ''' <summary>An edge line on the top of a cube layer: its length and left indent, in cubes.</summary>
    Public Class TopCubeLine
        Implements ICloneable, IWriteRead

        Public Property LengthInCubes As Integer
        Public Property LeftIndentInCubes As Integer

        ''' <summary>
        ''' Writes one TopCubeLine element with both values as invariant-culture attributes. With a
        ''' null writer nothing is written and Nothing is returned.
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                myWriter.WriteStartElement("TopCubeLine")
                myWriter.WriteAttributeString("lengthInCubes", LengthInCubes.ToString(CultureInfo.InvariantCulture))
                myWriter.WriteAttributeString("leftIndentInCubes", LeftIndentInCubes.ToString(CultureInfo.InvariantCulture))
                myWriter.WriteEndElement()
            End If
            Return myWriter
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator Is Nothing Then Return
            ' Reads the attributes of the element the iterator stands on. A missing attribute
            ' yields an empty string, which CInt rejects with an exception.
            LengthInCubes = CInt(myIterator.Current.GetAttribute("lengthInCubes", String.Empty))
            LeftIndentInCubes = CInt(myIterator.Current.GetAttribute("leftIndentInCubes", String.Empty))
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy is complete here, since the only state is two integers.
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
