Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace GraphPaper

    ''' <summary>
    ''' One exercise, made of a single XYGraph plus the exercise number. It has no editor and no
    ''' text solution, and it writes nothing to XML. The set's settings are what get saved, and the
    ''' graph is rebuilt from them on open.
    ''' </summary>
    Public Class XYGraphsExercise
        Inherits Exercise

#Region " Instance Variables "

        ''' <summary>
        ''' Each exercise starts with its own graph. Clone replaces this reference with the graph's
        ''' own clone.
        ''' </summary>
        Private _graph As XYGraph = New XYGraph

#End Region

#Region " Properties "

        ''' <summary>Return a reference to the graph object.</summary>
        Public Property Graph() As XYGraph
            Get
                Return _graph
            End Get
            Set(ByVal value As XYGraph)
                _graph = value
            End Set
        End Property

#End Region

#Region " Structure "

        ''' <summary>Set the structure of the exercise.</summary>
        Public Sub CreateStructure(ByVal columns As Integer, ByVal rows As Integer)
            Graph.Build(columns, rows)
        End Sub

        ''' <summary>Set the structure format of the exercise.</summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphSize As Integer,
                                          ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer,
                                          ByVal verticalVisible As Boolean, ByVal verticalIncrement As Integer, ByVal graphLineStyle As GraphingLineStyleEnumeration, ByVal graphLineColor As Color)
            ' Make sure that the objects font is not null, if it is then set it to a sans serif font of size twelve
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            ' Set the graph style
            Graph.Refresh(font, color, keyColor, graphSize, horizontalVisible, horizontalIncrement, verticalVisible,
                          verticalIncrement, graphLineStyle, graphLineColor)
        End Sub

        ''' <summary>Calculate the dimensions of the exercise.</summary>
        Public Overrides Sub CalculateDimensions()
            ' Width and Height come from the graph, so it must have been refreshed first. The 4
            ' units between the numbering area and the graph must match SetLocationLeft. For
            ' example, a graph 300 wide with a 40-wide numbering area gives an OuterWidth of 344.
            ' Only InnerHeight is set here.
            InnerWidth = Graph.Width
            OuterWidth = Graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = Graph.Height
        End Sub

        ''' <summary>Set the left of the exercise and the location of the
        ''' exercise parts based on the offset from the exercise.</summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Uses the same 4-unit gap as CalculateDimensions; change both together, or the graph
            ' no longer lines up with the measured width.
            Graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
        End Sub

        ''' <summary>Set the top of the exercise and the location of the
        ''' exercise parts based on the offset from the exercise.</summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' The graph shares the exercise's top, with no vertical offset.
            Graph.SetLocationTop(top)
        End Sub

        ''' <summary>Apply the specified key color change.</summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Graph.RefreshKeyColor(keyColor)
        End Sub

#End Region

#Region " Format/Edit "

        ''' <summary>Edit the exercise.</summary>
        Public Overrides Function Edit() As Boolean
            ' This exercise does not have an editor.
            Utilities.ShowNoEditorMessage()
            ' Always False, so EditItem in the set never reports a change for this exercise type.
            Return False
        End Function

        ''' <summary>Get the string solution for the exercise.</summary>
        Public Overrides Function AcquireStringSolution() As String
            ' Returns Nothing rather than an empty string, because there is no text answer.
            Return Nothing
        End Function

        ''' <summary>Adjust the left of the exercise and the locations of the
        ''' exercise parts to offset the exercise from the original location.</summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Graph.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>Adjust the top of the exercise and the locations of the
        ''' exercise parts to offset the exercise from the original location.</summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Graph.AdjustLocationTop(topAdjustment)
        End Sub

#End Region

#Region " Copy "

        ''' <summary>Clone the object.</summary>
        Public Overrides Function Clone() As Object
            ' Copy default properties
            Dim copy As XYGraphsExercise = DirectCast(MemberwiseClone(), XYGraphsExercise)
            ' MemberwiseClone would leave ExerciseNumber and Graph shared with the original. Each
            ' one is replaced with the result of its own Clone.
            copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
            copy.Graph = DirectCast(Graph.Clone, XYGraph)
            ' Return the clone
            Return copy
        End Function

#End Region

#Region " Draw "

        ''' <summary>Draw the exercise.</summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
            ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' Draw the exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' Draw the graph
            Graph.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

#End Region

#Region " Read/ Write "

        ''' <summary>Write the exercise.</summary>
        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            ' This exercise type does not have a downloadable element.
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
