' Lays out and draws one number-problem exercise from a value set passed to the constructor, using
' two text labels keyed "solution" and "problem" and an answer line under the solution label.
' CreateStructure must run first, because every other member looks the labels up by those keys.
' RefreshStructureFormat then loads the texts and measures the labels. CalculateDimensions or
' ReCalculateDimensions derives the exercise size, and SetLocationLeft and SetLocationTop place
' the labels and the line. The Adjust methods later shift all of them by one offset, and Draw
' shows the solution label only when the key is requested.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Algebra
    Public Class NumberProblemsExercise
        Inherits Exercise

        Public Sub New(ByVal valueSet As NumberProblemsValueSet)
            m_valueSet = valueSet
        End Sub

#Region "Instance Fields"
        ''' <summary>
        ''' Holds the two labels under the keys "solution" and "problem"; the key lookups elsewhere
        ''' depend on CreateStructure having added both.
        ''' </summary>
        Private m_labels As New XLabelCollection
        Private m_answerLine As New XLine
        ''' <summary>
        ''' Field initializers run before the constructor body, so the value set passed to the
        ''' constructor replaces this default.
        ''' </summary>
        Private m_valueSet As New NumberProblemsValueSet
#End Region

#Region "Overridden Methods"
        Public Overrides Sub CreateStructure()
            ' Clearing first means a repeated call rebuilds the two labels instead of adding to
            ' the ones already there.
            m_labels.Clear()
            Dim myLabel As XLabel = New XLabel
            myLabel.Alignment = Drawing.StringAlignment.Near
            m_labels.Add(myLabel, "solution")

            myLabel = New XLabel
            myLabel.Alignment = Drawing.StringAlignment.Near
            m_labels.Add(myLabel, "problem")
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color,
                          ByVal keyColor As Drawing.Color)
            ' A missing font falls back to a 12-point sans-serif font.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
            End If
            Me.Color = color
            m_labels("solution").Text = m_valueSet.ProblemSolution
            m_labels("problem").Text = m_valueSet.ProblemText
            ' Each label is measured only after its text and font are set, so its Width and Height
            ' match the new content; the solution label's color is then overridden with the key
            ' color.
            For Each label As XLabel In m_labels
                label.Font = font
                label.CalculateDimensions()
                label.Color = color
            Next
            m_labels("solution").Color = keyColor
            ' SetAnswerLineOptions also sets this color, so whichever of the two runs last decides
            ' the line color.
            m_answerLine.Color = color
        End Sub

        Public Overrides Sub CalculateDimensions()
            ' This method calculates the inner width and height of the exercise.
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
            ' The problem label gets the given width minus the numbering area, and its height is
            ' recomputed for that width; for example, 400 minus a 30-wide numbering area gives
            ' 370.
            m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
            m_labels("problem").CalculateHeight()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            Dim newWidth As Integer
            ' Inner width is the solution width, a 4-unit gap and the problem width; with 60 and
            ' 370 that is 434, and outer width adds the numbering area, giving 464.
            newWidth += m_labels("solution").Width
            newWidth += 4
            newWidth += m_labels("problem").Width
            InnerWidth = newWidth
            OuterWidth = newWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' Height comes from the problem label alone.
            InnerHeight = m_labels("problem").Height
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("solution").Width
        End Function

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            'The left location of the exercise number area is the same as the
            'location of the exercise (as a whole).
            Dim newLeft As Integer = left + ExerciseNumberingAreaWidth
            m_labels("solution").Left = newLeft
            ' The problem label starts AnswerLineWidth plus 4 past the solution label. With left
            ' 10, a numbering area of 30 and an AnswerLineWidth of 80, the solution sits at 40,
            ' the problem at 124, and the line spans 40 to 120.
            newLeft += AnswerLineWidth + 4
            m_labels("problem").Left = newLeft
            m_answerLine.X1 = m_labels("solution").Left
            m_answerLine.X2 = m_labels("solution").Left + AnswerLineWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            'All the following properties are part of the exercise.
            'Their top is the same as the location of the exercise
            ' as a whole.
            For Each label As XLabel In m_labels
                label.Top = Me.Top
            Next
            ' The line sits at the bottom edge of the solution label, so the labels must already
            ' be measured and moved to their new top.
            m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
            m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            m_labels("solution").Color = keyColor
        End Sub

        ''' <summary>
        ''' Shows a message and returns False to report that nothing was edited.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

#End Region

        Public Overrides Function AcquireStringSolution() As String
            Return m_valueSet.ProblemSolution
        End Function

        ''' <summary>
        ''' Simply applies the answerLineOptions to the exercise's answer line.
        ''' </summary>
        ''' <param name="answerLineOptions"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Every part moves by the same offset, so the relative layout set by the SetLocation
            ' methods is kept.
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
            ' MemberwiseClone copies only references, so the lines below give the copy its own
            ' value set, labels, line and number label instead of sharing the original's.
            Dim myNewObject As NumberProblemsExercise = CType(MemberwiseClone(), NumberProblemsExercise)
            myNewObject.m_valueSet = CType(m_valueSet.Clone(), NumberProblemsValueSet)
            myNewObject.m_labels = CType(m_labels.Clone(), XLabelCollection)
            myNewObject.m_answerLine = CType(m_answerLine.Clone(), XLine)
            myNewObject.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

            Return myNewObject
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' The number and the problem label are always drawn, the solution label only when
            ' drawKey is set, and the answer line only while it is visible.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each label As XLabel In m_labels
                If label.Key = "solution" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next
            If m_answerLine.Visible = True Then
                m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        End Sub

        Public Overrides Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            Return Nothing
        End Function

    End Class

End Namespace
