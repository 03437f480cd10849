' Lays out and draws one fraction word problem as two stacked rich-text labels, a problem and its
' solution, with an optional answer line under the solution. CreateStructure adds the labels under
' the keys "problem" and "solution", and every later method finds them by those keys.
' RefreshStructureFormat then fills in text, font and colors and measures the labels, after which
' CalculateDimensions or ReCalculateDimensions sizes the exercise and SetLocationLeft and
' SetLocationTop place it. The Adjust methods shift the labels and the answer line by the same
' offset so they stay aligned, and Draw shows the solution only when the key is requested.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace FractionWordProblems

    Public Class ProblemsAdditionExercise : Inherits Items.Exercise

#Region " Variables "

        ''' <summary>
        ''' Holds the problem and solution labels, looked up everywhere by the string keys "problem"
        ''' and "solution".
        ''' </summary>
        Private m_labels As New XRichLabelCollection

        Private m_answerLine As New XLine

        ''' <summary>
        ''' The constructor replaces this default with the value set it is passed.
        ''' </summary>
        Private m_valueSet As New ProblemsAdditionValueSet

#End Region

        Public Sub New(ByVal valueSet As ProblemsAdditionValueSet)

            m_valueSet = valueSet

        End Sub

        Public Overrides Sub CreateStructure()

            ' Clearing first keeps a repeated call from leaving an older pair of labels alongside
            ' the new one.
            m_labels.Clear()

            Dim myLabel = New XRichLabel()
            myLabel.Alignment = StringAlignment.Near
            m_labels.Add(myLabel, "problem")

            myLabel = New XRichLabel()
            myLabel.Alignment = StringAlignment.Near
            m_labels.Add(myLabel, "solution")

        End Sub

        Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal myKeyColor As Color)

            ' A missing font falls back to a 12-point sans-serif font, so callers may pass
            ' Nothing.
            If myFont Is Nothing Then myFont = FontUtilities.GetFullStyleSansSerifFont(12)
            Me.Color = myColor

            ' problem
            m_labels.Item("problem").Text = m_valueSet.ProblemText
            m_labels.Item("problem").Rtf = RichTextUtilities.TextToRtf(m_valueSet.ProblemText, myFont, myColor)
            m_labels.Item("problem").Font = myFont
            m_labels.Item("problem").Color = myColor
            ' The width and height measured here are what CalculateDimensions reads, so this call
            ' must come before it.
            m_labels.Item("problem").CalculateInitialDimensions()

            ' solution
            m_labels.Item("solution").Text = m_valueSet.Solution
            ' The solution is rendered in the key color rather than the normal color, so it stands
            ' out as the answer.
            m_labels.Item("solution").Rtf = RichTextUtilities.TextToRtf(m_valueSet.Solution, myFont, myKeyColor)
            m_labels.Item("solution").Font = myFont
            m_labels.Item("solution").Color = myKeyColor
            m_labels.Item("solution").CalculateInitialDimensions()

        End Sub

        Public Overrides Sub CalculateDimensions()

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End Sub

        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

            ' The inner width leaves out the numbering column; for example a newWidth of 400 with
            ' a 40-wide numbering area gives labels 360 wide.
            Dim newInnerWidth As Integer = newWidth - ExerciseNumberingAreaWidth
            m_labels.Item("problem").Width = newInnerWidth
            m_labels.Item("solution").Width = newInnerWidth

            ' recreate rich text lines with improved wordwrap
            m_labels.Item("problem").CreateRichTextLines(newInnerWidth, False, False, True, 5)
            ' Both labels are rewrapped to the new width; the two calls differ only in their third
            ' argument.
            m_labels.Item("solution").CreateRichTextLines(newInnerWidth, False, True, True, 5)

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End Sub

        Private Sub CalculateInnerWidthHorizontal()

            ' ignore key
            ' key uses linesdisplay but fractions should not wrap so this should always work for key, even if linesdisplay is widest
            Dim problemWidth As Integer = m_labels.Item("problem").Width
            Me.InnerWidth = problemWidth
            Me.OuterWidth = problemWidth + ExerciseNumberingAreaWidth

        End Sub

        Private Sub CalculateInnerHeightHorizontal()

            Me.InnerHeight = m_labels.Item("problem").Height
            Me.InnerHeight += 10
            Me.InnerHeight += m_labels.Item("solution").Height
            ' For example, a problem height of 40, the 10 gap, a solution height of 20 and an
            ' answer line width of 2 give 40 + 10 + 20 + 2 + CInt(20 * 0.2) = 76. The line only
            ' counts when it is visible, so SetAnswerLineOptions must run before the height is
            ' calculated.
            If m_answerLine.Visible Then Me.InnerHeight += m_answerLine.Width + CInt(m_labels.Item("solution").Height * 0.2)

        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer

            Return m_labels.Item("solution").Width

        End Function

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)

            ' The labels start to the right of the numbering column.
            Dim newInnerLeft As Integer = left + ExerciseNumberingAreaWidth

            m_labels.Item("problem").SetLocationLeft(newInnerLeft)
            m_labels.Item("solution").SetLocationLeft(newInnerLeft)

            ' answer line
            m_answerLine.X1 = m_labels.Item("solution").Left
            ' X2 works out to left + columnWidth, so the answer line runs from the solution's left
            ' edge to the right edge of the column.
            m_answerLine.X2 = m_labels.Item("solution").Left + columnWidth - ExerciseNumberingAreaWidth

        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            MyBase.SetLocationTop(top)

            m_labels.Item("problem").SetLocationTop(top)

            ' The 10-unit gap is the same one that CalculateInnerHeightHorizontal adds between the
            ' two labels.
            Dim newInnerTop As Integer = top + m_labels.Item("problem").Height + 10
            m_labels.Item("solution").SetLocationTop(newInnerTop)

            ' answer line
            m_answerLine.Y1 = m_labels.Item("solution").Top + CInt(m_labels.Item("solution").Height * 1.2)
            m_answerLine.Y2 = m_labels.Item("solution").Top + CInt(m_labels.Item("solution").Height * 1.2)

        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

            ' Only the solution label takes the key color; the problem label keeps its normal
            ' color.
            m_labels.Item("solution").Color = keyColor

        End Sub

        Public Overrides Function Edit() As Boolean

            Utilities.ShowNoEditorMessage()
            ' Returning False tells the caller that nothing was edited.
            Return False

        End Function

        Public Overrides Function AcquireStringSolution() As String

            ' Braces and spacing markers are stripped out, so callers get the solution as a plain
            ' string.
            Return FractionUtilities.StripBracesAndSpacingMarker(m_valueSet.Solution)

        End Function

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth

        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            MyBase.AdjustLocationLeft(leftAdjustment)

            ' adjust each label by exercise adjustment
            For Each label As XRichLabel In m_labels
                label.AdjustLocationLeft(leftAdjustment)
            Next

            ' adjust each line by exercise adjustment
            m_answerLine.X1 += leftAdjustment
            ' Both ends of the line are moved by the same offset as the labels, so the line stays
            ' under the solution.
            m_answerLine.X2 += leftAdjustment

        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            MyBase.AdjustLocationTop(topAdjustment)

            ' adjust each label by exercise adjustment
            For Each label As XRichLabel In m_labels
                label.AdjustLocationTop(topAdjustment)
            Next

            ' adjust each line by exercise adjustment
            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment

        End Sub

        Public Overrides Function Clone() As Object

            ' MemberwiseClone copies only references, so each reference field, including the base
            ' class's ExerciseNumber, is then replaced with its own clone. This keeps the copy
            ' from sharing labels or the line with the original.
            Dim clonedAdditionExercise As ProblemsAdditionExercise = CType(MemberwiseClone(), ProblemsAdditionExercise)

            clonedAdditionExercise.m_valueSet = CType(m_valueSet.Clone(), ProblemsAdditionValueSet)
            clonedAdditionExercise.m_labels = CType(m_labels.Clone(), XRichLabelCollection)
            clonedAdditionExercise.m_answerLine = CType(m_answerLine.Clone(), XLine)

            ' base class variable cloning
            clonedAdditionExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

            Return clonedAdditionExercise

        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            ' numbering area
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' labels
            For Each label As XRichLabel In m_labels
                ' The solution is drawn only for key output, while the problem label is always
                ' drawn.
                If label.Key = "solution" Then
                    If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            ' draw lines
            If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)

        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter

            Return Nothing

        End Function

    End Class

End Namespace
