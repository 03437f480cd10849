' Builds a coordinate-plotting exercise from a value set as a grid with a table stacked below it,
' both indented past the exercise-number area. CreateStructure builds the grid from the value set.
' RefreshStructureFormat then restyles the grid and fills the table sized to the grid's width.
' CalculateDimensions and the location methods read the grid and table sizes, so they give current
' results only after that refresh. Answer-block output places the grid and table at the origin
' without the number and draws them into an image sized by InnerWidth and InnerHeight.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties

#Region " PlotLinesExercise "

Namespace Coordinates
Public Class PlotLinesExercise
    Inherits ZallaLor.MathResourceStudio7.Items.Exercise

#Region " Class fields "

    ' Storage
    Private m_coordinatesGrid As New PlotLinesGrid
    ''' <summary>
    ''' The table is positioned 20 units below the grid and shares its left edge.
    ''' </summary>
    Private m_coordinatesTable As New PlotLinesTable

    ' Input data
    Private m_valueSet As New PlotLinesValueSet

    ' Constants
    Private m_horizontalSpacing As Integer = 4

    ' Working fields
    Private m_rowSpacing As Integer
    ''' <summary>
    ''' Remembered by SetLocationLeft so SetLocationLeftForAnswerBlock can hand the same column
    ''' width back to the base class.
    ''' </summary>
    Private m_currentColumnWidth As Integer

#End Region

#Region " Constructors and Initialization "

    ''' <summary>
    ''' The supplied value set replaces the field's default and is what both CreateStructure and
    ''' RefreshStructureFormat read.
    ''' </summary>
    Sub New(valueSet As PlotLinesValueSet)
        MyBase.New()
        m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Only the grid is built from the value set here; the table gets its content in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Sub CreateStructure()
        'Create component items and add to board
        Me.m_coordinatesGrid.Build(Me.m_valueSet)
    End Sub

#End Region

#Region " Formatting "

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, _
                                      gridSize As Integer, showAxes As Boolean, _
                                      task As Integer, rowSpacing As Integer, numberOfColumns As Integer, _
                                      pointLabelFont As Font, gridLineColor As System.Drawing.Color, _
                                      axesLineColor As System.Drawing.Color, gridFontColor As System.Drawing.Color, _
                                      showAxesLabels As Boolean)

        ' A missing font falls back to a 12-point sans-serif font, and only the table receives it;
        ' the grid is styled with pointLabelFont instead.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        ' The grid is refreshed first because the table refresh is passed the grid's width, which
        ' may change with the new gridSize.
        m_rowSpacing = rowSpacing

        'Refresh the grid
        Me.m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task, _
                                     gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
        'Refresh the table
        Me.m_coordinatesTable.Refresh(Me.m_valueSet, font, color, keyColor, m_coordinatesGrid.Width, task, rowSpacing, numberOfColumns)
    End Sub

#End Region

#Region "Calculate Dimensions"

    ''' <summary>
    ''' Example: a grid 300 wide and 300 high, a numbering area 30 wide and a table 120 high give
    ''' InnerWidth 300, OuterWidth 300+4+30 = 334 and InnerHeight 300+20+120 = 440. The 20 matches
    ''' the gap used in SetLocationTop.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Me.InnerWidth = Me.m_coordinatesGrid.Width
        Me.OuterWidth = Me.m_coordinatesGrid.Width + m_horizontalSpacing + Me.ExerciseNumberingAreaWidth
        Me.InnerHeight = Me.m_coordinatesGrid.Height + 20 + Me.m_coordinatesTable.Height
    End Sub

#End Region

#Region "Set Location"

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        m_currentColumnWidth = columnWidth

        ' Example: left 100 with a numbering area 30 wide puts both the grid and the table at 134.
        Me.m_coordinatesGrid.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
        Me.m_coordinatesTable.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
    End Sub

    ''' <summary>
    ''' For the answer block, the grid and table sit directly at left with no numbering area or
    ''' spacing, because the exercise number is not drawn there.
    ''' </summary>
    Public Sub SetLocationLeftForAnswerBlock(left As Integer)
        MyBase.SetLocationLeft(left, m_currentColumnWidth)

        Me.m_coordinatesGrid.SetLocationLeft(left)
        Me.m_coordinatesTable.SetLocationLeft(left)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        Me.m_coordinatesGrid.SetLocationTop(top)
        ' The table's top is the grid's bottom plus the same 20-unit gap counted in InnerHeight.
        Me.m_coordinatesTable.SetLocationTop(top + m_coordinatesGrid.Height + 20)
    End Sub

#End Region

#Region "Apply Format"

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    End Sub

#End Region

#Region "Edit"
    Public Overrides Function Edit() As Boolean
        ' No editor exists for this exercise, so the user is told and False reports that nothing
        ' was edited.
        Utilities.ShowNoEditorMessage()

        Return False
    End Function
#End Region

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As ZallaLor.MathResourceStudio7.Properties.Common.AnswerLineProperties)
        ' Only the table receives the answer-line options.
        Me.m_coordinatesTable.SetAnswerLineOptions(answerLineOptions)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        'Adjust placement of sub elements
        Me.m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
        ' Sub-items are shifted by the same amount so they stay aligned with the exercise.
        Me.m_coordinatesTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'Adjust placement of sub elements
        Me.m_coordinatesGrid.AdjustLocationTop(topAdjustment)
        Me.m_coordinatesTable.AdjustLocationTop(topAdjustment)
    End Sub

#Region " AcquireImageSolutionSize "
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' Placing the content at the origin makes the drawing at offset 0,0 in
        ' AcquireImageSolution fall inside an image of InnerWidth by InnerHeight.
        SetLocationLeftForAnswerBlock(0)
        SetLocationTop(0)
        Dim workingInfo As New CumulativeAnswerBlockSizingInfo(Me.InnerWidth, Me.InnerHeight, True, 0, False)

        Return workingInfo
    End Function

#End Region

#Region " AcquireImageSolution "
    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As System.Drawing.Graphics)
        Using myStringFormat As New System.Drawing.StringFormat
            ' Draws with the key shown and without the exercise number.
            DrawForAnswerBlock(myGraphics, 0, 0, 1.0F, myStringFormat, True, False)
        End Using
    End Sub
#End Region

    Public Overrides Function Clone() As Object

        ' MemberwiseClone is shallow, so the number, grid and table are cloned separately to let
        ' the copy be laid out independently; the value set stays shared with the original.
        Dim myClone As PlotLinesExercise = CType(MyBase.MemberwiseClone, PlotLinesExercise)

        'Clone
        myClone.ExerciseNumber = DirectCast(ExerciseNumber.Clone, ZallaLor.MathResourceStudio7.Components.XLabel)
        myClone.m_coordinatesGrid = CType(Me.m_coordinatesGrid.Clone, PlotLinesGrid)
        myClone.m_coordinatesTable = CType(Me.m_coordinatesTable.Clone, PlotLinesTable)

        Return myClone
    End Function

#Region " Draw "

    ''' <summary>
    ''' Draw control
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'Draw the exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' The same offsets go to every part; each part draws at its own stored location.
        Me.m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Sub DrawForAnswerBlock(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        Me.m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

#End Region

#Region " WriteXML "

    ''' <summary>
    ''' Write out XML structure
    ''' </summary>
    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter

        Return Nothing
    End Function

#End Region

End Class


End Namespace
#End Region
