' Wraps one fraction number line and its value set as a worksheet exercise, forwarding formatting,
' options, layout and drawing to the number line. The value set must already hold points before
' CreateStructure builds the line. After that, RefreshStructureFormat and Setup prepare the line,
' and CalculateDimensions reads its size back into the exercise. Horizontal positions given to the
' exercise reach the number line shifted right by ExerciseNumberingAreaWidth, so the line sits
' beside the exercise number. For the answer block the line is moved to the origin, measured and
' drawn with the key.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyFunctions
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Drawing.Drawing2D

Namespace NumberLines
''' <summary>
''' One worksheet exercise: a single fraction number line, built from a value set and drawn to the
''' right of the exercise number.
''' </summary>
Public Class NumberLinesFractionsExercise
    Inherits ZallaLor.MathResourceStudio7.Items.Exercise

#Region "Declarations"
    ''' <summary>
    ''' Every layout, option and draw call below is forwarded to this line, so Clone replaces it
    ''' instead of sharing it.
    ''' </summary>
    Private m_numberLine As New NumberLinesFractionsNumberLine
    Private m_valueSet As New NumberLinesFractionsValueSet
    Private m_currentColumnWidth As Integer
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(valueSet As NumberLinesFractionsValueSet)
        MyBase.New()
        ' The value set is assigned as given; Clone is where the exercise gets its own copy.
        m_valueSet = valueSet
    End Sub
#End Region

#Region "Create Structure"

    ''' <summary>
    ''' Reads Points and PlacementPointIndexes, so the value set must already hold points from
    ''' CreatePoints or CreatePointsAfterOpen.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_numberLine.Build(m_valueSet.Points, m_valueSet.PlacementPointIndexes, m_valueSet.Denominator)
    End Sub
#End Region

#Region "Refresh Structure Format"

    Public Sub RefreshStructureFormat(myFont As Font, myColor As Color, keyColor As Color, showPlacementPoints As Boolean, lineColor As Color, lineWidth As Integer, lineFont As Font, lineFontColor As Color)
        m_numberLine.Refresh(myFont, myColor, keyColor, showPlacementPoints, lineColor, lineWidth, lineFont, lineFontColor)
    End Sub
#End Region

#Region "Setup"
    Public Sub Setup(columnWidth As Integer)
        m_currentColumnWidth = columnWidth
        ' The line gets the column minus the numbering area; for example, a 400 column with a 30
        ' area leaves 370.
        Dim availableExerciseWidth As Integer = columnWidth - ExerciseNumberingAreaWidth
        m_numberLine.Setup(availableExerciseWidth)
    End Sub
#End Region

#Region "Dimensions"

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        InnerWidth = m_numberLine.Width
        ' Inner width is the line alone, and outer width adds the numbering area back: a 370 line
        ' plus a 30 area gives 400.
        OuterWidth = m_numberLine.Width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        InnerHeight = m_numberLine.Height
    End Sub
#End Region

#Region "Change Location"
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The base keeps the raw left, while the line starts after the numbering area; for
        ' example, left 50 with a 30 area puts the line at 80.
        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth
        m_numberLine.SetLocationLeft(newLeft)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        ' Vertically the line shares the exercise's top, with no offset.
        m_numberLine.SetLocationTop(top)
    End Sub

#End Region

#Region "Apply Options"

    Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
        m_numberLine.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As ZallaLor.MathResourceStudio7.Properties.Common.AnswerLineProperties)
        m_numberLine.SetAnswerLineOptions(answerLineOptions)
    End Sub

#End Region

#Region "Edit"

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        ' Always reports no change, so the caller does not update the answer bank for this
        ' exercise.
        Return False
    End Function

#End Region

#Region "Acquire String Solution"

    Public Overrides Function AcquireStringSolution() As String
        ' The solution exists only as an image, drawn by AcquireImageSolution.
        Return String.Empty
    End Function

#End Region

#Region "Adjust Location"

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' The base and the line move by the same amount, which keeps the gap set in
        ' SetLocationLeft.
        m_numberLine.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_numberLine.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        'invoke setlocationleft and settoplocation for answerblock to 0
        m_numberLine.SetLocationLeft(0)
        ' This leaves the line at the origin until SetLocationLeft or SetLocationTop is called
        ' again.
        m_numberLine.SetLocationTopForAnswerBlock(0)
        'set the scalewidth to 70% of the current size of the number line width
        Dim scaleWidth As Integer = CInt(m_numberLine.Width * 0.7)
        Dim answerBlockSizing As New CumulativeAnswerBlockSizingInfo(m_numberLine.Width, m_numberLine.Height, False, scaleWidth, False)
        Return answerBlockSizing
    End Function

    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As System.Drawing.Graphics)
        Using myStringFormat As New StringFormat
            ' This draws at offset 0,0 and zoom 1 with drawKey True, which relies on the origin
            ' placement done in AcquireImageSolutionSize.
            Me.m_numberLine.Draw(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

#End Region

#Region "Cloneable"

    Public Overloads Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the value set, the line and the exercise number
        ' are each replaced so that moving or editing the copy leaves the original alone.
        Dim clonedExercise As NumberLinesFractionsExercise = CType(MemberwiseClone(), NumberLinesFractionsExercise)
        clonedExercise.m_valueSet = CType(m_valueSet.Clone(), NumberLinesFractionsValueSet)
        clonedExercise.m_numberLine = CType(m_numberLine.Clone(), NumberLinesFractionsNumberLine)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
        Return clonedExercise
    End Function

#End Region

#Region "Draw"

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' The number and the line get the same offsets and zoom, because the line's own left
        ' already includes the numbering area.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If drawKey Then    'key only
            'no key changes
        Else 'exercise
        End If
        m_numberLine.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
#End Region

#Region "Xml"

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        'not used
        Return Nothing
    End Function

#End Region

End Class
End Namespace
