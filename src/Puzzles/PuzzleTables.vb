Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Puzzles

#Region "Across-Downs"

    ''' <summary>One cell of an across-downs grid: a number, a sign or nothing; Answer marks a total to find.</summary>
    Public Class AcrossDownItem
        Inherits MultiplicationBoxItem
        Implements ICloneable

        ''' <summary>
        ''' MemberwiseClone copies every field of this item, including those declared in the base
        ''' class; any field that holds a reference ends up shared by the copy and the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>The 49 cells of one 7 x 7 across-downs grid, row by row.</summary>
    Public Class AcrossDownsValueSet
        Implements ICloneable

        ''' <summary>
        ''' Cells are kept in reading order. AcrossDownsTable.ApplyItems turns index i into row i \
        ''' Columns and column i Mod Columns, so reordering this list moves cells on the grid.
        ''' </summary>
        Public Property Items As New TCollection(Of AcrossDownItem)

        ''' <summary>
        ''' Appends to the items already held and never clears them, so passing the same collection
        ''' twice gives the set twice as many items.
        ''' </summary>
        Public Sub AddItems(ByVal items As TCollection(Of AcrossDownItem))
            For Each item As AcrossDownItem In items
                Me.Items.Add(item)
            Next
        End Sub

        ''' <summary>
        ''' Writes one item element per cell with three attributes. Numbers and flags use the
        ''' invariant culture so ReadXml can turn them back into values whatever the locale. A
        ''' Nothing writer writes nothing and is returned as Nothing.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                For Each item As AcrossDownItem In Items
                    writer.WriteStartElement("item")
                    writer.WriteAttributeString("numericValue", item.NumericValue.ToString(CultureInfo.InvariantCulture))
                    ' A Nothing StringValue is written as an empty attribute and read back as an
                    ' empty string; ApplyItems treats both the same way, as a blank cell.
                    writer.WriteAttributeString("stringValue", If(item.StringValue, String.Empty))
                    ' Boolean.ToString gives "True" or "False", which is the form Boolean.Parse
                    ' accepts in ReadXml.
                    writer.WriteAttributeString("answer", item.Answer.ToString(CultureInfo.InvariantCulture))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>Reads the items from the iterator over the value set element's children.</summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' Each MoveNext moves to one item element; GetAttribute returns an empty string for a
            ' missing attribute, which CInt and Boolean.Parse then reject with an exception.
            If iterator Is Nothing Then Return
            Do While iterator.MoveNext()
                Dim item As New AcrossDownItem
                item.NumericValue = CInt(iterator.Current.GetAttribute("numericValue", String.Empty))
                item.StringValue = iterator.Current.GetAttribute("stringValue", String.Empty)
                item.Answer = Boolean.Parse(iterator.Current.GetAttribute("answer", String.Empty))
                ' Items are appended to any already present, so reading into a set that is not
                ' empty places the new cells after the old ones.
                Items.Add(item)
            Loop
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone leaves both sets pointing at one Items collection, so Items is
            ' replaced by the result of its own Clone before returning.
            Dim valueSet As AcrossDownsValueSet = CType(MemberwiseClone(), AcrossDownsValueSet)
            valueSet.Items = CType(Items.Clone, TCollection(Of AcrossDownItem))
            Return valueSet
        End Function
    End Class

    ''' <summary>Numbers in boxes, signs without, empty cells left out; the totals are the answers.</summary>
    Public Class AcrossDownsTable
        Inherits CellGrid

        ''' <summary>
        ''' Fills at most Rows * Columns cells. Extra items are ignored, and a short list leaves the
        ''' remaining cells as they were. An empty or Nothing StringValue blanks the cell; any other
        ''' text is set along with the Answer flag.
        ''' </summary>
        Public Sub ApplyItems(ByVal items As TCollection(Of AcrossDownItem))
            For i As Integer = 0 To Math.Min(items.Count, Rows * Columns) - 1
                Dim item As AcrossDownItem = items(i)
                ' For example, with 7 columns, index 10 gives row 1 and column 3.
                Dim row As Integer = i \ Columns, column As Integer = i Mod Columns
                Dim number As Decimal
                If String.IsNullOrEmpty(item.StringValue) Then
                    Cell(row, column).Blank = True
                Else
                    SetCell(row, column, item.StringValue, item.Answer)
                    ' Text that parses as a Decimal, such as "15", keeps Plain False and so stays
                    ' boxed; a sign such as "+" fails to parse and is marked Plain. Parsing
                    ' follows the current culture.
                    Cell(row, column).Plain = Not Decimal.TryParse(item.StringValue, number)
                End If
            Next
        End Sub
    End Class

