' Wraps one BarGraph as a page exercise. It builds the graph's grid, forwards format settings to
' the graph, reports sizes for layout, and draws the exercise number followed by the graph. Every
' location set or adjustment goes to both the base exercise and the graph, keeping the graph 4
' units right of the numbering area.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports System.Xml

Namespace GraphPaper
    Public Class BarGraphsExercise
        Inherits Items.Exercise

        Private _graph As BarGraph = New BarGraph
        Public Property Graph As BarGraph
            Get
                Return Me._graph
            End Get
            Set(value As BarGraph)
                Me._graph = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the grid from the set's Columns and Rows. It must run before
        ''' RefreshStructureFormat, which formats this same graph.
        ''' </summary>
        Public Sub CreateStructure(columns As Integer, rows As Integer)
            Me.Graph.Build(columns, rows)
        End Sub

        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, mirrorCoordinates As Boolean, graphSize As Integer, horizontalVisible As Boolean, horizontalStyle As GraphingCoordinateStyleEnumeration, horizontalOrder As GraphingOrderEnumeration, horizontalStartPoint As Integer, horizontalIncrement As Integer, verticalVisible As Boolean, verticalStyle As GraphingCoordinateStyleEnumeration, verticalOrder As GraphingOrderEnumeration, verticalStartPoint As Integer, verticalIncrement As Integer, graphLineStyle As GraphingLineStyleEnumeration, graphLineColor As Color)
            ' A missing font falls back to a size 12 sans serif font before the settings are
            ' forwarded.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            Me.Graph.Refresh(font, color, keyColor, mirrorCoordinates, graphSize, horizontalVisible, horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, verticalVisible, verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, graphLineStyle, graphLineColor)
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' OuterWidth adds the numbering area and the same 4-unit gap used in SetLocationLeft. For
        ''' example, a graph 300 wide with a numbering area of 30 gives 334; the height has no
        ''' numbering term.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            Me.InnerWidth = Me.Graph.Width
            Me.OuterWidth = Me.Graph.Width + 4 + Me.ExerciseNumberingAreaWidth
            Me.InnerHeight = Me.Graph.Height
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' For example, left 100 with a numbering area of 30 puts the graph at 134. The
            ' columnWidth value goes only to the base.
            Me.Graph.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth + 4)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Me.Graph.SetLocationTop(top)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            ' The key color is forwarded only to the graph; the base method is not called.
            Me.Graph.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Return Nothing
        End Function

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Me.Graph.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Me.Graph.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares references, so the number label and graph are replaced with
            ' their own Clone results and the copy does not hold the original's instances.
            Dim newExercise = DirectCast(Me.MemberwiseClone, BarGraphsExercise)

            newExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)
            newExercise.Graph = DirectCast(Me.Graph.Clone(), BarGraph)

            Return newExercise
        End Function

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ' The number is drawn first and the graph second, both with the same offsets, zoom and
            ' key flag.
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me.Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function
    End Class
End Namespace
