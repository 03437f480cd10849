' Lays out and draws one word-problem exercise: a problem label, a solution label beneath it, and
' an optional answer line along the bottom of the solution label. CreateStructure has to run
' first, because every other member looks the labels up by the keys "problem" and "solution".
' RefreshStructureFormat then copies the texts from the value set and applies the font and colors.
' CalculateDimensions or ReCalculateDimensions sizes the exercise, SetLocationLeft and
' SetLocationTop place the parts, and the Adjust methods shift them. Draw renders the number and
' the problem, and renders the solution only when the key is drawn.
Option Explicit On
Option Infer On
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties

Namespace CustomWordProblems
Public Class WordProblemsExercise
    Inherits Items.Exercise

#Region "Member Variables"

    ''' <summary>
    ''' The labels are keyed "problem" and "solution", and other members expect both keys to exist.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    ''' <summary>
    ''' The constructor replaces this initial instance with the caller's value set.
    ''' </summary>
    Private m_valueSet As New WordProblemsValueSet

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Keeps the caller's object, and its texts are read into the labels only when
    ''' RefreshStructureFormat runs.
    ''' </summary>
    Public Sub New(ByVal valueSet As WordProblemsValueSet)
        m_valueSet = valueSet
    End Sub


#End Region

#Region "Public Sub Methods"

    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure run again without adding the same keys twice.
        m_labels.Clear()

        Dim xlabel As XLabel
        xlabel = New XLabel With {
        .Alignment = StringAlignment.Near
        }
        m_labels.Add(xlabel, "solution")


        xlabel = New XLabel With {
        .Alignment = StringAlignment.Near
        }
        m_labels.Add(xlabel, "problem")

    End Sub

    ''' <summary>
    ''' Refresh main structural elements
    ''' </summary>
    ''' <param name="font"></param>
    ''' <param name="color"></param>
    ''' <param name="keyColor"></param>
    Public Overloads Sub RefreshStructureFormat(ByVal font As Font, _
                                                ByVal color As Color, _
                                                ByVal keyColor As Color)
        ' With no font given, a 12-point sans serif font is used.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        Me.Color = color
        m_labels("solution").Text = m_valueSet.AnswerText
        m_labels("problem").Text = m_valueSet.QuestionText

        ' Each label is measured after its font is set, so its size reflects that font.
        For Each lbl As XLabel In m_labels
            lbl.Font = font
            lbl.CalculateDimensions()
            lbl.Color = color
        Next
        ' This comes after the loop, so the key color is not overwritten by the common color.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

        ' The problem label gets the column width minus the numbering area, and its height is
        ' recomputed for that width; for example, a newWidth of 400 with a 30-wide numbering area
        ' gives a 370-wide label.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        Me.CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        Me.CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Only the problem label decides the width, so a wider solution label does not widen the
    ''' exercise.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = m_labels("problem").Width

        InnerWidth = width
        OuterWidth = width + Me.ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The height is the problem height plus a 10 gap plus the solution height, plus the line width
    ''' when the line is visible; for example, 40 + 10 + 20 + 2 = 72.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = Me.m_labels("problem").Height
        InnerHeight += 10
        InnerHeight += Me.m_labels("solution").Height
        If m_answerLine.Visible Then InnerHeight += m_answerLine.Width
    End Sub

    ''' <summary>
    ''' Calculates the width of the answer label.
    ''' </summary>
    ''' <returns>Integer, the width of the answer label</returns>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    ''' <summary>
    ''' sets the left location of a label or a line based on an incoming value
    ''' </summary>
    ''' <param name="left"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Both labels start right of the numbering area, and the line ends at left + columnWidth;
        ' for example, left 50, area 30 and columnWidth 300 give X1 80 and X2 350.
        Dim pointLeft As Integer = left + ExerciseNumberingAreaWidth
        m_labels("problem").Left = pointLeft
        m_labels("solution").Left = pointLeft
        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_labels("problem").Top = top

        ' This gap of 10 matches the one added in CalculateInnerHeightHorizontal, so the two must
        ' change together.
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        ' Equal Y values make the line horizontal, lying on the bottom edge of the solution label.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("solution").Color = keyColor
    End Sub

    ''' <summary>
    ''' No editor exists for this exercise, so False is returned.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.SolutionValue
    End Function

    ''' <summary>
    ''' The line Width is also added to InnerHeight when the line is visible.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth

    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each xlabl As XLabel In m_labels
            xlabl.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment

        m_answerLine.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each xlabl As XLabel In m_labels
            xlabl.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment

        m_answerLine.Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing its labels, line, number and value set,
    ''' so each of these is cloned to let the copy be laid out independently.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As WordProblemsExercise = DirectCast(Me.MemberwiseClone, WordProblemsExercise)
        copy.m_valueSet = DirectCast(m_valueSet.Clone, WordProblemsValueSet)
        copy.m_labels = DirectCast(m_labels.Clone, XLabelCollection)
        copy.m_answerLine = DirectCast(m_answerLine.Clone, XLine)
        copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return copy
    End Function

    ''' <summary>
    ''' The solution label is skipped unless drawKey is set, but the answer line is drawn whenever
    ''' it is visible, whatever drawKey is.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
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

        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
