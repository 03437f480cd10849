' Lays out and paints one subtraction word problem on a worksheet: a problem label, a solution
' label 10 units below it, and an optional answer line along the bottom of the solution. The value
' set supplies both texts. CreateStructure must run first to build the two keyed labels.
' RefreshStructureFormat then fills in the text, fonts and colours and measures the labels. The
' dimension methods derive inner and outer size, SetLocationLeft and SetLocationTop place the
' parts, and the Adjust methods shift them. Draw shows the solution only when the answer key is
' requested.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace WordProblems
Public Class ProblemsSubtractionExercise : Inherits Exercise

#Region "Local Variables"

    ''' <summary>
    ''' After CreateStructure this holds exactly two labels, keyed "solution" and "problem", and
    ''' every other method finds them by those keys.
    ''' </summary>
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Drawn along the bottom edge of the solution label; when visible, its Width (stroke
    ''' thickness) is added to the inner height.
    ''' </summary>
    Private m_answerLine As New XLine
    Private m_valueSet As New ProblemsSubtractionValueSet

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Keeps the caller's value set object itself, so later changes to it show up on the next
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Sub New(valueSet As ProblemsSubtractionValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

    Public Overrides Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt without adding a second label under the
        ' same key.
        m_labels.Clear()

        Dim label As XLabel = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "solution")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")

    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        ' call when the exercise is first added, after the data item is set, or when the font or color changes
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        Me.Color = color

        ' Text has to be assigned before the loop, because each label's CalculateDimensions
        ' measures its current text with the new font.
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        For Each label As XLabel In m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        ' Set after the loop so the key colour replaces the ordinary colour the loop gave every
        ' label.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()


    End Sub

    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        ' The problem label is pinned to the available width and its height recalculated; for
        ' example, newWidth 500 with a numbering area of 40 gives a 460-wide label.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Only the problem label sets the width, so a wider solution label does not widen the
        ' exercise.
        Dim maxWidth As Integer = m_labels("problem").Width

        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels("problem").Height
        ' This 10 must match the gap SetLocationTop leaves; e.g. problem 40 + 10 + solution 20 +
        ' line width 2 = 72.
        InnerHeight = InnerHeight + 10  ' spaces below problem (where answer on right side of answer line) 
        InnerHeight = InnerHeight + m_labels("solution").Height
        If m_answerLine.Visible Then
            InnerHeight = InnerHeight + m_answerLine.Width
        End If

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Dim maxWidth As Integer
        With m_labels
            ' Returns the solution width measured in RefreshStructureFormat, so it is only
            ' meaningful after that call.
            maxWidth = .Item("solution").Width
        End With
        Return maxWidth
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim xLeft As Integer = left + ExerciseNumberingAreaWidth
        With m_labels
            .Item("problem").Left = xLeft
            .Item("solution").Left = xLeft
        End With
        With m_answerLine
            .X1 = m_labels("solution").Left
            ' The line spans the column less the numbering area; left 100, numbering 30, column
            ' 300 gives X1 130 and X2 400.
            .X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
        End With

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        With m_labels
            .Item("problem").Top = top
            .Item("solution").Top = top + .Item("problem").Height + 10
        End With
        With m_answerLine
            ' Y1 equals Y2, so the line is horizontal and sits at the solution label's bottom
            ' edge.
            .Y1 = m_labels("solution").Top + m_labels("solution").Height
            .Y2 = m_labels("solution").Top + m_labels("solution").Height
        End With

    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the solution label is recoloured; the answer line keeps the ordinary colour.
        m_labels.Item("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        With m_answerLine
            .Visible = answerLineOptions.MyAnswerLineVisibility
            .Color = answerLineOptions.MyAnswerLineColor
            .DashStyle = answerLineOptions.MyAnswerLineDashStyle
            .Width = answerLineOptions.MyAnswerLineWidth
        End With

    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Every label and both line ends move by the same amount as the base part, which keeps
        ' their relative layout.
        For Each label As XLabel In m_labels
            With label
                .Left = .Left + leftAdjustment
            End With
        Next

        With m_answerLine
            .X1 += leftAdjustment
            .X2 += leftAdjustment
        End With

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            With label
                .Top = .Top + topAdjustment
            End With
        Next

        With m_answerLine
            .Y1 += topAdjustment
            .Y2 += topAdjustment
        End With

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the label collection, line and value set with the original, so
        ' each one is replaced by its own clone and moving the copy leaves the original in place.
        Dim newExercise As ProblemsSubtractionExercise = CType(Me.MemberwiseClone, ProblemsSubtractionExercise)

        newExercise.m_valueSet = CType(Me.m_valueSet.Clone, ProblemsSubtractionValueSet)
        newExercise.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
        newExercise.m_answerLine = CType(Me.m_answerLine.Clone, XLine)
        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return newExercise
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label As XLabel In m_labels
            ' The solution is drawn only for the key, but the answer line below is drawn whenever
            ' it is visible, with or without the key.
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

#Region "Disk Operations"

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter

        Return Nothing
    End Function


#End Region

End Class
End Namespace
