' Builds an exercise from a line graph and a table that share one value set, and places the table
' to the right of the graph. CreateStructure builds both parts, and RefreshStructureFormat then
' sizes and styles them. CalculateDimensions and the location methods read the parts' sizes, so
' they only give correct results after the parts have been built and refreshed. The answer-block
' path moves the parts to the origin with different margins and draws them without the exercise
' number.
Imports System.Xml.XPath
Imports System.Xml

Namespace MakeALineGraph
Public Class LineGraphsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Keeps the column width from the last SetLocationLeft so that SetLocationLeftForAnswerBlock
    ''' can pass it back to the base class.
    ''' </summary>
    Private m_currentColumnWidth As Integer

    Public Property Graph As LineGraph = New LineGraph

    Public Property Table As LineGraphTable = New LineGraphTable

    Public Property ValueSet As LineGraphsValueSet

    Public Sub New(ByVal valueset As LineGraphsValueSet)
        Me.ValueSet = valueset
    End Sub

    Public Sub CreateStructure()
        Graph.Build(ValueSet)
        Table.Build(ValueSet)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphWidth As Integer, ByVal graphHeight As Integer, ByVal graphTitle As String, ByVal yAxisTitle As String, ByVal xAxisTitle As String, ByVal graphBackgroundColor As Color, ByVal graphLineColor As Color)
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Graph.Refresh(font, color, keyColor, graphWidth, graphHeight, graphTitle, yAxisTitle, xAxisTitle, graphBackgroundColor, graphLineColor)
        ' The table always gets a fixed 300 as its third argument, whatever graphWidth is.
        Table.Refresh(font, color, 300, graphBackgroundColor, graphTitle, yAxisTitle, xAxisTitle, graphLineColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' The 10 matches the gap used in SetLocationLeft. For example, a graph 400 wide and a
        ' table 300 wide give 710, and OuterWidth is then 714 plus the numbering area.
        InnerWidth = Graph.Width + Table.Width + 10
        OuterWidth = InnerWidth + 4 + ExerciseNumberingAreaWidth
        ' The inner height is the taller of the two parts.
        If Graph.Height > Table.Height Then
            InnerHeight = Graph.Height
        Else
            InnerHeight = Table.Height
        End If
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth
        Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
        ' The table starts 10 pixels past the graph's right edge.
        Table.SetLocationLeft(Graph.Left + Graph.Width + 10)
    End Sub

    ''' <summary>
    ''' Uses an 8-pixel left margin in place of the numbering area and a wider 20-pixel gap before
    ''' the table.
    ''' </summary>
    Public Sub SetLocationLeftForAnswerBlock(ByVal left As Integer)
        MyBase.SetLocationLeft(left, m_currentColumnWidth)
        Graph.SetLocationLeft(left + 8)
        Table.SetLocationLeft(Graph.Left + Graph.Width + 20)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Graph.SetLocationTop(top)
        ' The graph is positioned first so that GridTop reflects the new top. The table then
        ' starts one row height above the grid.
        Table.SetLocationTop(Graph.GridTop - Table.RowHeight)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Graph.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return Nothing
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Graph.AdjustLocationLeft(leftAdjustment)
        Table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Graph.AdjustLocationTop(topAdjustment)
        Table.AdjustLocationTop(topAdjustment)
    End Sub


    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' Moves the parts to the origin before measuring. The sizes come from the last
        ' CalculateDimensions.
        SetLocationLeftForAnswerBlock(0)
        SetLocationTop(0)
        Dim imageWidth As Integer = InnerWidth + 24
        Dim imageHeight As Integer = InnerHeight + 22
        ' For example, an inner size of 710 by 500 gives an image of 734 by 522, and CInt(734 *
        ' 0.6) gives a column width of 440.
        Dim columnWidth As Integer = CInt(imageWidth * 0.6)
        Dim solutionInfo As New CumulativeAnswerBlockSizingInfo(imageWidth, imageHeight, False, columnWidth, False)
        Return solutionInfo
    End Function

    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As System.Drawing.Graphics)
        Using myStringFormat As New System.Drawing.StringFormat
            ' Draws at zoom 1 with no offset and with the key shown, matching the origin layout
            ' set by AcquireImageSolutionSize.
            DrawForAnswerBlock(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the number label, graph and table are replaced
        ' with their own clones. ValueSet stays shared with the original.
        Dim newLineGraphsExercise As LineGraphsExercise = DirectCast(MemberwiseClone(), LineGraphsExercise)
        newLineGraphsExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), Components.XLabel)
        newLineGraphsExercise.Graph = DirectCast(Graph.Clone(), LineGraph)
        newLineGraphsExercise.Table = DirectCast(Table.Clone(), LineGraphTable)
        Return newLineGraphsExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Each part draws at its own stored location, so all three parts get the same offsets.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Sub DrawForAnswerBlock(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Same as Draw but leaves out the exercise number.
        Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function
End Class
End Namespace
