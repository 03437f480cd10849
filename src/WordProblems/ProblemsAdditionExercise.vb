' Lays out one word-problem exercise as a problem label, with a solution label 10 units below it
' and an optional answer line under the solution. Callers must construct it with a value set, call
' CreateStructure to make the keyed labels, and then call RefreshStructureFormat to fill and style
' them before sizing, positioning or drawing. The sizing methods derive the exercise's inner and
' outer size from the label heights, and the location methods place the labels relative to the
' base numbering area. Draw shows the solution only when the key is drawn.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Drawing
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties

Namespace WordProblems
    Public Class ProblemsAdditionExercise
        Inherits Exercise

        ''' <summary>
        ''' Holds two labels reached by the keys "solution" and "problem", which every other method
        ''' indexes by key.
        ''' </summary>
        Private m_labels As New XLabelCollection

        ''' <summary>
        ''' Its Width is used as line thickness and also counts toward the exercise height when the
        ''' line is visible.
        ''' </summary>
        Private m_answerLine As New XLine

        Private m_valueSet As New ProblemsAdditionValueSet

        Public Sub New(ByVal valueSet As ProblemsAdditionValueSet)
            m_valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Clears the collection first, so calling this again leaves only the two keyed labels and
        ''' no duplicates.
        ''' </summary>
        Public Overrides Sub CreateStructure()

            m_labels.Clear()
            Dim x As XLabel
            x = New XLabel()
            x.Alignment = StringAlignment.Near
            m_labels.Add(x, "solution")

            x = New XLabel
            x.Alignment = StringAlignment.Near
            m_labels.Add(x, "problem")

        End Sub

        ''' <summary>
        ''' Copies the value set's texts into the labels and measures each label in the chosen font.
        ''' The solution label then gets keyColor instead of color.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

            ' A missing font falls back to a 12-point sans-serif font.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12)
            End If
            Me.Color = color

            m_labels("solution").Text = m_valueSet.Solution
            m_labels("problem").Text = m_valueSet.ProblemText

            For Each x As XLabel In m_labels
                x.Font = font
                x.CalculateDimensions()
                x.Color = color
            Next

            m_labels("solution").Color = keyColor
            m_answerLine.Color = color

        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Fits the problem label to the column minus the numbering area; for example, newWidth 300
        ''' with a 30-wide numbering area gives a 270-wide label and an outer width of 300 again.
        ''' </summary>
        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
            m_labels("problem").Width = newWidth - MyBase.ExerciseNumberingAreaWidth
            m_labels("problem").CalculateHeight()

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            Dim newWidth As Integer = m_labels("problem").Width
            InnerWidth = newWidth
            OuterWidth = newWidth + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Stacks the problem height, a 10-unit gap and the solution height; with heights 40 and 20
        ''' and a visible 2-wide line, the inner height is 72.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            InnerHeight = m_labels("problem").Height
            ' This gap must match the 10-unit offset used in SetLocationTop.
            InnerHeight += 10
            InnerHeight += m_labels("solution").Height


            If m_answerLine.Visible Then
                InnerHeight += m_answerLine.Width
            End If

        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("solution").Width
        End Function

        ''' <summary>
        ''' The problem and solution labels share one left edge just past the numbering area.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim baseLeft As Integer = left + ExerciseNumberingAreaWidth
            m_labels("problem").Left = baseLeft
            m_labels("solution").Left = baseLeft

            m_answerLine.X1 = m_labels("solution").Left
            ' The line ends at left plus columnWidth; for example, left 100, numbering 30 and
            ' column 200 give X1 130 and X2 300.
            m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            m_labels("problem").Top = top
            ' Places the solution below the problem using its current height, so the sizing
            ' methods must run before this.
            m_labels("solution").Top = top + m_labels("problem").Height + 10

            ' Both Y values are equal, so the answer line is horizontal and sits along the
            ' solution label's bottom edge.
            m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
            m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            m_labels("solution").Color = keyColor
        End Sub

        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Return m_valueSet.Solution
        End Function

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Adjusts the left location of this Exercise object by the value specified.
        ''' </summary>
        ''' <param name="leftAdjustment"></param>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each l As XLabel In m_labels
                l.Left += leftAdjustment
            Next

            m_answerLine.X1 += leftAdjustment
            m_answerLine.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' Adjusts the top location of this Exercise object by the value specified.
        ''' </summary>
        ''' <param name="topAdjustment"></param>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each l As XLabel In m_labels
                l.Top += topAdjustment
            Next

            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' MemberwiseClone leaves the reference fields shared, so each of them is replaced with its
        ''' own clone before the copy is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim myClone As ProblemsAdditionExercise = CType(MemberwiseClone(), ProblemsAdditionExercise)
            myClone.m_valueSet = CType(m_valueSet.Clone, ProblemsAdditionValueSet)
            myClone.m_labels = CType(m_labels.Clone, XLabelCollection)

            myClone.m_answerLine = CType(m_answerLine.Clone, XLine)

            'Clone the exercise number which is just a XLabel with special positioning
            myClone.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            Return myClone
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each l As XLabel In m_labels
                ' The problem label and exercise number always draw, but the solution draws only
                ' on key output.
                If l.Key = "solution" Then
                    If drawKey Then
                        l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            ' The answer line's drawing depends on its visibility alone, not on drawKey.
            If m_answerLine.Visible Then
                m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function

    End Class
End Namespace
