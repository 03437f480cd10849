' Lays out a percent word problem as one exercise: the problem text on top, the solution text 10
' units below it, and an optional answer line along the bottom edge of the solution.
' RefreshStructureFormat, the sizing methods and the placement methods all look up the "problem"
' and "solution" labels that CreateStructure adds. Layout sets sizes first through
' CalculateDimensions or ReCalculateDimensions, then positions through SetLocationLeft and
' SetLocationTop, and both leave room for the exercise numbering area on the left. The solution
' label also serves as the answer key: it takes keyColor and is drawn only when drawKey is set.
Imports ZallaLor.MathResourceStudio7.Components

Namespace WordProblems
    Public Class ProblemsPercentExercise
        Inherits Items.Exercise

        Private m_labels As New XLabelCollection
        Private m_answerLine As New XLine
        Private m_valueSet As New ProblemsPercentValueSet

        ''' <summary>
        ''' Only stores the value set; the labels exist after CreateStructure runs.
        ''' </summary>
        Public Sub New(ByVal valueSet As ProblemsPercentValueSet)
            m_valueSet = valueSet
        End Sub

        Public Overrides Sub CreateStructure()
            m_labels.Clear()

            Dim label As XLabel

            label = New XLabel
            label.Alignment = StringAlignment.Near
            m_labels.Add(label, "solution")

            label = New XLabel
            label.Alignment = StringAlignment.Near
            m_labels.Add(label, "problem")
        End Sub

        Public Sub RefreshStructureFormat(font As Font,
                                          color As Color,
                                          keyColor As Color)
            ' A missing font falls back to a sans-serif font of size 12, so the labels can always
            ' be measured.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12)
            End If

            Me.Color = color

            ' problem and solution text
            m_labels.Item("solution").Text = m_valueSet.Solution
            m_labels.Item("problem").Text = m_valueSet.ProblemText

            ' The font is set before CalculateDimensions so each label is measured with the font
            ' it will be drawn in; the solution color set in this loop is then replaced by
            ' keyColor.
            For Each label As XLabel In m_labels
                label.Font = font
                label.CalculateDimensions()
                label.Color = color
            Next
            m_labels.Item("solution").Color = keyColor

            ' answer line
            m_answerLine.Color = color
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
            ' The problem text fills the width left after the numbering area, for example 400 - 30
            ' = 370, and its height is recomputed for that width.
            m_labels.Item("problem").Width = newWidth - ExerciseNumberingAreaWidth
            m_labels.Item("problem").CalculateHeight()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            Dim width As Integer = m_labels.Item("problem").Width
            InnerWidth = width
            ' The outer width adds the numbering area back, so 370 + 30 gives 400 again.
            OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' Height stacks the problem, the 10-unit gap, the solution and the answer line's
            ' thickness when it is visible, for example 40 + 10 + 20 + 2 = 72.
            ' SetAnswerLineOptions must run before this for the line to be counted.
            InnerHeight = m_labels.Item("problem").Height
            InnerHeight += 10
            InnerHeight += m_labels.Item("solution").Height
            If m_answerLine.Visible Then
                InnerHeight += m_answerLine.Width
            End If
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels.Item("solution").Width
        End Function

        Public Overrides Sub SetLocationLeft(left As Integer,
                                             columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Both labels start just right of the numbering area.
            Dim daLeft As Integer = left + ExerciseNumberingAreaWidth
            m_labels.Item("problem").Left = daLeft
            m_labels.Item("solution").Left = daLeft
            m_answerLine.X1 = m_labels.Item("solution").Left
            ' The answer line spans the column minus the numbering area: with left 100, numbering
            ' 30 and column 300, it runs from X1 130 to X2 400.
            m_answerLine.X2 = m_labels.Item("solution").Left + columnWidth - ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            m_labels.Item("problem").Top = top
            m_labels.Item("solution").Top = top + m_labels.Item("problem").Height + 10
            ' Y1 and Y2 match, so the line is horizontal at the solution's bottom edge.
            m_answerLine.Y1 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
            m_answerLine.Y2 = m_labels.Item("solution").Top + m_labels.Item("solution").Height
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            m_labels.Item("solution").Color = keyColor
        End Sub

        ''' <summary>
        ''' This exercise has no editor, so Edit always reports that nothing was changed.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Return m_valueSet.Solution
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Shifting every part by the same amount keeps the layout that SetLocationLeft built.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            For Each label As XLabel In m_labels
                label.Left += leftAdjustment
            Next
            m_answerLine.X1 += leftAdjustment
            m_answerLine.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            For Each label As XLabel In m_labels
                label.Top += topAdjustment
            Next
            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references only, so the value set, labels, line and number
            ' label are replaced with clones to keep the copy from sharing them with the original.
            Dim exercise As ProblemsPercentExercise = DirectCast(MemberwiseClone(), ProblemsPercentExercise)
            exercise.m_valueSet = DirectCast(m_valueSet.Clone(), ProblemsPercentValueSet)
            exercise.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
            exercise.m_answerLine = DirectCast(m_answerLine.Clone(), XLine)
            exercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
            Return exercise
        End Function

        Public Overrides Sub Draw(graphics As Graphics,
                                  offsetLeft As Integer,
                                  offsetTop As Integer,
                                  zoom As Single,
                                  myStringFormat As StringFormat,
                                  drawKey As Boolean,
                                  toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each label As XLabel In m_labels
                ' The solution is skipped unless the key is drawn, but the answer line below is
                ' drawn whenever it is visible, whether or not drawKey is set.
                If label.Key = "solution" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next
            If m_answerLine.Visible Then
                m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        End Sub

        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            Return Nothing
        End Function
    End Class

End Namespace
