' Lays out one coordinate exercise as a grid with a table 20 units below it, both taken from one
' value set. The calls run in order: CreateStructure builds the grid, RefreshStructureFormat
' formats the grid and then the table at the grid's width, CalculateDimensions sums their sizes,
' and the SetLocation methods place both parts. On the page the parts start right of the numbering
' area and a 4-unit gap. For the answer block they start at the given left and the number is left
' out. No editor is offered, and WriteXml writes nothing.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System
Imports System.Drawing
Imports System.Xml

Namespace Coordinates
Public Class RectangularCoordinatesExercise
    Inherits Exercise
    Private m_coordinatesGrid As New RectangularCoordinatesGrid
    Private m_coordinatesTable As New RectangularCoordinatesTable
    Private m_valueSet As New RectangularCoordinatesValueSet
    ''' <summary>
    ''' The gap, in page units, between the numbering area and the grid and table.
    ''' </summary>
    Private m_horizontalSpacing As Integer = 4
    Private m_rowspacing As Integer
    ''' <summary>
    ''' Kept from the last SetLocationLeft so that SetLocationLeftForAnswerBlock can pass the same
    ''' column width to the base class.
    ''' </summary>
    Private m_currentColumnWidth As Integer

    ''' <summary>
    ''' The given value set replaces the field's initial instance, and CreateStructure later builds
    ''' the grid from it.
    ''' </summary>
    Sub New(ByVal valueSet As RectangularCoordinatesValueSet)
        m_valueSet = valueSet
    End Sub

    Public Sub CreateStructure()
        m_coordinatesGrid.Build(m_valueSet)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer,
                                      ByVal showAxes As Boolean, ByVal task As Integer, ByVal rowSpacing As Integer,
                                      ByVal numberOfColumns As Integer, ByVal pointLabelFont As Font, ByVal gridLineColor As Color,
                                      ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
        ' With no font given, the table falls back to a 12-point sans-serif font.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12.0!)
        End If
        m_rowspacing = rowSpacing
        ' The grid must be refreshed first, because the table is sized with
        ' m_coordinatesGrid.Width. The grid uses pointLabelFont, and the table uses font.
        m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
        m_coordinatesTable.Refresh(m_valueSet, font, color, keyColor, m_coordinatesGrid.Width, task, rowSpacing, numberOfColumns)
    End Sub

    ''' <summary>
    ''' Take a grid 300 wide and 300 tall, a table 80 tall and a numbering area 30 wide: InnerWidth
    ''' is 300, OuterWidth is 300+4+30=334 and InnerHeight is 300+20+80=400.
    ''' </summary>
    Public Overloads Overrides Sub CalculateDimensions()
        InnerWidth = m_coordinatesGrid.Width
        OuterWidth = m_coordinatesGrid.Width + m_horizontalSpacing + ExerciseNumberingAreaWidth
        InnerHeight = m_coordinatesGrid.Height + 20 + m_coordinatesTable.Height
    End Sub

    Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth
        ' Grid and table share one left edge, so the table lines up under the grid.
        m_coordinatesGrid.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
        m_coordinatesTable.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
    End Sub

    Public Sub SetLocationLeftForAnswerBlock(ByVal left As Integer)
        MyBase.SetLocationLeft(left, m_currentColumnWidth) '*** don't adjust for the ExerciseNumberingAreaWidth
        m_coordinatesGrid.SetLocationLeft(left)
        m_coordinatesTable.SetLocationLeft(left)
    End Sub

    Public Overloads Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_coordinatesGrid.SetLocationTop(top)
        ' The table's top leaves the same 20-unit gap that CalculateDimensions adds to
        ' InnerHeight.
        m_coordinatesTable.SetLocationTop(top + 20 + m_coordinatesGrid.Height)
    End Sub

    Public Overloads Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        '*** not needed for this exercise type
    End Sub

    Public Overloads Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overloads Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_coordinatesTable.SetAnswerLineOptions(answerLineOptions)
    End Sub

    ''' <summary>
    ''' Each shift moves the exercise and both parts by the same amount, so they stay aligned.
    ''' </summary>
    Public Overloads Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
        m_coordinatesTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overloads Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_coordinatesGrid.AdjustLocationTop(topAdjustment)
        m_coordinatesTable.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Places the exercise at (0, 0) without the numbering area, so the size is InnerWidth by
    ''' InnerHeight + 2; the example above gives 300 by 402.
    ''' </summary>
    Public Overloads Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        SetLocationLeftForAnswerBlock(0)
        SetLocationTop(0)
        Dim width As Integer = InnerWidth '*** don't include the ExerciseNumberingAreaWidth
        Dim height As Integer = InnerHeight + 2
        Dim cumulativeAnswerBlockSizingInfo As New CumulativeAnswerBlockSizingInfo(width, height, True, 0, False)
        Return cumulativeAnswerBlockSizingInfo
    End Function

    ''' <summary>
    ''' Depends on AcquireImageSolutionSize having placed the parts at (0, 0). It draws at zoom 1
    ''' with drawKey set, so answers show in key form.
    ''' </summary>
    Public Overloads Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
        Using myStringFormat As New StringFormat
            DrawForAnswerBlock(myGraphics, 0, 0, 1.0!, myStringFormat, True, False)
        End Using
    End Sub

    ''' <summary>
    ''' MemberwiseClone leaves the value set shared with the copy. The number, grid and table are
    ''' replaced by their own clones, so placing the copy leaves the original where it is.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object
        Dim clonedExercise As RectangularCoordinatesExercise = MyBase.MemberwiseClone
        clonedExercise.ExerciseNumber = ExerciseNumber.Clone
        clonedExercise.m_coordinatesGrid = m_coordinatesGrid.Clone
        clonedExercise.m_coordinatesTable = m_coordinatesTable.Clone
        Return clonedExercise
    End Function

    Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                             ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The number, then the grid, then the table; the answer-block version draws only the last
        ' two.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    '*** this sub omits the exercise number
    Public Sub DrawForAnswerBlock(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single,
                             ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overloads Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

End Class
End Namespace
