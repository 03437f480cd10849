Imports System.Drawing
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace ConsumerMath

Public Class CompoundInterestExercise
    Inherits Exercise

    Private m_labels As XLabelCollection = New XLabelCollection
    Private m_answerLine As XLine = New XLine
    Private m_valueSet As CompoundInterestValueSet = New CompoundInterestValueSet

    Public Sub New(ByVal valueSet As CompoundInterestValueSet)
        m_valueSet = valueSet
    End Sub


    'CreateStructure - Adds initial wrapper 
    '   text elements to array
    Public Overrides Sub CreateStructure()
        ' Clear first so repeated calls do not add duplicate keys. The rest of the class looks
        ' labels up by "solution" and "problem", so this must run before any other layout call.
        m_labels.Clear()
        Dim exerciseLabel As XLabel = New XLabel()
        exerciseLabel.Alignment = StringAlignment.Near
        m_labels.Add(exerciseLabel, "solution")

        exerciseLabel = New XLabel()
        exerciseLabel.Alignment = StringAlignment.Near
        m_labels.Add(exerciseLabel, "problem")
    End Sub


    Public Overloads Sub RefreshStructureFormat(ByVal font As Font, _
            ByVal color As Color, _
            ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans serif.
        If (font Is Nothing) Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color

        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText


        ' Font is set before CalculateDimensions because the label size depends on it.
        For Each myLabel As XLabel In m_labels
            myLabel.Font = font
            myLabel.CalculateDimensions()
            myLabel.Color = color
        Next
        ' Runs after the loop so the key color overrides the shared color set there.
        m_labels("solution").Color = keyColor

        m_answerLine.Color = color

    End Sub

    'CalculateDimensions
    '   Calculates the dimensions of all the components.
    '   Called from Exercise
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    'ReCalculateDimensions
    '    It needs to set the dimensions for the label, then get calculated
    '    as if they had all been set at the same time.  Keeping width at
    '    full right margin, the labels will expand their height and 
    '    CalculateInnerHeight will push the answer line down
    Public Sub ReCalculateDimensions(ByVal newWidth As Integer)

        ' The problem label fills the width to the right of the numbering area. Its height is
        ' recalculated so wrapped text grows downwards before the exercise height is summed.
        m_labels("problem").Width = newWidth - Me.ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        'With only width expanding for the label
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    'CalculateInnerWidthHorizontal - calculates the horizontal
    '       width based on the row
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = m_labels("problem").Width
        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    'CalculateInnerHeightHorizontal - vertical height is the height of
    '   both label rows, the gap between them, plus the answer line width
    '   when the answer line is visible
    Private Sub CalculateInnerHeightHorizontal()

        'Add height of the two labels
        Me.InnerHeight = m_labels("problem").Height

        ' This gap must stay equal to the 10 used in SetLocationTop, or the summed height will not
        ' match where the labels are placed.
        Me.InnerHeight += 10

        ' The solution height is counted even when the key is hidden, so the layout is the same
        ' with and without answers.
        Me.InnerHeight += m_labels("solution").Height

        If (m_answerLine.Visible) Then
            Me.InnerHeight += m_answerLine.Width
        End If

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function


    'This sets the Top and Left coordinates for all the costituent parts
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim newLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        m_labels("problem").Left = newLeft
        m_labels("solution").Left = newLeft

        m_answerLine.X1 = m_labels("solution").Left
        ' X2 works out to left + columnWidth. For example, left 50, numbering width 30 and column
        ' 400 give a line from 80 to 450.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth

    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top
        'This 10 is a gap so that the two labels go together
        m_labels("solution").Top = top + m_labels("problem").Height + 10
        ' Y1 and Y2 are equal, so the answer line runs horizontally along the bottom of the
        ' solution label.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height

    End Sub


    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As ZallaLor.MathResourceStudio7.Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Every part moves by the same amount, so the layout set by SetLocationLeft keeps its
        ' shape.
        For Each myLabel As XLabel In m_labels
            myLabel.Left = myLabel.Left + leftAdjustment
        Next

        m_answerLine.X1 = m_answerLine.X1 + leftAdjustment
        m_answerLine.X2 = m_answerLine.X2 + leftAdjustment

    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each myLabel As XLabel In m_labels
            myLabel.Top = myLabel.Top + topAdjustment
        Next
        m_answerLine.Y1 = m_answerLine.Y1 + topAdjustment
        m_answerLine.Y2 = m_answerLine.Y2 + topAdjustment
    End Sub


    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the value set, labels, answer line and
        ' number label are copied separately below. Without that, moving or recoloring the clone
        ' would change the original too.
        Dim compoundInterestExercise As CompoundInterestExercise = CType(Me.MemberwiseClone, CompoundInterestExercise)

        compoundInterestExercise.m_valueSet = CType(m_valueSet.Clone(), CompoundInterestValueSet)

        compoundInterestExercise.m_labels = CType(m_labels.Clone(), XLabelCollection)
        compoundInterestExercise.m_answerLine = CType(m_answerLine.Clone(), XLine)

        compoundInterestExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        Return compoundInterestExercise
    End Function


    'Draw merely calls .Draw on all the components
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, _
            offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, _
            drawKey As Boolean, toPrinter As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each myLabel As XLabel In m_labels
            ' The solution label is the answer key and is drawn only when drawKey is set. The
            ' answer line is drawn whenever it is visible.
            If (myLabel.Key = "solution") Then
                If (drawKey) Then
                    myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub


    'WriteXml - returns Nothing
    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function
End Class
End Namespace
