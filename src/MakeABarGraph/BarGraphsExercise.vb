' Lays out and draws a bar-graph exercise: a numbering label, a bar graph and a data table side by
' side, all built from one BarGraphsValueSet. CreateStructure fills the graph and table from the
' value set, RefreshStructureFormat sets their fonts, colours and sizes, CalculateDimensions sums
' their sizes, and the SetLocation methods place them before Draw paints them. The answer-block
' path is different: AcquireImageSolutionSize moves the graph and table to the origin without the
' numbering area, and AcquireImageSolution then draws only those two parts.
Imports System.Drawing

Namespace MakeABarGraph

    Public Class BarGraphsExercise : Inherits Items.Exercise

#Region " Storage and Access Variables "

        ''' <summary>
        ''' Remembers the column width from the last SetLocationLeft call so that
        ''' SetLocationLeftForAnswerBlock can pass the same width back to the base class.
        ''' </summary>
        Private m_currentColumnWidth As Integer

#End Region

#Region " Properties "

        Public Property Graph As BarGraph = New BarGraph

        Public Property Table As BarGraphTable = New BarGraphTable

        Public Property ValueSet As BarGraphsValueSet

#End Region

#Region " Constructor "

        Sub New(valueset As BarGraphsValueSet)
            Me.ValueSet = valueset
        End Sub

#End Region

        Public Overrides Sub CalculateDimensions()
            ' The width is the graph, a 20-pixel gap, then the table; the outer width adds a
            ' 4-pixel margin and the numbering area, e.g. graph 400 and table 300 give 720 inner,
            ' and with a 30-pixel numbering area 754 outer.
            InnerWidth = Graph.Width + 20 + Table.Width
            OuterWidth = InnerWidth + 4 + ExerciseNumberingAreaWidth
            ' The graph and table sit side by side, so the taller of the two sets the height.
            If Graph.Height > Table.Height Then
                InnerHeight = Graph.Height
            Else
                InnerHeight = Table.Height
            End If
        End Sub

        Public Sub CreateStructure()
            ' The graph and the table are both built from the same ValueSet.
            Graph.Build(ValueSet)
            Table.Build(ValueSet)
        End Sub

        ''' <summary>
        ''' Call this subroutine whenever the structure of the bar graph needs to be redrawn
        ''' </summary>
        Public Sub RefreshStructureFormat(
                font As Font,
                color As Color,
                keyColor As Color,
                graphWidth As Integer,
                graphHeight As Integer,
                graphTitle As String,
                yAxisTitle As String,
                xAxisTitle As String,
                graphBackgroundColor As Color,
                graphLineColor As Color
            )

            ' A missing font is replaced with a 12-point sans-serif font, so the graph and table
            ' always get a font.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            Graph.Refresh(font, color, keyColor, graphWidth, graphHeight, graphTitle, yAxisTitle, xAxisTitle, graphBackgroundColor, graphLineColor)
            ' The table gets a fixed width of 300 and neither graphHeight nor keyColor.
            Table.Refresh(font, color, 300, graphBackgroundColor, graphTitle, yAxisTitle, xAxisTitle, graphLineColor)
        End Sub


        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            m_currentColumnWidth = columnWidth
            ' The offset of numbering area plus 4 matches CalculateDimensions; the table is placed
            ' 20 pixels past the graph's right edge, so the graph must already have its final
            ' width.
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
            Table.SetLocationLeft(Graph.Left + Graph.Width + 20)
        End Sub


        Public Sub SetLocationLeftForAnswerBlock(left As Integer)
            MyBase.SetLocationLeft(left, m_currentColumnWidth)
            ' In the answer block there is no numbering label, so the graph is inset by 8 pixels
            ' instead.
            Graph.SetLocationLeft(left + 8)
            Table.SetLocationLeft(Graph.Left + Graph.Width + 20)
        End Sub


        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Graph.SetLocationTop(top)
            ' The table's top goes one row height above the graph's grid top, which is only valid
            ' after the graph has been placed on the line above.
            Table.SetLocationTop(Graph.GridTop - Table.RowHeight)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            ' Only the graph receives the key colour; the table keeps its own.
            Graph.ApplyKeyColorChange(keyColor)
        End Sub

        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            ' No editor exists for this exercise, so the user is told so and False is returned.
            Return False
        End Function

        Public Overrides Function AcquireStringSolution() As String
            ' This exercise gives no text solution; its answer is supplied as an image.
            Return Nothing
        End Function


        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)
            Table.AdjustLocationLeft(leftAdjustment)
        End Sub


        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)
            Table.AdjustLocationTop(topAdjustment)
        End Sub


        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo

            ' The exercise is moved to the origin in answer-block layout, and it stays there until
            ' SetLocationLeft and SetLocationTop are called again; AcquireImageSolution relies on
            ' this layout.
            SetLocationLeftForAnswerBlock(0)
            SetLocationTop(0)

            'Set Bounds
            Dim ImageWidth As Integer = InnerWidth + 16
            ' For example, an inner size of 720 by 400 gives an image of 736 by 422 and a
            ' placement height of CInt(441.6) = 442.
            Dim ImageHeight As Integer = InnerHeight + 22
            Dim heightForPlacement As Integer = CInt(ImageWidth * 0.6)

            Dim answerBlockInfo = New CumulativeAnswerBlockSizingInfo(ImageWidth, ImageHeight, False, heightForPlacement, False)
            Return answerBlockInfo
        End Function


        Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
            Using myStringFormat As StringFormat = New StringFormat

                ' The image is drawn at zoom 1 from the origin with the key shown.
                DrawForAnswerBlock(myGraphics, 0, 0, 1, myStringFormat, True, False)
            End Using
        End Sub


        Public Overloads Overrides Function Clone() As Object
            ' MemberwiseClone shares references, so the number label, graph and table are cloned
            ' so the copy can be moved without moving the original; ValueSet stays shared between
            ' the two.
            Dim copy = DirectCast(MyBase.MemberwiseClone, BarGraphsExercise)
            copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)
            copy.Graph = DirectCast(Graph.Clone, BarGraph)
            copy.Table = DirectCast(Table.Clone, BarGraphTable)
            Return copy
        End Function


        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ' Unlike DrawForAnswerBlock, the normal draw also paints the exercise number.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub


        Public Sub DrawForAnswerBlock(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub


        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            ' Nothing is written, and the writer is not returned.
            Return Nothing
        End Function

    End Class

End Namespace