#End Region

#Region "Sudoku"

    ''' <summary>A cell of a sudoku: its digit, and whether the student fills it in.</summary>
    Public Class SudokuDataItem
        Implements ICloneable

        ''' <summary>
        ''' Defaults to an empty string, so a new cell holds no digit and WriteXml never receives
        ''' Nothing for this attribute.
        ''' </summary>
        Public Property Value As String = String.Empty
        Public Property IsAnswer As Boolean

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>The 81 cells of one sudoku, row by row.</summary>
    Public Class SudokuValueSet
        Implements ICloneable

        ''' <summary>
        ''' Index i maps to row i \ 9 and column i Mod 9. For example, index 40 is row 4, column 4,
        ''' the centre cell.
        ''' </summary>
        Public Property GameData As New TCollection(Of SudokuDataItem)

        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                For Each item As SudokuDataItem In GameData
                    writer.WriteStartElement("cell")
                    writer.WriteAttributeString("value", item.Value)
                    writer.WriteAttributeString("isAnswer", item.IsAnswer.ToString(CultureInfo.InvariantCulture))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Appends one cell per element without clearing GameData; a missing isAnswer attribute
        ''' makes Boolean.Parse throw.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            Do While iterator.MoveNext()
                GameData.Add(New SudokuDataItem With {
                    .Value = iterator.Current.GetAttribute("value", String.Empty),
                    .IsAnswer = Boolean.Parse(iterator.Current.GetAttribute("isAnswer", String.Empty))})
            Loop
        End Sub

        ''' <summary>
        ''' GameData is given its own clone, so the copy does not hold the same collection object as
        ''' this set.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim valueSet As SudokuValueSet = CType(MemberwiseClone(), SudokuValueSet)
            valueSet.GameData = CType(GameData.Clone, TCollection(Of SudokuDataItem))
            Return valueSet
        End Function
    End Class

    ''' <summary>A 9 x 9 grid with heavy lines round each 3 x 3 block.</summary>
    Public Class SudokuTable
        Inherits CellGrid

        ''' <summary>
        ''' Nine rows by nine columns; the first Build argument is the row count, as ApplyValues in
        ''' SecretTrailsTable also shows.
        ''' </summary>
        Public Overloads Sub Build()
            Build(9, 9)
        End Sub

        ''' <summary>
        ''' Cells past index 80 are ignored, and a short list leaves the later cells untouched.
        ''' </summary>
        Public Sub ApplyItems(ByVal gameData As TCollection(Of SudokuDataItem))
            For i As Integer = 0 To Math.Min(gameData.Count, 81) - 1
                SetCell(i \ 9, i Mod 9, gameData(i).Value, gameData(i).IsAnswer)
            Next
        End Sub

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                                  ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' One 3 x 3 block on screen. For example, CellSize 30 at zoom 1 gives 90, so heavy
            ' lines fall at 0, 90, 180 and 270.
            Dim block As Single = 3 * CellSize * zoom
            ' The offsets are subtracted after scaling, so they are measured in zoomed pixels.
            Dim x As Single = Left * zoom - offsetLeft, y As Single = Top * zoom - offsetTop
            ' The pen is 3 wide up to zoom 1 and 3 * zoom above that. Drawing after MyBase.Draw
            ' puts the heavy lines on top of the ordinary grid lines.
            Using pen As New Pen(Color, 3 * Math.Max(1.0F, zoom))
                ' Four lines in each direction: two block dividers plus the outer border on both
                ' sides.
                For i As Integer = 0 To 3
                    graphics.DrawLine(pen, x + i * block, y, x + i * block, y + 3 * block)
                    graphics.DrawLine(pen, x, y + i * block, x + 3 * block, y + i * block)
                Next
            End Using
        End Sub
    End Class

#End Region

#Region "Secret Trails"

    ''' <summary>
    ''' The grid of numbers with the total below its bottom-right cell and the start cell shaded;
    ''' the key draws the trail through the cells.
    ''' </summary>
    Public Class SecretTrailsTable
        Inherits CellGrid

        ''' <summary>
        ''' Holds cell indexes of the value grid in trail order. It starts as an empty array so
        ''' Draw's length check can run before ApplyValues.
        ''' </summary>
        Private m_trail As Integer() = New Integer() {}

        ''' <summary>
        ''' Any trail size other than FourXFour gives a 3 x 3 grid.
        ''' </summary>
        Private Shared Function GetSize(ByVal valueSet As SecretTrailsValueSet) As Integer
            Return If(valueSet.TrailSize = SecretTrailsTrailSizeEnumeration.FourXFour, 4, 3)
        End Function

        ''' <summary>
        ''' Builds one more row than columns to hold the total. For size 3: four rows by three
        ''' columns, values 0 to 8 in rows 0 to 2, row 3 columns 0 and 1 blank, and the bold total
        ''' in row 3, column 2.
        ''' </summary>
        Public Sub ApplyValues(ByVal valueSet As SecretTrailsValueSet)
            Dim size As Integer = GetSize(valueSet)
            Build(size + 1, size)
            m_trail = valueSet.AcquireTrail()
            For i As Integer = 0 To size * size - 1
                SetCell(i \ size, i Mod size, Utilities.NumberToCurrentCultureFormat(valueSet.Values(i)), False)
            Next
            For c As Integer = 0 To size - 2
                Cell(size, c).Blank = True
            Next
            SetCell(size, size - 1, Utilities.NumberToCurrentCultureFormat(valueSet.Solution), False)
            Cell(size, size - 1).Bold = True
            ' Shades the first trail cell. For size 3, a trail starting at 4 shades row 1, column
            ' 1.
            If m_trail IsNot Nothing AndAlso m_trail.Length > 0 Then Cell(m_trail(0) \ size, m_trail(0) Mod size).Shaded = True
        End Sub

        Public Overloads Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal valueSet As SecretTrailsValueSet)
            MyBase.Refresh(font, color, keyColor, cellSize)
        End Sub

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                                  ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The trail is key-only, and a line needs at least two points.
            If Not drawKey OrElse m_trail Is Nothing OrElse m_trail.Length < 2 Then Return
            Dim points(m_trail.Length - 1) As PointF
            For i As Integer = 0 To m_trail.Length - 1
                ' Columns equals size after ApplyValues, so the same index split as in ApplyValues
                ' is used. For example, in a 4 x 4 grid index 6 becomes row 1, column 2.
                points(i) = CellCenter(m_trail(i) \ Columns, m_trail(i) Mod Columns, offsetLeft, offsetTop, zoom)
            Next
            Using pen As New Pen(KeyColor, 3 * Math.Max(1.0F, zoom))
                graphics.DrawLines(pen, points)
            End Using
        End Sub

        Public Overrides Function Clone() As Object
            Dim table As SecretTrailsTable = CType(MyBase.Clone(), SecretTrailsTable)
            ' An Integer array clone copies the values, so the two tables' trails are independent.
            table.m_trail = CType(m_trail.Clone(), Integer())
            Return table
        End Function
    End Class

#End Region

#Region "Diamond Math"

    ''' <summary>
    ''' A diamond cut in four by an X: the two numbers left and right, their product at the top
    ''' and their sum at the bottom. The task says which pair is given and which is the answer.
    ''' </summary>
    Public Class DiamondMathTable
        Implements ICloneable

        ''' <summary>
        ''' m_texts, m_answers and the centres in Draw all share the order left, right, top, bottom.
        ''' </summary>
        Private m_texts As String() = New String(3) {}
        Private m_answers As Boolean() = New Boolean(3) {}
        Private m_font As Font
        Private m_color As Color = Color.Black
        Private m_keyColor As Color = Color.Red

        Public Property Left As Integer
        Public Property Top As Integer
        ''' <summary>
        ''' Stays 150 until Refresh sets it to diamondSize.
        ''' </summary>
        Public Property Width As Integer = 150
        Public Property Height As Integer = 150

        ''' <summary>Order: left, right, top, bottom.</summary>
        Public Sub ApplyValues(ByVal valueSet As DiamondMathValueSet)
            ' For values 3 and 5 the texts are "3", "5", "15" and "8".
            m_texts = New String() {Utilities.NumberToCurrentCultureFormat(valueSet.FirstValue), Utilities.NumberToCurrentCultureFormat(valueSet.SecondValue),
                                    Utilities.NumberToCurrentCultureFormat(valueSet.Product), Utilities.NumberToCurrentCultureFormat(valueSet.Sum)}
            ' With SumProductToAddendsFactors the left and right numbers are the answers; with any
            ' other task the top and bottom are.
            Dim findPair As Boolean = (valueSet.Task = DiamondMathTaskType.SumProductToAddendsFactors)
            m_answers = New Boolean() {findPair, findPair, Not findPair, Not findPair}
        End Sub

        ''' <summary>
        ''' Keeps a reference to the font rather than a copy. Without a font, Draw outlines the
        ''' diamond but writes no numbers.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal diamondSize As Integer, ByVal valueSet As DiamondMathValueSet)
            m_font = font
            m_color = color
            m_keyColor = keyColor
            Width = diamondSize
            Height = diamondSize
        End Sub

        ''' <summary>
        ''' Only the stored colour changes; it takes effect on the next Draw.
        ''' </summary>
        Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
            m_keyColor = keyColor
        End Sub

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

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Dim x As Single = Left * zoom - offsetLeft, y As Single = Top * zoom - offsetTop
            Dim w As Single = Width * zoom, h As Single = Height * zoom
            ' The corners sit at the midpoints of the bounding box edges, in the order top, right,
            ' bottom, left.
            Dim corners As PointF() = {New PointF(x + w / 2, y), New PointF(x + w, y + h / 2), New PointF(x + w / 2, y + h), New PointF(x, y + h / 2)}
            Using pen As New Pen(m_color, Math.Max(1.0F, zoom))
                graphics.DrawPolygon(pen, corners)
                ' The quarter points are midpoints of the diamond's edges, so the two lines form
                ' the X that cuts it into four parts.
                graphics.DrawLine(pen, x + w / 4, y + h / 4, x + 3 * w / 4, y + 3 * h / 4)
                graphics.DrawLine(pen, x + 3 * w / 4, y + h / 4, x + w / 4, y + 3 * h / 4)
            End Using
            If m_font Is Nothing Then Return
            ' Centres of the four parts: left, right, top, bottom.
            Dim centres As PointF() = {New PointF(x + w / 4, y + h / 2), New PointF(x + 3 * w / 4, y + h / 2), New PointF(x + w / 2, y + h / 4), New PointF(x + w / 2, y + 3 * h / 4)}
            ' A zoom-scaled copy of the font is made for each draw and disposed at the end.
            Using font As New Font(m_font.FontFamily, m_font.Size * zoom, m_font.Style, m_font.Unit), format As New StringFormat(StringFormat.GenericDefault)
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                For i As Integer = 0 To 3
                    ' Answer parts are skipped unless the key is drawn, and then they appear in
                    ' the key colour.
                    If m_answers(i) AndAlso Not drawKey Then Continue For
                    Using brush As New SolidBrush(If(m_answers(i), m_keyColor, m_color))
                        graphics.DrawString(m_texts(i), font, brush, centres(i), format)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The two arrays are copied so the clone can be given new values; the font reference is
        ''' still shared.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim table As DiamondMathTable = CType(MemberwiseClone(), DiamondMathTable)
            table.m_texts = CType(m_texts.Clone(), String())
            table.m_answers = CType(m_answers.Clone(), Boolean())
            Return table
        End Function
    End Class

#End Region

#Region "Magic Stars"

    ''' <summary>
    ''' A six-pointed star with a number in a circle at each point (outer ring) and at each inner
    ''' corner (inner ring); line k runs outer k, inner k, inner k + 1, outer k + 2. Numbers that
    ''' are clues are shown, the others are answers.
    ''' </summary>
    Public Class MagicStar
        Implements ICloneable

        ''' <summary>
        ''' Refresh replaces both rings with the caller's collections, so later changes to those
        ''' collections show up in the star.
        ''' </summary>
        Private m_inner As New TCollection(Of MagicStarNumber)
        Private m_outer As New TCollection(Of MagicStarNumber)
        Private m_font As Font
        Private m_color As Color = Color.Black
        Private m_keyColor As Color = Color.Red
        Private m_text As String = String.Empty

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer = 200
        Public Property Height As Integer = 200

        ''' <summary>
        ''' After Refresh these are the caller's ring collections, so clearing them here also
        ''' empties those collections.
        ''' </summary>
        Public Sub Build()
            m_inner.Clear()
            m_outer.Clear()
        End Sub

        ''' <summary>
        ''' Width and Height both take starSize, keeping the star square.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal starSize As Integer, ByVal text As String,
                           ByVal innerRingValues As TCollection(Of MagicStarNumber), ByVal outerRingValues As TCollection(Of MagicStarNumber))
            m_font = font
            m_color = color
            m_keyColor = keyColor
            m_text = text
            m_inner = innerRingValues
            m_outer = outerRingValues
            Width = starSize
            Height = starSize
        End Sub

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            m_keyColor = keyColor
        End Sub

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

        ''' <summary>
        ''' Angles are in degrees. Screen y grows downward, so angles run clockwise and -90 gives
        ''' the point directly above the centre.
        ''' </summary>
        Private Shared Function GetPoint(ByVal cx As Single, ByVal cy As Single, ByVal radius As Single, ByVal degrees As Double) As PointF
            Dim a As Double = degrees * Math.PI / 180
            Return New PointF(CSng(cx + radius * Math.Cos(a)), CSng(cy + radius * Math.Sin(a)))
        End Function

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' circle is the radius of each number circle. The star's radius leaves room for one
            ' circle inside the box. For example, Width 200 at zoom 1 gives circle 20 and radius
            ' 80.
            Dim circle As Single = Width * zoom / 10
            Dim radius As Single = Width * zoom / 2 - circle
            Dim cx As Single = (Left + Width / 2.0F) * zoom - offsetLeft, cy As Single = (Top + Height / 2.0F) * zoom - offsetTop
            Dim outer(5) As PointF, inner(5) As PointF
            For j As Integer = 0 To 5
                outer(j) = GetPoint(cx, cy, radius, -90 + 60 * j)
                ' Outer point j is at -90 + 60j and inner point j at -60 + 60j, halfway between
                ' outer j and outer j + 1. Radius / √3 is where the two triangles' edges cross;
                ' for radius 80 that is about 46.2.
                inner(j) = GetPoint(cx, cy, radius / CSng(Math.Sqrt(3)), -60 + 60 * j)
            Next
            Using pen As New Pen(m_color, Math.Max(1.0F, zoom)), back As New SolidBrush(Color.White)
                ' Two overlapping triangles, through the even and the odd outer points, make the
                ' six-pointed star.
                graphics.DrawPolygon(pen, New PointF() {outer(0), outer(2), outer(4)})
                graphics.DrawPolygon(pen, New PointF() {outer(1), outer(3), outer(5)})
                For j As Integer = 0 To 5
                    ' Circles are drawn over the lines with a white fill. A ring holding fewer
                    ' than six numbers leaves the extra circles empty.
                    DrawNumber(graphics, pen, back, outer(j), circle, If(j < m_outer.Count, m_outer(j), Nothing), zoom, drawKey)
                    DrawNumber(graphics, pen, back, inner(j), circle, If(j < m_inner.Count, m_inner(j), Nothing), zoom, drawKey)
                Next
            End Using
        End Sub

        Private Sub DrawNumber(ByVal graphics As Graphics, ByVal pen As Pen, ByVal back As Brush, ByVal centre As PointF, ByVal circle As Single,
                               ByVal number As MagicStarNumber, ByVal zoom As Single, ByVal drawKey As Boolean)
            ' The bounding square of a circle of radius circle. For example, 20 gives a 40 x 40
            ' square.
            Dim rect As New RectangleF(centre.X - circle, centre.Y - circle, 2 * circle, 2 * circle)
            graphics.FillEllipse(back, rect)
            graphics.DrawEllipse(pen, rect)
            ' Hints are always drawn in the main colour; other numbers appear only with the key,
            ' in the key colour.
            If number Is Nothing OrElse m_font Is Nothing OrElse (Not number.IsHint AndAlso Not drawKey) Then Return
            Using font As New Font(m_font.FontFamily, m_font.Size * zoom, m_font.Style, m_font.Unit), format As New StringFormat(StringFormat.GenericDefault),
                  brush As New SolidBrush(If(number.IsHint, m_color, m_keyColor))
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                graphics.DrawString(number.Value.ToString(CultureInfo.CurrentCulture), font, brush, rect, format)
            End Using
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim star As MagicStar = CType(MemberwiseClone(), MagicStar)
            ' Each ring is replaced by its own clone, so the two stars do not hold the same
            ' collection objects.
            star.m_inner = CType(m_inner.Clone, TCollection(Of MagicStarNumber))
            star.m_outer = CType(m_outer.Clone, TCollection(Of MagicStarNumber))
            Return star
        End Function
    End Class

#End Region

End Namespace
