' Lays out and draws a worksheet exercise that shows a word problem's text above its solution
' text, with an optional answer line under the solution. The problem and solution text come from
' the value set given to the constructor. CreateStructure makes the two keyed labels.
' RefreshStructureFormat fills in their text, font and colors and measures them. The sizing and
' placing methods then read those measurements, so the calls must run in that order. The solution
' label is drawn only when the key is requested.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Xml

Namespace WordProblems

Public Class ProblemsDivisionExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Other methods look labels up by the keys "solution" and "problem", so both must exist before
    ''' any of them runs.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    Private m_valueSet As New ProblemsDivisionValueSet

    Public Sub New(valueSet As ProblemsDivisionValueSet)
        m_valueSet = valueSet
    End Sub
    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure run again without adding duplicate keys.
        m_labels.Clear()
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "solution")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")
    End Sub
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)

        If font Is Nothing Then
            ' When no font is given, a 12-size sans serif font is used.
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        Me.Color = color

        m_labels.Item("solution").Text = m_valueSet.Solution

        m_labels.Item("problem").Text = m_valueSet.ProblemText

        For Each Label As XLabel In m_labels
            Label.Font = font
            ' Each label is measured right after its font changes, so later width and height reads
            ' match the current text and font.
            Label.CalculateDimensions()
            Label.Color = color
        Next

        ' This runs after the loop so the key color overrides the general color on the solution
        ' label only.
        m_labels.Item("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub
    Public Overrides Sub CalculateDimensions()
        Call CalculateInnerWidthHorizontal()
        Call CalculateInnerHeightHorizontal()
    End Sub
    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        ' The numbering area is taken off the width and the height is remeasured. For example,
        ' newWidth 400 with a numbering area of 30 gives a 370-wide label, and
        ' CalculateInnerWidthHorizontal makes OuterWidth 400 again.
        m_labels.Item("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels.Item("problem").CalculateHeight()

        Call CalculateInnerWidthHorizontal()
        Call CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = m_labels.Item("problem").Width
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Height is the problem height, a 10-unit gap, the solution height, and the answer line width
    ''' when the line is visible. For example, 40 + 10 + 20 + 2 gives 72.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels.Item("problem").Height

        InnerHeight += 10

        InnerHeight += m_labels.Item("solution").Height

        If m_answerLine.Visible = True Then
            InnerHeight += m_answerLine.Width
        End If
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels.Item("solution").Width
    End Function
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth

        m_labels.Item("problem").Left = labelLeft
        m_labels.Item("solution").Left = labelLeft

        m_answerLine.X1 = m_labels.Item("solution").Left
        ' For example, left 100, numbering area 30 and column width 300 give X1 130 and X2 400.
        m_answerLine.X2 = m_labels.Item("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        m_labels.Item("problem").Top = top

        ' This 10-unit gap must match the one added in CalculateInnerHeightHorizontal, or the
        ' placed labels won't fit the computed height.
        m_labels.Item("solution").Top = top + m_labels.Item("problem").Height + 10
        ' Y1 and Y2 are equal, so the line is horizontal along the solution label's bottom edge.
        m_answerLine.Y1 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
        m_answerLine.Y2 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_labels.Item("solution").Color = keyColor
    End Sub
    Public Overrides Function Edit() As Boolean
        ' No editor exists for this exercise, so the False return reports that nothing was
        ' changed.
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
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Labels and the answer line move by the same amount, so their layout relative to each
        ' other stays the same.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub
    Public Overrides Function Clone() As Object
        Dim o As ProblemsDivisionExercise
        ' MemberwiseClone copies only the references, so each reference field is replaced with its
        ' own Clone. Otherwise the copy would share labels, line and value set with the original.
        o = CType(Me.MemberwiseClone, ProblemsDivisionExercise)
        o.m_valueSet = CType(m_valueSet.Clone, ProblemsDivisionValueSet)
        o.m_labels = CType(m_labels.Clone, XLabelCollection)
        o.m_answerLine = CType(m_answerLine.Clone, XLine)
        o.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return o
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each Label As XLabel In m_labels
            ' The answer line below is drawn whenever it is visible, even when the solution is
            ' hidden.
            If Label.Key = "solution" Then
                If drawKey = True Then
                    Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If m_answerLine.Visible = True Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub
    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function
End Class
End Namespace
