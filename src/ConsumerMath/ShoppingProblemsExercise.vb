Imports System.Drawing.Text
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace ConsumerMath

''' <summary>
''' Shows one shopping problem as a wrapped sentence, with the key answer in a label on its left
''' above an answer line, after the exercise number area.
''' </summary>
Public Class ShoppingProblemsExercise
    Inherits Exercise
#Region " Structure Variables "

    ''' <summary>
    ''' Labels are keyed "solution" and "problem", and other members look them up by those keys, so
    ''' both keys must exist before any layout or drawing.
    ''' </summary>
    Private m_labels As New XLabelCollection 'collection of XLabels to hold equation parts

    'Answer line for drawing to screen and printer
    Private m_answerLine As New XLine

#End Region 'structure variables

    Private m_valueSet As New ShoppingProblemsValueSet

#Region " Constructors "
    ''' <summary>
    ''' Constructs new instance of ShoppingProblemsExercise Object
    ''' </summary>
    ''' <param name="valueSet">ValueSet</param>
    Public Sub New(ByVal valueSet As ShoppingProblemsValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

#Region " Structure Methods "

    ''' <summary>
    ''' Creates the structure of a ShoppingProblemsExercise
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Clearing first lets this run again without adding duplicate keys. Solution is added
        ' first, so it is also drawn first.
        m_labels.Clear()
        Dim partLabel As New XLabel
        partLabel.Alignment = StringAlignment.Near
        m_labels.Add(partLabel, "solution")

        partLabel = New XLabel
        partLabel.Alignment = StringAlignment.Near
        m_labels.Add(partLabel, "problem")
    End Sub

    ''' <summary>
    ''' Sets font and color of all XLabels
    ''' </summary>
    ''' <param name="font">Font</param>
    ''' <param name="color">Color</param>
    ''' <param name="keyColor">Key Color</param>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'Use this method instead of the base version because the base version does not have a color for key items
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        ' Label text is loaded from the value set before the loop, so CalculateDimensions measures
        ' the current problem and answer.
        Me.Color = color
        m_labels.Item("solution").Text = m_valueSet.ProblemSolution
        m_labels.Item("problem").Text = m_valueSet.ProblemText

        For Each partLabel As XLabel In m_labels
            partLabel.Font = font
            partLabel.CalculateDimensions()
            partLabel.Color = color
        Next
        ' This must follow the loop, which gives every label the normal color; the key color then
        ' overrides it for the answer only.
        m_labels.Item("solution").Color = keyColor
        ' SetAnswerLineOptions also sets the line color, so whichever of the two runs last decides
        ' it.
        m_answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Calculates dimensions of exercise
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Recalculates Dimensions of Shopping Problems Exercise
    ''' </summary>
    ''' <param name="newWidth">New Inner Width</param>
    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        ' Only the problem label wraps to the new width, less the numbering area. Its height is
        ' then measured again before the inner size is recomputed.
        m_labels.Item("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels.Item("problem").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Calculates dimensions of exercise horizontally
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        ' For example, a solution width of 60, the 4-unit gap and a problem width of 300 give
        ' InnerWidth 364.
        Dim width As Integer
        width += m_labels.Item("solution").Width
        width += 4
        width += m_labels.Item("problem").Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates inner height of exercise horizontally
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        ' Height follows the problem label only; the solution label's height is not counted.
        InnerHeight = m_labels.Item("problem").Height
    End Sub

    ''' <summary>
    ''' Acquires left label width
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels.Item("solution").Width
    End Function

    ''' <summary>
    ''' Sets Location of Exercise by left only
    ''' </summary>
    ''' <param name="left">Left</param>
    ''' <param name="columnWidth">The width of the column</param>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' For example, left 100, numbering width 30 and AnswerLineWidth 80 put the solution at 130
        ' and the problem at 214. The gap uses the answer line width, not the solution text width.
        Dim modLeft As Integer = left + ExerciseNumberingAreaWidth

        m_labels.Item("solution").Left = modLeft
        modLeft += AnswerLineWidth + 4
        m_labels.Item("problem").Left = modLeft

        ' The answer line spans exactly AnswerLineWidth from the solution label's left edge.
        m_answerLine.X1 = m_labels.Item("solution").Left
        m_answerLine.X2 = m_labels.Item("solution").Left + AnswerLineWidth
    End Sub

    ''' <summary>
    ''' Sets Location of Exercise by top only
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each partLabel As XLabel In m_labels
            ' Every label shares the exercise top, so the answer sits level with the first line of
            ' the problem.
            partLabel.Top = Me.Top
        Next
        ' The line lies at the bottom of the solution label, so the label height must be
        ' calculated before this runs.
        m_answerLine.Y1 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
        m_answerLine.Y2 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
    End Sub

    ''' <summary>
    ''' Applies Key Color Change
    ''' </summary>
    ''' <param name="keyColor">Key Color</param>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the answer label is recolored; the answer line keeps its own color.
        m_labels.Item("solution").Color = keyColor
    End Sub

#End Region

#Region " Editing Methods "

    ''' <summary>
    ''' Edits the Exercise
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ShowNoEditorMessage()
        ' No editor exists for this exercise, so this always returns False after the message.
        Return False
    End Function

    ''' <summary>
    ''' Acquire solution as a string
    ''' </summary>
    ''' <returns>Solution (String)</returns>
    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.ProblemSolution
    End Function

    ''' <summary>
    ''' Sets Answer Line Options specific to the Exercise
    ''' </summary>
    ''' <param name="answerLineOptions">Answer Line Options</param>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Adjusts location left by adjustment
    ''' </summary>
    ''' <param name="leftAdjustment">Amount to adjust left side by</param>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' Labels and answer line move by the same delta as the base, which keeps their layout
        ' relative to the exercise.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each partLabel As XLabel In m_labels
            partLabel.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' Adjusts location top by adjustment
    ''' </summary>
    ''' <param name="topAdjustment">Amount to adjust top by</param>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each partLabel As XLabel In m_labels
            partLabel.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

#End Region 'editing methods

#Region " Functional Methods "

    ''' <summary>
    ''' Creates a deep copy of the Shopping Problems Exercise
    ''' </summary>
    ''' <returns>The deep copy of the Shopping Problems Exercise as an object</returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields. Each of these is replaced with its own clone so
        ' that laying out or recoloring the copy leaves the original as it was.
        Dim shoppingProblem = DirectCast(MyBase.MemberwiseClone, ShoppingProblemsExercise)
        shoppingProblem.m_valueSet = DirectCast(m_valueSet.Clone(), ShoppingProblemsValueSet)

        shoppingProblem.m_labels = DirectCast(m_labels.Clone, XLabelCollection)
        shoppingProblem.m_answerLine = DirectCast(m_answerLine.Clone, XLine)
        shoppingProblem.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

        Return shoppingProblem
    End Function


    ''' <summary>
    ''' Draws Shopping Problems Exercise
    ''' </summary>
    ''' <param name="graphics">Base Graphics Object</param>
    ''' <param name="offsetLeft">The Offset to be drawn at the first column</param>
    ''' <param name="offsetTop">The Offset to be printed near the top</param>
    ''' <param name="zoom">The zoom ratio for screen display of exercise</param>
    ''' <param name="myStringFormat">The StringFormat that applies to this component</param>
    ''' <param name="drawKey">Whether or not we are to draw the key</param>
    ''' <param name="toPrinter">Whether or not we are printing to a printer</param>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The number and problem are always drawn. The answer label is drawn only for the key,
        ' while a visible answer line appears on both copies.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each partLabel As XLabel In m_labels
            If partLabel.Key = "solution" Then
                If drawKey Then partLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                partLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        'Draw Answer Line if it is visible
        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

#End Region

#Region " Write XML Method "

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

#End Region


End Class

End Namespace
