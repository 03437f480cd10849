' An exercise item that wraps a decimal number line built from a value set's points and placement
' points. It forwards formatting, key colour, answer-line options and every position change to the
' line, keeping the line shifted right by the exercise-numbering area so the exercise number has a
' strip to its left. Layout runs Setup with the column width, then CalculateDimensions reads the
' line's size, then SetLocationLeft and SetLocationTop place it. Answer-bank output instead pins
' the line at the origin, sizes it and draws it without the exercise number.
Imports System.Xml

Namespace NumberLines
Public Class NumberLinesDecimalsExercise : Inherits Items.Exercise

#Region "member vars"

    ''' <summary>
    ''' Clone swaps this for a copy of its own, so a cloned exercise never moves or recolours the
    ''' original's line.
    ''' </summary>
    Private m_numberLine As New NumberLinesDecimalsNumberLine

    ''' <summary>
    ''' Source of the points and placement points that CreateStructure hands to the number line.
    ''' </summary>
    Private m_valueSet As New NumberLinesDecimalsValueSet

    Private m_currentColumnWidth As Integer

#End Region

#Region "constructors"

    Public Sub New()

        '''''''''''''''''''''''''''''''''''''
        ' Do NOT call this from programming.
        ' Only for deserialization.
        '''''''''''''''''''''''''''''''''''''

    End Sub

    ''' <summary>
    ''' Stores the value set only; the line stays empty until CreateStructure builds it from these
    ''' points.
    ''' </summary>
    Sub New(ByVal valueSet As NumberLinesDecimalsValueSet)

        m_valueSet = valueSet

    End Sub

#End Region

#Region "virtual functions"

#Region "constructor"

    Public Overrides Sub CreateStructure()

        m_numberLine.Build(m_valueSet.Points, m_valueSet.PlacementPoints)

    End Sub

    Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal showPlacementPoints As Boolean, ByVal lineColor As Color, ByVal lineWidth As Integer, ByVal lineFont As Font, ByVal lineFontColor As Color)

        m_numberLine.Refresh(myFont, myColor, keyColor, showPlacementPoints, lineColor, lineWidth, lineFont, lineFontColor)

    End Sub

#End Region

#Region "formatting"

    ''' <summary>
    ''' The line gets the column width minus the numbering area: a 500-wide column with a 40-wide
    ''' area leaves 460 for the line.
    ''' </summary>
    Public Sub Setup(ByVal columnWidth As Integer)

        m_currentColumnWidth = columnWidth

        ' IMPORTANT: Only pass Setup the the column width, reduced by the width of the exercise number area
        m_numberLine.Setup(columnWidth - ExerciseNumberingAreaWidth)

    End Sub


    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidth()

        CalculateInnerHeight()

    End Sub

    Private Sub CalculateInnerWidth()

        InnerWidth = m_numberLine.Width
        ' Adding the numbering area back makes the outer width match the column passed to Setup,
        ' so a 460-wide line with a 40 area gives 500.
        OuterWidth = m_numberLine.Width + ExerciseNumberingAreaWidth


    End Sub


    Private Sub CalculateInnerHeight()

        ' Height comes only from the line; the numbering area adds width, not height.
        InnerHeight = m_numberLine.Height

    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        ' The line starts after the numbering strip, where Draw puts the exercise number.
        Dim newLeft As Integer = left + ExerciseNumberingAreaWidth

        m_numberLine.SetLocationLeft(newLeft)

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)

        MyBase.SetLocationTop(top)

        ' The line shares the exercise's top, with no vertical offset.
        m_numberLine.SetLocationTop(top)

    End Sub

#End Region

#Region "edit"

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        m_numberLine.ApplyKeyColorChange(keyColor)

    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)

        m_numberLine.SetAnswerLineOptions(answerLineOptions)

    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

#End Region

#Region "solution"

    Public Overrides Function AcquireStringSolution() As String

        ' The solution exists only as an image, so the string form is empty.
        Return String.Empty

    End Function


    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        ' Base and line move by the same amount, so the line keeps its numbering-area offset.
        MyBase.AdjustLocationLeft(leftAdjustment)

        m_numberLine.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        m_numberLine.AdjustLocationTop(topAdjustment)

    End Sub


    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo

        ' Answer-bank images omit the exercise number, so the line sits at the origin with no
        ' numbering offset, using the answer-bank form of top placement.
        m_numberLine.SetLocationLeft(0)

        m_numberLine.SetLocationTopForAnswerBank(0)

        Const TARGET_FACTOR_OF_COLUMN_WIDTH = 0.7

        ' Preferred width is 70 percent of the line width, rounded by CInt: a 460-wide line gives
        ' 322.
        Dim preferredWidth As Integer = CInt(m_numberLine.Width * TARGET_FACTOR_OF_COLUMN_WIDTH)

        Dim answerBlockSizingInfo As New CumulativeAnswerBlockSizingInfo(m_numberLine.Width, m_numberLine.Height, False, preferredWidth, False)

        Return answerBlockSizingInfo

    End Function


    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)

        Using stringFormat As StringFormat = New StringFormat()

            ' Zero offsets, zoom 1 and drawKey True draw the keyed line at the origin placement
            ' set in AcquireImageSolutionSize.
            m_numberLine.Draw(myGraphics, 0, 0, 1.0F, stringFormat, True, False)

        End Using

    End Sub

#End Region

#Region "drawing"


    ''' <summary>
    ''' MemberwiseClone copies value fields such as the column width, then the value set, line and
    ''' number label are replaced by their own clones.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Make a raw copy of the numberLine object
        Dim clonedExercise As NumberLinesDecimalsExercise = CType(MemberwiseClone(), NumberLinesDecimalsExercise)

        ' Make deep copies of all the reference objects
        clonedExercise.m_valueSet = CType(m_valueSet.Clone, NumberLinesDecimalsValueSet)
        clonedExercise.m_numberLine = CType(m_numberLine.Clone, NumberLinesDecimalsNumberLine)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

        Return clonedExercise

    End Function

    ''' <summary>
    ''' Both get the same offsets; the line already carries its numbering-area shift from
    ''' SetLocationLeft.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ' Draw the exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' Draw the numberLine
        m_numberLine.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub


    Public Sub DrawForAnswerBlock(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ' Note: For answer blocks, we do NOT draw the exercise number

        ' Draw the numberLine
        m_numberLine.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

#End Region

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As XmlWriter

        Return Nothing

    End Function


#End Region


End Class
End Namespace
