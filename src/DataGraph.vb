Imports System.Drawing.Drawing2D

''' <summary>
''' The chart of the make-a-graph activities: a title, a vertical scale from ScaleStart to
''' ScaleEnd over GridLines horizontal lines, one category per value along the bottom and the
''' axis titles. The data (bars or a line) are the answer and are drawn only with the key.
''' </summary>
Public MustInherit Class DataGraph
    Implements ICloneable

    ''' <summary>
    ''' Category names along the bottom axis. Their count sets CategoryWidth, and their measured
    ''' widths decide NamesHeight. SetData stores the caller's list itself, so the list is shared
    ''' until Clone copies it.
    ''' </summary>
    Protected Names As New List(Of String)
    Protected Values As New List(Of Integer)
    ''' <summary>
    ''' Number of horizontal grid lines, counting the bottom and top ones. SetData keeps it at 2 or
    ''' more, because Draw divides by m_gridLines - 1.
    ''' </summary>
    Private m_gridLines As Integer = 3
    Private m_scaleStart As Integer
    ''' <summary>
    ''' With m_scaleStart this gives the value range. SetData keeps the end above the start, so
    ''' ValueY never divides by zero.
    ''' </summary>
    Private m_scaleEnd As Integer = 10
    ''' <summary>
    ''' Nothing until Refresh supplies a font. Until then all text is skipped, and layout uses a
    ''' text height of 16 with no width for the scale labels.
    ''' </summary>
    Private m_font As Font
    Private m_color As Color = Color.Black
    ''' <summary>
    ''' Subclasses read it through KeyColor, and ApplyKeyColorChange can change it on its own.
    ''' </summary>
    Private m_keyColor As Color = Color.Red
    Private m_backColor As Color = Color.White
    Private m_lineColor As Color = Color.Gray
    Private m_title As String = String.Empty
    Private m_yTitle As String = String.Empty
    Private m_xTitle As String = String.Empty

    ''' <summary>
    ''' Position and size are in sheet units. Draw multiplies them by zoom and then subtracts the
    ''' scroll offsets.
    ''' </summary>
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer = 400
    Public Property Height As Integer = 300

    ''' <summary>
    ''' Clamps the inputs: fewer than 2 grid lines becomes 2, and an end not above the start becomes
    ''' start + 1. For example, start 5 and end 3 give the range 5 to 6.
    ''' </summary>
    Protected Sub SetData(ByVal names As List(Of String), ByVal values As List(Of Integer), ByVal gridLines As Integer, ByVal scaleStart As Integer, ByVal scaleEnd As Integer)
        Me.Names = names
        Me.Values = values
        m_gridLines = Math.Max(2, gridLines)
        m_scaleStart = scaleStart
        m_scaleEnd = If(scaleEnd > scaleStart, scaleEnd, scaleStart + 1)
    End Sub

    ''' <summary>
    ''' Copies the style and size settings. Null titles become empty strings, so the Length check in
    ''' Draw cannot fail on them.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphWidth As Integer, ByVal graphHeight As Integer,
                       ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String, ByVal graphBackgroundColor As Color, ByVal graphLineColor As Color)
        m_font = font
        m_color = color
        m_keyColor = keyColor
        Width = graphWidth
        Height = graphHeight
        m_title = If(graphTitle, String.Empty)
        m_yTitle = If(yAxisTitle, String.Empty)
        m_xTitle = If(xAxisTitle, String.Empty)
        m_backColor = graphBackgroundColor
        m_lineColor = graphLineColor
    End Sub

    Private ReadOnly Property TextHeight As Integer
        Get
            ' With no font, the layout assumes a text height of 16.
            Return If(m_font Is Nothing, 16, m_font.Height)
        End Get
    End Property

    ''' <summary>Top of the plotting area (below the title).</summary>
    Public ReadOnly Property GridTop As Integer
        Get
            ' Leaves two text heights above the grid, and Draw fits the title into 1.5 of them.
            Return Top + 2 * TextHeight
        End Get
    End Property

    Protected ReadOnly Property GridLeft As Integer
        Get
            Dim scaleWidth As Integer = 0
            ' The left margin holds one text height for the turned y-axis title, the wider of the
            ' start and end scale labels, and an 8-unit gap. Only the start and end values are
            ' measured.
            If m_font IsNot Nothing Then scaleWidth = Math.Max(Utilities.GetStringWidth(m_scaleStart.ToString(), m_font), Utilities.GetStringWidth(m_scaleEnd.ToString(), m_font))
            Return Left + TextHeight + scaleWidth + 8
        End Get
    End Property

    Protected ReadOnly Property GridBottom As Integer
        Get
            ' The x-axis title line, the room for the names and a 4-unit gap come off the bottom.
            ' With Top 0, Height 300, text height 16 and names on one line, the grid ends at 300 -
            ' 16 - 16 - 4 = 264.
            Return Top + Height - TextHeight - NamesHeight - 4
        End Get
    End Property

    ''' <summary>Room under the axis for the names: a line, or the widest name when names too wide to stand side by side are turned up.</summary>
    Private ReadOnly Property NamesHeight As Integer
        Get
            Dim widest As Integer = 0
            ' The Count check is needed because Max throws on an empty sequence.
            If m_font IsNot Nothing AndAlso Names.Count > 0 Then widest = Names.Max(Function(name) Utilities.GetStringWidth(name, m_font))
            ' If any name is wider than its category slot, the room becomes the widest name's
            ' width, because Draw then turns the names upright. Otherwise the room is one line.
            Return If(widest > CategoryWidth, widest, TextHeight)
        End Get
    End Property

    Protected ReadOnly Property GridRight As Integer
        Get
            ' The grid runs to the chart's right edge with no margin.
            Return Left + Width
        End Get
    End Property

    ''' <summary>Sheet y of a value on the scale.</summary>
    Protected Function ValueY(ByVal value As Decimal) As Single
        ' Maps a scale value linearly to sheet y, with larger values placed higher. With a grid
        ' from 40 to 240 and a scale of 0 to 10, the value 5 gives 240 - 5 * 200 / 10 = 140.
        ' Values outside the scale fall outside the grid.
        Return CSng(GridBottom - (value - m_scaleStart) * (GridBottom - GridTop) / (m_scaleEnd - m_scaleStart))
    End Function

    ''' <summary>Sheet x of the centre of category i.</summary>
    Protected Function CategoryX(ByVal index As Integer) As Single
        ' Centres each category in its slot. With GridLeft 50 and slots 100 wide, category 0 sits
        ' at 100 and category 1 at 200.
        Return GridLeft + (index + 0.5F) * CategoryWidth
    End Function

    Protected ReadOnly Property CategoryWidth As Single
        Get
            ' Splits the grid width equally among the names. Max(1, …) stops an empty list from
            ' dividing by zero.
            Return CSng(GridRight - GridLeft) / Math.Max(1, Names.Count)
        End Get
    End Property

    Protected ReadOnly Property KeyColor As Color
        Get
            Return m_keyColor
        End Get
    End Property

    ''' <summary>
    ''' Changes only the key color and leaves the other Refresh settings as they are.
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

    ''' <summary>
    ''' Moves the chart by a relative amount, unlike SetLocationLeft, which sets an absolute
    ''' position.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top += topAdjustment
    End Sub

    ''' <summary>Draws the data (key only), in sheet units scaled by the caller's transform.</summary>
    Protected MustOverride Sub DrawData(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)

    ''' <summary>
    ''' Converts sheet units to screen units by scaling with zoom and then subtracting the offset.
    ''' Draw uses the same formula inline for single coordinates.
    ''' </summary>
    Protected Shared Function ToScreen(ByVal x As Single, ByVal y As Single, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer) As PointF
        Return New PointF(x * zoom - offsetLeft, y * zoom - offsetTop)
    End Function

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                    ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' The grid's corners in screen units. Every element drawn below is placed from these two
        ' points.
        Dim topLeft As PointF = ToScreen(GridLeft, GridTop, zoom, offsetLeft, offsetTop)
        Dim bottomRight As PointF = ToScreen(GridRight, GridBottom, zoom, offsetLeft, offsetTop)
        ' Pens grow with zoom but never go below 1. The axes are drawn twice as wide as the grid
        ' lines.
        Using back As New SolidBrush(m_backColor), linePen As New Pen(m_lineColor, Math.Max(1.0F, zoom)), axisPen As New Pen(m_color, 2 * Math.Max(1.0F, zoom))
            graphics.FillRectangle(back, topLeft.X, topLeft.Y, bottomRight.X - topLeft.X, bottomRight.Y - topLeft.Y)
            For i As Integer = 0 To m_gridLines - 1
                ' Spreads the lines evenly so the first is at the scale start and the last at the
                ' scale end. With a scale of 0 to 10 and 3 lines, the values are 0, 5 and 10.
                ' Decimal keeps fractions such as 10 / 3.
                Dim value As Decimal = m_scaleStart + CDec(m_scaleEnd - m_scaleStart) * i / (m_gridLines - 1)
                Dim y As Single = ValueY(value) * zoom - offsetTop
                graphics.DrawLine(linePen, topLeft.X, y, bottomRight.X, y)
                ' The rounded value is right-aligned in the strip that runs from the y-title
                ' column to 4 units left of the grid. Its box is two text heights tall, so the
                ' label is centred on its line.
                DrawText(graphics, Utilities.NumberToCurrentCultureFormat(Math.Round(value, 1)), New RectangleF(Left * zoom - offsetLeft + TextHeight * zoom, y - TextHeight * zoom, topLeft.X - (Left + TextHeight + 4) * zoom + offsetLeft, 2 * TextHeight * zoom), StringAlignment.Far, zoom, False)
            Next
            graphics.DrawLine(axisPen, topLeft.X, topLeft.Y, topLeft.X, bottomRight.Y)
            graphics.DrawLine(axisPen, topLeft.X, bottomRight.Y, bottomRight.X, bottomRight.Y)
        End Using
        Dim nameRoom As Integer = NamesHeight
        For i As Integer = 0 To Names.Count - 1
            Dim x As Single = CategoryX(i) * zoom - offsetLeft
            ' When the name room is a single line, names are drawn level and centred under their
            ' categories.
            If nameRoom = TextHeight Then
                DrawText(graphics, Names(i), New RectangleF(x - CategoryWidth * zoom / 2, bottomRight.Y + 2 * zoom, CategoryWidth * zoom, TextHeight * zoom), StringAlignment.Center, zoom, False)
                Continue For
            End If
            ' Saving and restoring the graphics state keeps this rotation from affecting the next
            ' name or the titles.
            Dim turned As GraphicsState = graphics.Save()
            ' The origin moves to the category centre just below the axis. After the -90 degree
            ' turn, negative x points down the page, so the box hangs below the axis, and Far
            ' alignment puts the end of each name against the axis.
            graphics.TranslateTransform(x, bottomRight.Y + 2 * zoom)
            graphics.RotateTransform(-90)
            DrawText(graphics, Names(i), New RectangleF(-nameRoom * zoom, -CategoryWidth * zoom / 2, nameRoom * zoom, CategoryWidth * zoom), StringAlignment.Far, zoom, False)
            graphics.Restore(turned)
        Next
        ' The title is drawn bold and centred across the grid's width, in a band 1.5 text heights
        ' tall at the chart's top.
        DrawText(graphics, m_title, New RectangleF(topLeft.X, Top * zoom - offsetTop, bottomRight.X - topLeft.X, TextHeight * zoom * 1.5F), StringAlignment.Center, zoom, True)
        ' Sits below the name room plus 4 units, which matches the space GridBottom reserved.
        DrawText(graphics, m_xTitle, New RectangleF(topLeft.X, bottomRight.Y + (nameRoom + 4) * zoom, bottomRight.X - topLeft.X, TextHeight * zoom), StringAlignment.Center, zoom, False)
        If m_font IsNot Nothing AndAlso m_yTitle.Length > 0 Then
            Dim state As GraphicsState = graphics.Save()
            ' The origin moves to the chart's left edge, halfway down the grid. After the turn,
            ' the one-text-height box lies in the column GridLeft reserved, and the text reads
            ' bottom to top, centred on the grid.
            graphics.TranslateTransform(Left * zoom - offsetLeft, (topLeft.Y + bottomRight.Y) / 2)
            graphics.RotateTransform(-90)
            DrawText(graphics, m_yTitle, New RectangleF(-(bottomRight.Y - topLeft.Y) / 2, 0, bottomRight.Y - topLeft.Y, TextHeight * zoom), StringAlignment.Center, zoom, False)
            graphics.Restore(state)
        End If
        ' The data are drawn last, on top of the grid, and only when the key is requested.
        If drawKey Then DrawData(graphics, zoom, offsetLeft, offsetTop)
    End Sub

    Private Sub DrawText(ByVal graphics As Graphics, ByVal text As String, ByVal rect As RectangleF, ByVal alignment As StringAlignment, ByVal zoom As Single, ByVal bold As Boolean)
        ' A missing font or empty text draws nothing, so callers need no checks of their own.
        If m_font Is Nothing OrElse String.IsNullOrEmpty(text) Then Return
        ' A font is built on every call at the zoomed size, so text scales with the chart. Bold is
        ' added to the base style.
        Using font As New Font(m_font.FontFamily, m_font.Size * zoom, If(bold, m_font.Style Or FontStyle.Bold, m_font.Style), m_font.Unit),
              brush As New SolidBrush(m_color), format As New StringFormat(StringFormat.GenericDefault)
            format.Alignment = alignment
            format.LineAlignment = StringAlignment.Center
            ' NoWrap keeps each label on one line inside its box.
            format.FormatFlags = StringFormatFlags.NoWrap
            graphics.DrawString(text, font, brush, rect, format)
        End Using
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone shares references. The lists are replaced with copies so that editing
        ' one chart's data leaves the other unchanged, but the font stays shared.
        Dim graph As DataGraph = CType(MemberwiseClone(), DataGraph)
        graph.Names = New List(Of String)(Names)
        graph.Values = New List(Of Integer)(Values)
        Return graph
    End Function
