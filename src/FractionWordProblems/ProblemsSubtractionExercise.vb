' Lays out and draws one word-problem exercise: a problem label, below it a solution label shown
' only in the answer key, and an optional horizontal answer line under the solution.
' CreateStructure must run first, because every other method looks up the two labels by the keys
' "problem" and "solution". RefreshStructureFormat then fills them from the value set. Dimension
' methods size them, SetLocationLeft/SetLocationTop place them, the Adjust methods shift them, and
' Draw paints them. The 10-pixel gap between the labels appears in both the height and the top
' placement, so both must change together.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace FractionWordProblems
    Public Class ProblemsSubtractionExercise
        Inherits Exercise
        '**********************************************************************
        ' Initialization, Destruction, Disposal
        '**********************************************************************
#Region "Initialization, Destruction, Disposal"

        ''' <summary>
        ''' Keeps the caller's value set as given and replaces the default instance created by the
        ''' field initializer.
        ''' </summary>
        Public Sub New(ByVal valueSet As ProblemsSubtractionValueSet)
            m_valueSet = valueSet
        End Sub

#End Region

        '**********************************************************************
        ' Overridden Methods
        '**********************************************************************
#Region "Overridden Methods"


        ''' <summary>
        ''' Clearing first keeps repeated calls from adding duplicate keys.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_labels.Clear()

            Dim xrl As XRichLabel

            xrl = New XRichLabel
            xrl.Alignment = StringAlignment.Near
            m_labels.Add(xrl, "problem")

            xrl = New XRichLabel
            xrl.Alignment = StringAlignment.Near
            m_labels.Add(xrl, "solution")
        End Sub

        ''' <summary>
        ''' Without a font, a 12-point sans serif font is used. The problem text is coloured with
        ''' myColor and the solution with myKeyColor. Each label gets both plain text and RTF, and
        ''' its initial size is computed only after text and font are set.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal myKeyColor As Color)
            If myFont Is Nothing Then myFont = FontUtilities.GetFullStyleSansSerifFont(12)

            Color = myColor

            m_labels("problem").Text = m_valueSet.ProblemText
            m_labels("problem").Rtf = RichTextUtilities.TextToRtf(m_valueSet.ProblemText, myFont, myColor)
            m_labels("problem").Font = myFont
            m_labels("problem").Color = myColor
            m_labels("problem").CalculateInitialDimensions()

            m_labels("solution").Text = m_valueSet.Solution
            m_labels("solution").Rtf = RichTextUtilities.TextToRtf(m_valueSet.Solution, myFont, myKeyColor)
            m_labels("solution").Font = myFont
            m_labels("solution").Color = myKeyColor
            m_labels("solution").CalculateInitialDimensions()
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' newWidth includes the numbering area. For example, 400 with a 30-pixel numbering area
        ''' gives both labels 370, and their text is rewrapped to that width before the exercise
        ''' size is recomputed.
        ''' </summary>
        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
            Dim newInnerWidth As Integer = newWidth - ExerciseNumberingAreaWidth
            m_labels("problem").Width = newInnerWidth
            m_labels("solution").Width = newInnerWidth
            m_labels("problem").CreateRichTextLines(newInnerWidth, False, False, True, 5)
            m_labels("solution").CreateRichTextLines(newInnerWidth, False, True, True, 5)
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Only the problem label's width is read. After ReCalculateDimensions the solution label
        ''' has the same width. Example: inner 370 plus numbering 30 gives outer 400.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim w As Integer = m_labels("problem").Width
            InnerWidth = w
            OuterWidth = w + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Example: problem 40 + gap 10 + solution 20 = 70. With a visible answer line of width 2,
        ''' 2 + CInt(20 * 0.2) = 4 more, giving 74.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            InnerHeight = m_labels("problem").Height
            InnerHeight += 10
            InnerHeight += m_labels("solution").Height

            If m_answerLine.Visible Then
                InnerHeight += m_answerLine.Width + CInt(m_labels("solution").Height * 0.2)
            End If
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("solution").Width
        End Function

        ''' <summary>
        ''' Labels start after the numbering area, and the answer line runs from the solution's left
        ''' edge to left + columnWidth. Example: left 100, numbering 30, column 400 gives labels at
        ''' 130 and a line from 130 to 500.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim l As Integer = left + ExerciseNumberingAreaWidth
            m_labels("problem").SetLocationLeft(l)
            m_labels("solution").SetLocationLeft(l)
            m_answerLine.X1 = m_labels("solution").Left
            m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Example: top 200 with a problem height of 40 puts the solution at 250. With a solution
        ''' height of 20, both line ends sit at 250 + CInt(24) = 274, so the line stays horizontal.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            m_labels("problem").SetLocationTop(top)
            Dim t As Integer = top + m_labels("problem").Height + 10
            m_labels("solution").SetLocationTop(t)
            m_answerLine.Y1 = m_labels("solution").Top + CInt(m_labels("solution").Height * 1.2)
            m_answerLine.Y2 = m_labels("solution").Top + CInt(m_labels("solution").Height * 1.2)
        End Sub

        ''' <summary>
        ''' Only the solution label is recoloured; the problem label and answer line keep their
        ''' colours.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            m_labels("solution").Color = keyColor
        End Sub

        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        ''' <summary>
        ''' The drawn solution keeps its markup, while this string form has the braces and spacing
        ''' markers stripped.
        ''' </summary>
        Public Overrides Function AcquireStringSolution() As String
            Return FractionUtilities.StripBracesAndSpacingMarker(m_valueSet.Solution)
        End Function

        ''' <summary>
        ''' The line width is used as line thickness and is also added to the exercise height when
        ''' the line is visible.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Shifting both line ends by the same amount keeps the answer line aligned with the moved
        ''' labels.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each xrl As XRichLabel In m_labels
                xrl.AdjustLocationLeft(leftAdjustment)
            Next

            m_answerLine.X1 += leftAdjustment
            m_answerLine.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each xrl As XRichLabel In m_labels
                xrl.AdjustLocationTop(topAdjustment)
            Next

            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' MemberwiseClone alone would share the value set, labels, answer line and exercise number
        ''' between copies, so each one is replaced with its own clone.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedExercise As ProblemsSubtractionExercise = MemberwiseClone()
            clonedExercise.m_valueSet = m_valueSet.Clone
            clonedExercise.m_labels = m_labels.Clone
            clonedExercise.m_answerLine = DirectCast(m_answerLine.Clone, XLine)
            clonedExercise.ExerciseNumber = ExerciseNumber.Clone

            Return clonedExercise
        End Function

        ''' <summary>
        ''' The exercise number and problem label are always drawn. The solution label is drawn only
        ''' when drawKey is set, but a visible answer line is drawn either way.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each xrl As XRichLabel In m_labels
                If xrl.Key = "solution" Then
                    If drawKey Then xrl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Else
                    xrl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next
            If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function

#End Region

        '**********************************************************************
        ' Class Constants, Variables, and Properties
        '**********************************************************************
#Region "Class Constants, Variables, and Properties"

        ''' <summary>
        ''' Labels are stored by key, which is how every method finds "problem" and "solution".
        ''' </summary>
        Private m_labels As XRichLabelCollection = New XRichLabelCollection
        Private m_answerLine As XLine = New XLine
        Private m_valueSet As ProblemsSubtractionValueSet = New ProblemsSubtractionValueSet

#End Region

    End Class
End Namespace
