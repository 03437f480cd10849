Imports System.Drawing.Drawing2D

Namespace GraphPaper

    ''' <summary>
    ''' Blank graph paper of columns x rows squares, GraphSize across its longer side. The bar and
    ''' line papers number (or letter) the horizontal and vertical axes from a start point by an
    ''' increment, in either order; MirrorCoordinates repeats the labels on the top and right sides.
    ''' </summary>
    Public MustInherit Class GraphPaperGrid
        Implements ICloneable

        ''' <summary>
        ''' The grid defaults to 10 by 10 squares. CellSize is set from the graph size by the
        ''' derived Refresh methods.
        ''' </summary>
        Protected Columns As Integer = 10
        Protected Rows As Integer = 10
        Protected CellSize As Integer = 20
        Protected GraphFont As Font
        Protected GraphColor As Color = Color.Black
        Protected LineColor As Color = Color.Gray
        Protected LineStyle As GraphingLineStyleEnumeration = GraphingLineStyleEnumeration.Solid
        Private m_keyColor As Color = Color.Red

        Public Property Left As Integer
        Public Property Top As Integer

        ''' <summary>
        ''' Clamps both counts to at least 1, which keeps the CellSize division in Refresh from
        ''' dividing by zero. It must run before Refresh, since the cell size is derived from these
        ''' counts.
        ''' </summary>
        Public Sub Build(ByVal columns As Integer, ByVal rows As Integer)
            Me.Columns = Math.Max(1, columns)
            Me.Rows = Math.Max(1, rows)
        End Sub

        ''' <summary>Room left of and below the squares for the labels (and above/right of them when mirrored).</summary>
        Protected Overridable ReadOnly Property Margin As Integer
            Get
                ' Without a font no labels are drawn, but a fixed 20 is still reserved.
                Return If(GraphFont Is Nothing, 20, GraphFont.Height + 6)
            End Get
        End Property

        ''' <summary>
        ''' The room above and to the right of the squares. It is 0 here, so labels go only to the
        ''' left and below.
        ''' </summary>
        Protected Overridable ReadOnly Property FarMargin As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' With Margin 20, 10 columns of 20 and FarMargin 0, this gives 20 + 200 + 0 + 1 = 221.
        ''' </summary>
        Public ReadOnly Property Width As Integer
            Get
                Return Margin + Columns * CellSize + FarMargin + 1
            End Get
        End Property

        ''' <summary>
        ''' The far margin sits above the squares and the margin below them, matching where the
        ''' labels are drawn.
        ''' </summary>
        Public ReadOnly Property Height As Integer
            Get
                Return FarMargin + Rows * CellSize + Margin + 1
            End Get
        End Property

        ''' <summary>
        ''' The squares begin after the label margin on the left but after the far margin at the
        ''' top, since the main labels go left and below.
        ''' </summary>
        Protected ReadOnly Property GridLeft As Integer
            Get
                Return Left + Margin
            End Get
        End Property

        Protected ReadOnly Property GridTop As Integer
            Get
                Return Top + FarMargin
            End Get
        End Property

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            m_keyColor = keyColor
        End Sub

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        ''' <summary>
        ''' Only the origin moves. Everything is computed from Left and Top at draw time, so no
        ''' stored positions need shifting.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            ' x0 and y0 are the grid's top-left corner on the surface: model coordinates times
            ' zoom, less the scroll offsets. size is one square at this zoom.
            Dim x0 As Single = GridLeft * zoom - offsetLeft, y0 As Single = GridTop * zoom - offsetTop, size As Single = CellSize * zoom
            Using pen As New Pen(LineColor, Math.Max(1.0F, zoom))
                If LineStyle = GraphingLineStyleEnumeration.Dots Then pen.DashStyle = DashStyle.Dot
                ' Columns + 1 vertical lines and Rows + 1 horizontal lines close the border; 10
                ' columns take 11 lines.
                For c As Integer = 0 To Columns
                    graphics.DrawLine(pen, x0 + c * size, y0, x0 + c * size, y0 + Rows * size)
                Next
                For r As Integer = 0 To Rows
                    graphics.DrawLine(pen, x0, y0 + r * size, x0 + Columns * size, y0 + r * size)
                Next
            End Using
            ' Without a font no labels are drawn, and for XYGraph that also means no axes.
            If GraphFont Is Nothing Then Return
            ' The font is rebuilt at the zoomed size so labels scale with the squares. The centred
            ' format is the default the derived classes start from, and all three objects are
            ' disposed when labelling ends.
            Using font As New Font(GraphFont.FontFamily, GraphFont.Size * zoom, GraphFont.Style, GraphFont.Unit), brush As New SolidBrush(GraphColor),
                  format As New StringFormat(StringFormat.GenericDefault)
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                DrawLabels(graphics, font, brush, format, x0, y0, size, zoom)
            End Using
        End Sub

        Protected MustOverride Sub DrawLabels(ByVal graphics As Graphics, ByVal font As Font, ByVal brush As Brush, ByVal format As StringFormat,
                                             ByVal x0 As Single, ByVal y0 As Single, ByVal size As Single, ByVal zoom As Single)

        ''' <summary>
        ''' This is a shallow copy, so the clone refers to the same GraphFont object.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>Graph paper with labelled axes, shared by the bar and line papers.</summary>
    Public MustInherit Class LabelledGraphPaper
        Inherits GraphPaperGrid

        ''' <summary>
        ''' Per-axis settings that Refresh copies in and that Margin and DrawLabels read.
        ''' </summary>
        Private m_mirror As Boolean
        Private m_horizontalVisible As Boolean = True
        Private m_horizontalStyle As GraphingCoordinateStyleEnumeration
        Private m_horizontalOrder As GraphingOrderEnumeration
        Private m_horizontalStart As Integer
        Private m_horizontalIncrement As Integer = 1
        Private m_verticalVisible As Boolean = True
        Private m_verticalStyle As GraphingCoordinateStyleEnumeration
        Private m_verticalOrder As GraphingOrderEnumeration
        Private m_verticalStart As Integer
        Private m_verticalIncrement As Integer = 1

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer,
                           ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration,
                           ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer,
                           ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration,
                           ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer,
                           ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            GraphFont = font
            GraphColor = color
            RefreshKeyColor(keyColor)
            m_mirror = mirrorCoordinates
            ' Build should run first. The cell size is graphSize divided by the longer side, so
            ' 300 over 12 columns and 8 rows gives 25. It never falls below 5, so 300 over 100
            ' squares still gives 5.
            CellSize = Math.Max(5, graphSize \ Math.Max(Columns, Rows))
            m_horizontalVisible = horizontalVisible
            m_horizontalStyle = horizontalStyle
            m_horizontalOrder = horizontalOrder
            m_horizontalStart = horizontalStartPoint
            m_horizontalIncrement = horizontalIncrement
            m_verticalVisible = verticalVisible
            m_verticalStyle = verticalStyle
            m_verticalOrder = verticalOrder
            m_verticalStart = verticalStartPoint
            m_verticalIncrement = verticalIncrement
            LineStyle = graphLineStyle
            LineColor = graphLineColor
        End Sub

        Protected Overrides ReadOnly Property Margin As Integer
            Get
                If GraphFont Is Nothing Then Return 20
                ' Makes the margin wide enough for the font height or for the vertical label at
                ' index max(Columns, Rows), whichever is larger, plus 6. For example, start 0,
                ' increment 10 and 10 squares measure "100".
                Return Math.Max(GraphFont.Height + 6, Utilities.GetStringWidth(Label(Math.Max(Columns, Rows), m_verticalStyle, m_verticalStart, m_verticalIncrement), GraphFont) + 6)
            End Get
        End Property

        Protected Overrides ReadOnly Property FarMargin As Integer
            Get
                ' Mirroring reserves the same room on the far sides for the repeated labels.
                Return If(m_mirror, Margin, 0)
            End Get
        End Property

        ''' <summary>Label number i (0 based) of an axis: start + i * increment, or the letter of that number.</summary>
        Protected Shared Function Label(ByVal index As Integer, ByVal style As GraphingCoordinateStyleEnumeration, ByVal start As Integer, ByVal increment As Integer) As String
            ' For example, start 5, increment 2 and index 3 give 11. Letters are used only for
            ' values above 0; any other value gives an empty label. Numbers follow the current
            ' culture.
            Dim value As Integer = start + index * increment
            If style = GraphingCoordinateStyleEnumeration.Letters Then Return If(value > 0, MyMath.Utilities.GetLetterForNumber(value), String.Empty)
            Return value.ToString(Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>Number of label positions along an axis of n squares.</summary>
        Protected MustOverride Function Positions(ByVal squares As Integer) As Integer

        ''' <summary>Offset of label position i from the axis start, in squares.</summary>
        Protected MustOverride Function PositionOffset(ByVal index As Integer) As Single

        Protected Overrides Sub DrawLabels(ByVal graphics As Graphics, ByVal font As Font, ByVal brush As Brush, ByVal format As StringFormat,
                                           ByVal x0 As Single, ByVal y0 As Single, ByVal size As Single, ByVal zoom As Single)
            ' The margin is scaled to match the zoomed squares and font.
            Dim margin As Single = Me.Margin * zoom
            If m_horizontalVisible Then
                Dim count As Integer = Positions(Columns)
                For i As Integer = 0 To count - 1
                    ' Descending reverses only the text, not the positions: a line graph of 4
                    ' columns with start 0 and increment 1 reads 4, 3, 2, 1, 0 from left to right.
                    Dim k As Integer = If(m_horizontalOrder = GraphingOrderEnumeration.Descending, count - 1 - i, i)
                    Dim text As String = Label(k, m_horizontalStyle, m_horizontalStart, m_horizontalIncrement)
                    Dim x As Single = x0 + PositionOffset(i) * size
                    ' Each label is centred in a box two squares wide around its position and one
                    ' margin tall, just below the grid. The mirrored copy fills the same box above
                    ' the grid.
                    graphics.DrawString(text, font, brush, New RectangleF(x - size, y0 + Rows * size, 2 * size, margin), format)
                    If m_mirror Then graphics.DrawString(text, font, brush, New RectangleF(x - size, y0 - margin, 2 * size, margin), format)
                Next
            End If
            If m_verticalVisible Then
                Dim count As Integer = Positions(Rows)
                For i As Integer = 0 To count - 1
                    Dim k As Integer = If(m_verticalOrder = GraphingOrderEnumeration.Descending, count - 1 - i, i)
                    Dim text As String = Label(k, m_verticalStyle, m_verticalStart, m_verticalIncrement)
                    ' Vertical positions are measured up from the bottom edge, so label 0 sits at
                    ' the bottom. Its box is one margin wide, left of the grid (right of it when
                    ' mirrored), and two squares tall.
                    Dim y As Single = y0 + Rows * size - PositionOffset(i) * size
                    graphics.DrawString(text, font, brush, New RectangleF(x0 - margin, y - size, margin, 2 * size), format)
                    If m_mirror Then graphics.DrawString(text, font, brush, New RectangleF(x0 + Columns * size, y - size, margin, 2 * size), format)
                Next
            End If
        End Sub
    End Class

    ''' <summary>Bar graph paper: the labels sit under the middle of each square.</summary>
    Public Class BarGraph
        Inherits LabelledGraphPaper

        ''' <summary>
        ''' Gives one label per square, centred in it: 10 squares give labels at 0.5 through 9.5.
        ''' </summary>
        Protected Overrides Function Positions(ByVal squares As Integer) As Integer
            Return squares
        End Function

        Protected Overrides Function PositionOffset(ByVal index As Integer) As Single
            Return index + 0.5F
        End Function
    End Class

    ''' <summary>Line graph paper: the labels sit at the grid lines.</summary>
    Public Class LineGraph
        Inherits LabelledGraphPaper

        ''' <summary>
        ''' Gives one label per grid line: 10 squares give 11 labels, at 0 through 10.
        ''' </summary>
        Protected Overrides Function Positions(ByVal squares As Integer) As Integer
            Return squares + 1
        End Function

        Protected Overrides Function PositionOffset(ByVal index As Integer) As Single
            Return index
        End Function
    End Class

    ''' <summary>Four-quadrant graph paper: two axes through the middle, numbered by the increment either side of 0.</summary>
    Public Class XYGraph
        Inherits GraphPaperGrid

        Private m_horizontalVisible As Boolean = True
        Private m_horizontalIncrement As Integer = 1
        Private m_verticalVisible As Boolean = True
        Private m_verticalIncrement As Integer = 1

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphSize As Integer,
                           ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer,
                           ByVal verticalVisible As Boolean, ByVal verticalIncrement As Integer,
                           ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            GraphFont = font
            GraphColor = color
            RefreshKeyColor(keyColor)
            ' There is no mirroring here, so the far margin stays 0 and the base Margin from the
            ' font height applies. The cell size follows the same rule as for the labelled papers.
            CellSize = Math.Max(5, graphSize \ Math.Max(Columns, Rows))
            m_horizontalVisible = horizontalVisible
            m_horizontalIncrement = horizontalIncrement
            m_verticalVisible = verticalVisible
            m_verticalIncrement = verticalIncrement
            LineStyle = graphLineStyle
            LineColor = graphLineColor
        End Sub

        Protected Overrides Sub DrawLabels(ByVal graphics As Graphics, ByVal font As Font, ByVal brush As Brush, ByVal format As StringFormat,
                                           ByVal x0 As Single, ByVal y0 As Single, ByVal size As Single, ByVal zoom As Single)
            Dim originColumn As Integer = Columns \ 2, originRow As Integer = Rows \ 2
            Dim ox As Single = x0 + originColumn * size, oy As Single = y0 + originRow * size
            ' The axes use the label colour and twice the grid pen width, so they stand out over
            ' the grid lines.
            Using pen As New Pen(GraphColor, 2 * Math.Max(1.0F, zoom))
                graphics.DrawLine(pen, x0, oy, x0 + Columns * size, oy)
                graphics.DrawLine(pen, ox, y0, ox, y0 + Rows * size)
            End Using
            ' Each number stands in the square beside its grid line on the side toward the origin, so
            ' no line runs through it and the end numbers stay inside the border: the negative x
            ' numbers below the x axis and the positive ones above it, the positive y numbers left of
            ' the y axis and the negative ones right of it, so that no two share a square.
            If m_horizontalVisible Then
                For c As Integer = 0 To Columns
                    If c = originColumn Then Continue For
                    ' Near, Near puts the text below and to the right of its anchor point, and
                    ' Far, Far puts it above and to the left. The format belongs to Draw, so these
                    ' changes end with that call.
                    format.Alignment = If(c < originColumn, StringAlignment.Near, StringAlignment.Far)
                    format.LineAlignment = format.Alignment
                    ' d moves the anchor 2 zoomed units away from the line crossing, in the
                    ' direction the text extends.
                    Dim d As Single = If(c < originColumn, 2, -2) * zoom
                    ' The value is (c - originColumn) × increment; with 10 columns and increment 2
                    ' the labels run from -10 at c = 0 to 10 at c = 10.
                    graphics.DrawString(((c - originColumn) * m_horizontalIncrement).ToString(Globalization.CultureInfo.CurrentCulture), font, brush, x0 + c * size + d, oy + d, format)
                Next
            End If
            If m_verticalVisible Then
                For r As Integer = 0 To Rows
                    If r = originRow Then Continue For
                    ' Above the origin the text hangs down and to the left of its anchor; below
                    ' it, the text sits up and to the right.
                    format.Alignment = If(r < originRow, StringAlignment.Far, StringAlignment.Near)
                    format.LineAlignment = If(r < originRow, StringAlignment.Near, StringAlignment.Far)
                    Dim d As Single = If(r < originRow, 2, -2) * zoom
                    ' Rows count downward, so originRow - r flips the sign: 10 rows give 5 at the
                    ' top and -5 at the bottom. Using ox - d moves the anchor left for the upper
                    ' numbers and right for the lower ones.
                    graphics.DrawString(((originRow - r) * m_verticalIncrement).ToString(Globalization.CultureInfo.CurrentCulture), font, brush, ox - d, y0 + r * size + d, format)
                Next
            End If
        End Sub
    End Class

End Namespace