End Class

''' <summary>The data table beside a make-a-graph chart: the title, a header row of the two axis titles and one row per value.</summary>
Public Class DataGraphTable
    Implements ICloneable

    ''' <summary>
    ''' Names and values are paired by index. Draw reads m_values(row - 1) for each name, so the
    ''' values list must hold at least as many items as the names list.
    ''' </summary>
    Private m_names As New List(Of String)
    Private m_values As New List(Of Integer)
    Private m_font As Font
    Private m_color As Color = Color.Black
    Private m_backColor As Color = Color.White
    Private m_lineColor As Color = Color.Gray
    Private m_title As String = String.Empty
    Private m_yTitle As String = String.Empty
    Private m_xTitle As String = String.Empty

    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer = 300

    Public ReadOnly Property RowHeight As Integer
        Get
            ' Adds 6 units of padding to the font height, giving 22 when there is no font.
            Return If(m_font Is Nothing, 16, m_font.Height) + 6
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            ' One header row plus one row per name, plus 1 so the bottom border fits. With 4 names
            ' and rows 26 high, the height is 5 * 26 + 1 = 131. The title drawn above Top is not
            ' counted.
            Return (m_names.Count + 1) * RowHeight + 1
        End Get
    End Property

    Protected Sub SetData(ByVal names As List(Of String), ByVal values As List(Of Integer))
        ' Stores the caller's lists themselves, so they are shared until Clone copies them.
        m_names = names
        m_values = values
    End Sub

    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal width As Integer, ByVal backgroundColor As Color, ByVal graphTitle As String,
                       ByVal yAxisTitle As String, ByVal xAxisTitle As String, ByVal lineColor As Color)
        m_font = font
        m_color = color
        Me.Width = width
        m_backColor = backgroundColor
        m_title = If(graphTitle, String.Empty)
        m_yTitle = If(yAxisTitle, String.Empty)
        m_xTitle = If(xAxisTitle, String.Empty)
        m_lineColor = lineColor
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
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' Without a font nothing is drawn at all, not even the borders.
        If m_font Is Nothing Then Return
        Dim x As Single = Left * zoom - offsetLeft, y As Single = Top * zoom - offsetTop
        ' w is half the width, giving two equal columns: names on the left and values on the
        ' right.
        Dim w As Single = Width * zoom / 2, h As Single = RowHeight * zoom
        Using font As New Font(m_font.FontFamily, m_font.Size * zoom, m_font.Style, m_font.Unit),
              bold As New Font(m_font.FontFamily, m_font.Size * zoom, m_font.Style Or FontStyle.Bold, m_font.Unit),
              brush As New SolidBrush(m_color), back As New SolidBrush(m_backColor), pen As New Pen(m_lineColor, Math.Max(1.0F, zoom)),
              format As New StringFormat(StringFormat.GenericDefault)
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            ' The title goes in a row above Top, outside the area that Height measures.
            graphics.DrawString(m_title, bold, brush, New RectangleF(x, y - h, 2 * w, h), format)
            ' Only the header row is filled with the background color.
            graphics.FillRectangle(back, x, y, 2 * w, h)
            ' Runs Count + 1 times: row 0 is the header, and row r shows name r - 1.
            For row As Integer = 0 To m_names.Count
                Dim top As Single = y + row * h
                graphics.DrawRectangle(pen, x, top, w, h)
                graphics.DrawRectangle(pen, x + w, top, w, h)
                If row = 0 Then
                    graphics.DrawString(m_xTitle, bold, brush, New RectangleF(x, top, w, h), format)
                    graphics.DrawString(m_yTitle, bold, brush, New RectangleF(x + w, top, w, h), format)
                Else
                    graphics.DrawString(m_names(row - 1), font, brush, New RectangleF(x, top, w, h), format)
                    graphics.DrawString(Utilities.NumberToCurrentCultureFormat(m_values(row - 1)), font, brush, New RectangleF(x + w, top, w, h), format)
                End If
            Next
        End Using
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy gets its own lists, while the font stays shared.
        Dim table As DataGraphTable = CType(MemberwiseClone(), DataGraphTable)
        table.m_names = New List(Of String)(m_names)
        table.m_values = New List(Of Integer)(m_values)
        Return table
    End Function
End Class
