' Lays out and draws one word problem as a numbered exercise: a problem label, a solution label
' below it, and an optional answer line under the solution. CreateStructure builds the two labels
' under the keys "problem" and "solution", and every other method finds them by those keys, so it
' must run first. RefreshStructureFormat fills and styles the labels. CalculateDimensions or
' ReCalculateDimensions then sizes the exercise before SetLocationLeft and SetLocationTop place
' it. The Adjust methods shift parts that are already placed.
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace ConsumerMath
Public Class ShoppingProblems2Exercise
    Inherits Exercise
    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    Private m_valueSet As New ShoppingProblems2ValueSet

    Public Sub New(valueSet As ShoppingProblems2ValueSet)
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        m_labels.Clear()

        'solution answer
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "solution")

        'problem text
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        ' A missing font falls back to a 12-point sans serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        MyBase.Color = color

        'set the label text
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        'set the style of all labels
        For Each label As XLabel In m_labels
            label.Font = font
            ' Dimensions are measured after the font is assigned, since the label size depends on
            ' it.
            label.CalculateDimensions()
            label.Color = color
        Next

        ' The loop gives every label the common color, so the solution's key color must be set
        ' afterwards. The answer line's color is also set by SetAnswerLineOptions, and whichever
        ' call runs last wins.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        'set the problem width to the current column width
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        'recalculate everything else like normal
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        'note that solution isn't in the width, since it is always short
        Dim width As Integer = m_labels("problem").Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Stacks the problem, a 10-pixel gap, the solution and, when visible, the line thickness.
        ' For example, heights 40 and 15 with a visible line of width 2 give 67.
        InnerHeight = m_labels("problem").Height
        'spacing
        InnerHeight += 10
        InnerHeight += m_labels("solution").Height

        'answer line
        If m_answerLine.Visible Then InnerHeight += m_answerLine.Width
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        'just assume the answer is pretty small, then you won't need the answer line at all
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim mainLeft As Integer = left + ExerciseNumberingAreaWidth

        'set all labels
        m_labels("problem").Left = mainLeft
        m_labels("solution").Left = mainLeft

        m_answerLine.X1 = m_labels("solution").Left
        ' The line starts at the solution's left edge and has length columnWidth minus the
        ' numbering area, so it reaches the column's right side.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top
        ' This 10-pixel gap must match the one added in CalculateInnerHeightHorizontal, or the
        ' computed height and the placed labels disagree.
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        ' The line lies along the solution label's bottom edge.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the solution label takes the key color.
        m_labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust all labels
        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'adjust labels
        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so the value set, labels, answer line and
        ' number label are cloned to keep later edits to the copy from reaching the original.
        Dim copy As ShoppingProblems2Exercise = CType(MemberwiseClone(), ShoppingProblems2Exercise)

        copy.m_valueSet = CType(m_valueSet.Clone(), ShoppingProblems2ValueSet)

        copy.m_labels = CType(m_labels.Clone(), XLabelCollection)
        copy.m_answerLine = CType(m_answerLine.Clone(), XLine)

        copy.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return copy
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw all labels
        For Each label As XLabel In m_labels
            ' The solution is drawn only for the answer key, and the problem is always drawn.
            If label.Key = "solution" Then
                'solution
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                'everything else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        ' The answer line depends only on its visibility, not on drawKey.
        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function
End Class
End Namespace
