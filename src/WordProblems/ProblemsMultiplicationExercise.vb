' A word-problem exercise whose problem text and solution come from a
' ProblemsMultiplicationValueSet and are laid out as two stacked labels to the right of the
' exercise-numbering area, with an optional answer line under the solution. CreateStructure must
' run first, since every later method looks labels up by their "solution" and "problem" keys.
' RefreshStructureFormat then fills text, font and colors, the dimension methods size the block
' from the problem label, and SetLocationLeft and SetLocationTop place the labels and line. Draw
' shows the solution label only when the key is drawn.
Namespace WordProblems
Public Class ProblemsMultiplicationExercise
  Inherits Items.Exercise

  ''' <summary>
  ''' Holds exactly two labels after CreateStructure, keyed "solution" and "problem"; lookups by key
  ''' before that would find nothing.
  ''' </summary>
  Private m_labels As New Components.XLabelCollection
  Private m_answerLine As New Components.XLine
  Private m_valueSet As New ProblemsMultiplicationValueSet

#Region " Construction "

  Public Sub New(ByVal valueSet As ProblemsMultiplicationValueSet)
    m_valueSet = valueSet
  End Sub

#End Region

#Region " Inherits from Items.Exercise "

  Public Overrides Sub CreateStructure()

    'recreate label and line collections
    m_labels.Clear()
    Dim l As New Components.XLabel
    l.Alignment = Drawing.StringAlignment.Near
    m_labels.Add(l, "solution")
    l = New Components.XLabel
    l.Alignment = Drawing.StringAlignment.Near
    m_labels.Add(l, "problem")

  End Sub

  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    ' Falls back to a 12-point sans-serif font when none is supplied.
    If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
    Me.Color = color

    m_labels("solution").Text = m_valueSet.Solution
    m_labels("problem").Text = m_valueSet.ProblemText
    For Each l In m_labels
      l.Font = font
      l.CalculateDimensions()
      l.Color = color
    Next
    ' Set after the loop so the key color overrides the common color given to every label.
    m_labels("solution").Color = keyColor

    m_answerLine.Color = color

  End Sub

  Public Overrides Sub CalculateDimensions()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub

  Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
    ' The problem label gets the width left after the numbering area, e.g. newWidth 500 with a
    ' 40-wide area gives 460, and its height is recomputed for that width.
    Dim width As Integer = newWidth - ExerciseNumberingAreaWidth
    m_labels("problem").Width = width
    m_labels("problem").CalculateHeight()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub

  Private Sub CalculateInnerWidthHorizontal()
    ' Only the problem label sets the width; the solution label's width is not considered.
    Dim w As Integer = m_labels("problem").Width
    InnerWidth = w
    OuterWidth = w + ExerciseNumberingAreaWidth
  End Sub

  Private Sub CalculateInnerHeightHorizontal()

    InnerHeight = m_labels("problem").Height
    ' This 10-pixel gap matches the offset SetLocationTop puts between the two labels.
    InnerHeight += 10
    InnerHeight += m_labels("solution").Height

    If m_answerLine.Visible Then
      ' The line's thickness adds to the height, e.g. problem 60, solution 20 and line width 2
      ' give 60+10+20+2 = 92.
      InnerHeight += m_answerLine.Width
    End If
  End Sub

  Public Overrides Function AcquireAnswerLabelWidth() As Integer
    Return m_labels("solution").Width
  End Function

  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)
    Dim exerciseLeft As Integer = left + ExerciseNumberingAreaWidth
    m_labels("problem").Left = exerciseLeft
    m_labels("solution").Left = exerciseLeft

    m_answerLine.X1 = m_labels("solution").Left
    ' The line runs across the column minus the numbering area, e.g. left 100, area 40, column 300
    ' gives X1 140 and X2 400.
    m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth

  End Sub

  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    MyBase.SetLocationTop(top)

    m_labels("problem").Top = top
    m_labels("solution").Top = top + m_labels("problem").Height + 10

    ' Both ends share one Y, so the line is horizontal along the solution label's bottom edge.
    m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
    m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height

  End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
    m_labels("solution").Color = keyColor
  End Sub

  Public Overrides Function Edit() As Boolean
    ' No editor exists for this exercise, so nothing changes and False is returned.
    Utilities.ShowNoEditorMessage()
    Return False
  End Function

  Public Overrides Function AcquireStringSolution() As String
    Return m_valueSet.Solution
  End Function

  Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
    With m_answerLine
      .Visible = answerLineOptions.MyAnswerLineVisibility
      .Color = answerLineOptions.MyAnswerLineColor
      .DashStyle = answerLineOptions.MyAnswerLineDashStyle
      .Width = answerLineOptions.MyAnswerLineWidth
    End With
  End Sub

  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    MyBase.AdjustLocationLeft(leftAdjustment)
    For Each l In m_labels
      l.Left += leftAdjustment
    Next
    m_answerLine.X1 += leftAdjustment
    m_answerLine.X2 += leftAdjustment
  End Sub

  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    MyBase.AdjustLocationTop(topAdjustment)
    For Each l In m_labels
      l.Top += topAdjustment
    Next
    m_answerLine.Y1 += topAdjustment
    m_answerLine.Y2 += topAdjustment
  End Sub

  Public Overrides Function Clone() As Object
    Dim copy As ProblemsMultiplicationExercise = MemberwiseClone()
    ' MemberwiseClone copies only references, so each reference member is replaced with its own
    ' clone to keep the copy independent of this exercise.
    copy.m_valueSet = m_valueSet.Clone
    copy.m_labels = m_labels.Clone
    copy.m_answerLine = m_answerLine.Clone
    copy.ExerciseNumber = ExerciseNumber.Clone
    Return copy
  End Function

  Public Overrides Sub Draw(ByVal graphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

    ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    For Each l In m_labels
      ' Non-solution labels always draw; the solution is drawn only for the answer key.
      If Not l.Key = "solution" Then
        l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      Else
        If drawKey Then
          l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
      End If
    Next

    If m_answerLine.Visible Then
      m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End If

  End Sub

  Public Overrides Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
    Return Nothing
  End Function

#End Region

End Class
End Namespace
