Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Coordinates

    ''' <summary>
    ''' The list under a coordinate grid: each point's letter and its ordered pair, set out in
    ''' rows of numberOfColumns. A pair the student must find is an answer: drawn only with the
    ''' key, over an answer line.
    ''' </summary>
    Public MustInherit Class CoordinatesTable
        Implements ICloneable

        ''' <summary>
        ''' Names and values are parallel lists with the same index and key i.ToString(). Lines
        ''' exist only for answer values and reuse that key, so there may be fewer lines than names.
        ''' </summary>
        Private m_names As New XLabelCollection
        Private m_values As New XLabelCollection
        Private m_lines As New XLineCollection

        ''' <summary>
        ''' Build lays out from the current Left and Top, so these must be set before it runs, or
        ''' the table must be moved afterwards with SetLocationLeft and SetLocationTop.
        ''' </summary>
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer

        ''' <summary>
        ''' The values and answers lists need at least names.Count entries. Columns below 1 are
        ''' treated as 1. The integer column width for width 300 and 4 columns is 75.
        ''' </summary>
        Protected Sub Build(ByVal names As List(Of String), ByVal values As List(Of String), ByVal answers As List(Of Boolean),
                            ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal width As Integer,
                            ByVal rowSpacing As Integer, ByVal numberOfColumns As Integer)
            m_names.Clear()
            m_values.Clear()
            m_lines.Clear()
            Me.Width = width
            Dim columns As Integer = Math.Max(1, numberOfColumns)
            Dim columnWidth As Integer = width \ columns
            Dim rowHeight As Integer = 0
            For i As Integer = 0 To names.Count - 1
                Dim name As New XLabel(names(i), font, color)
                name.CalculateDimensions()
                Dim value As New XLabel(values(i), font, color)
                value.KeyColor = keyColor
                value.IsAnswer = answers(i)
                value.CalculateDimensions()
                ' The tallest label in any row, plus rowSpacing, sets one height that every row
                ' uses.
                rowHeight = Math.Max(rowHeight, Math.Max(name.Height, value.Height) + rowSpacing)
                m_names.Add(name, i.ToString())
                m_values.Add(value, i.ToString())
            Next
            For i As Integer = 0 To m_names.Count - 1
                ' Points fill each row before starting the next. With 4 columns, i = 5 lands in
                ' column 1 of row 1, at Left + 75 and Top + rowHeight.
                Dim x As Integer = Left + (i Mod columns) * columnWidth
                Dim y As Integer = Top + (i \ columns) * rowHeight
                m_names(i).Left = x
                m_names(i).Top = y
                ' Each value starts 4 pixels after its name.
                m_values(i).Left = x + m_names(i).Width + 4
                m_values(i).Top = y
                If m_values(i).IsAnswer Then
                    Dim line As New XLine
                    line.X1 = m_values(i).Left
                    ' The answer line stops 8 pixels short of the next column. For a column
                    ' starting at Left + 75 with a width of 75, X2 is Left + 142.
                    line.X2 = x + columnWidth - 8
                    line.Y1 = y + m_values(i).Height
                    line.Y2 = line.Y1
                    m_lines.Add(line, i.ToString())
                End If
            Next
            ' The row count is the point count divided by columns, rounded up, so 5 points in 4
            ' columns give (4 \ 4) + 1 = 2 rows. An empty table has a height of 0.
            Height = If(m_names.Count = 0, 0, ((m_names.Count - 1) \ columns + 1) * rowHeight)
        End Sub

        ''' <summary>
        ''' Moving works by shifting everything by the difference from the current position, so
        ''' names, values and lines keep their spacing.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            AdjustLocationLeft(left - Me.Left)
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            AdjustLocationTop(top - Me.Top)
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            For i As Integer = 0 To m_names.Count - 1
                m_names(i).Left += leftAdjustment
                m_values(i).Left += leftAdjustment
            Next
            For Each line As XLine In m_lines
                line.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            For i As Integer = 0 To m_names.Count - 1
                m_names(i).Top += topAdjustment
                m_values(i).Top += topAdjustment
            Next
            For Each line As XLine In m_lines
                line.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Only answer lines are styled here. Until this is called, they keep their XLine defaults.
        ''' </summary>
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            For Each line As XLine In m_lines
                line.Visible = answerLineOptions.MyAnswerLineVisibility
                line.Color = answerLineOptions.MyAnswerLineColor
                line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                line.Width = answerLineOptions.MyAnswerLineWidth
            Next
        End Sub

        ''' <summary>
        ''' Answer values are drawn only with the key, but their lines are drawn every time, so the
        ''' worksheet shows an empty line where the pair belongs.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            For i As Integer = 0 To m_names.Count - 1
                m_names(i).Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                If drawKey OrElse Not m_values(i).IsAnswer Then
                    m_values(i).Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next
            For Each line As XLine In m_lines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

        ''' <summary>
        ''' The three collections are replaced with their own clones, so moving or rebuilding the
        ''' copy does not touch the original's labels and lines.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim table As CoordinatesTable = CType(MemberwiseClone(), CoordinatesTable)
            table.m_names = CType(m_names.Clone, XLabelCollection)
            table.m_values = CType(m_values.Clone, XLabelCollection)
            table.m_lines = CType(m_lines.Clone, XLineCollection)
            Return table
        End Function
    End Class

    ''' <summary>Task 0 (identify) makes the pairs answers; otherwise the pairs are given and the points are plotted.</summary>
    Public Class SingleRectangularCoordinatesTable
        Inherits CoordinatesTable

        ''' <summary>
        ''' The task is tested once per coordinate, so every pair in the table is either an answer
        ''' or given.
        ''' </summary>
        Public Sub Refresh(ByVal valueSet As SingleRectangularCoordinatesValueSet, ByVal font As Font, ByVal color As Color, ByVal keyColor As Color,
                           ByVal width As Integer, ByVal task As Integer, ByVal rowSpacing As Integer, ByVal numberOfColumns As Integer)
            Dim names As New List(Of String), values As New List(Of String), answers As New List(Of Boolean)
            For Each c As SingleRectangularCoordinate In valueSet.Coordinates
                names.Add(c.Label) : values.Add(c.Solution) : answers.Add(task = Enumerations.SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints)
            Next
            Build(names, values, answers, font, color, keyColor, width, rowSpacing, numberOfColumns)
        End Sub
    End Class

    Public Class RectangularCoordinatesTable
        Inherits CoordinatesTable

        ''' <summary>
        ''' This table uses the same IdentifyPoints test as the single-quadrant table to decide
        ''' whether the pairs are answers.
        ''' </summary>
        Public Sub Refresh(ByVal valueSet As RectangularCoordinatesValueSet, ByVal font As Font, ByVal color As Color, ByVal keyColor As Color,
                           ByVal width As Integer, ByVal task As Integer, ByVal rowSpacing As Integer, ByVal numberOfColumns As Integer)
            Dim names As New List(Of String), values As New List(Of String), answers As New List(Of Boolean)
            For Each c As RectangularCoordinate In valueSet.Coordinates
                names.Add(c.Label) : values.Add(c.Solution) : answers.Add(task = Enumerations.SingleRectangularCoordinatesTaskEnumeration.IdentifyPoints)
            Next
            Build(names, values, answers, font, color, keyColor, width, rowSpacing, numberOfColumns)
        End Sub
    End Class

    ''' <summary>For the plot-points task the pairs are given; when the points are plotted they are answers.</summary>
    Public Class PlotLinesTable
        Inherits CoordinatesTable

        ''' <summary>
        ''' Every pair is an answer unless the task is PlotLines_GivenPairs.
        ''' </summary>
        Public Sub Refresh(ByVal valueSet As PlotLinesValueSet, ByVal font As Font, ByVal color As Color, ByVal keyColor As Color,
                           ByVal width As Integer, ByVal task As Integer, ByVal rowSpacing As Integer, ByVal numberOfColumns As Integer)
            Dim names As New List(Of String), values As New List(Of String), answers As New List(Of Boolean)
            For Each c As PlotLinesCoordinate In valueSet.Coordinates
                names.Add(c.Label) : values.Add(c.Solution) : answers.Add(task <> TaskType.PlotLines_GivenPairs)
            Next
            Build(names, values, answers, font, color, keyColor, width, rowSpacing, numberOfColumns)
        End Sub
    End Class

End Namespace
