Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports System.Math

''' <summary>
''' One exercise: a pattern label, a solution label drawn only on the answer key, and one answer
''' line under the solution.
''' </summary>
Public Class NumberPatternsExercise
  Inherits Exercise

  ' Object Variables
  Private _labels As New XLabelCollection
  Private _lines As New XLineCollection
  Friend Property ValueSet As New NumberPatternsValueSet

  ' New Object
  Public Sub New(ByVal valueSet As NumberPatternsValueSet)
    Me.ValueSet = valueSet
  End Sub

#Region " Methods "

  Public Overrides Sub CreateStructure()
    ' Cleared first so a repeated call rebuilds the items instead of adding a second set under the
    ' same keys.
    _labels.Clear()
    _lines.Clear()

    ' Create label objects
    Dim myLabel As XLabel

    myLabel = New XLabel
    myLabel.Alignment = StringAlignment.Near
    _labels.Add(myLabel, "pattern")

    myLabel = New XLabel
    myLabel.Alignment = StringAlignment.Near
    _labels.Add(myLabel, "solution")

    Dim myLine As XLine
    myLine = New XLine
    _lines.Add(myLine, "solutionLine")

  End Sub

  ''' <summary>
  ''' Labels are found by key, so CreateStructure must run first. The line colour set here is
  ''' replaced if SetAnswerLineOptions runs afterwards.
  ''' </summary>
  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    ' Apply format to all labels
    For Each myLabel In _labels
      Select Case myLabel.Key
        Case "pattern"
          myLabel.Text = ValueSet.Pattern
          myLabel.Font = font
          myLabel.CalculateDimensions()
          myLabel.Color = color
        Case "solution"
          myLabel.Text = ValueSet.Solution
          myLabel.Font = font
          myLabel.Color = keyColor
          ' Dimensions are measured after Text and Font are set, since both change the size.
          myLabel.CalculateDimensions()
      End Select
    Next

    ' Apply format to all lines
    For Each myLine In _lines
      myLine.Color = color
    Next

  End Sub

  Public Overrides Sub CalculateDimensions()
    ' Calculate InnerHeight and InnerWidth needed to contain the items on this exercise
    ' This should NOT include the top and left offsets used for the location

    Me.CalculateInnerWidthHorizontal()
    Me.CalculateInnerHeightHorizontal()

  End Sub

  ''' <summary>
  ''' Always sums the widths as if the labels sat in a row, 2 pixels after each. Widths 40 and 25
  ''' give 69, plus ExerciseNumberingAreaWidth for OuterWidth.
  ''' </summary>
  Private Sub CalculateInnerWidthHorizontal()
    Dim myWidth As Integer

    For Each myLabel In _labels
      myWidth += myLabel.Width
      myWidth += 2                              ' add a space (2 pixels)
    Next

    InnerWidth = myWidth
    OuterWidth = myWidth + ExerciseNumberingAreaWidth
  End Sub

  ''' <summary>
  ''' Only the pattern height is used, even when the solution is stacked below it.
  ''' </summary>
  Private Sub CalculateInnerHeightHorizontal()
    ' Use the pattern Height since it is probably larger
    InnerHeight = _labels("pattern").Height
  End Sub

  Public Overrides Function AcquireAnswerLabelWidth() As Integer
    Return _labels("solution").Width
  End Function

  Public Function AcquireNumberLabelWidth() As Integer
    Return _labels("pattern").Width
  End Function

  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    ' Set outside Left position
    MyBase.SetLocationLeft(left, columnWidth)

    ' Adjust Left to account for ExerciseNumberingAreaWidth
    Dim myLeft As Integer = left + ExerciseNumberingAreaWidth

    ' The labels stack when their combined width is more than the column. Widths 60 and 50 in a
    ' 100 column give a column layout.
    If _labels("pattern").Width + _labels("solution").Width > columnWidth Then
      ' Set column layout
      _labels("pattern").Left = myLeft
      _labels("solution").Left = myLeft
    Else
      ' Set horizontal layout
      _labels("pattern").Left = myLeft
      _labels("solution").Left = _labels("pattern").Left + _labels("pattern").Width + 2
    End If

    ' Set solutionLine left/right
    _lines("solutionLine").X1 = _labels("solution").Left
    ' The line runs from the solution's left edge to the right edge of the column.
    _lines("solutionLine").X2 = left + columnWidth
  End Sub

  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    ' Set outside this.Top
    MyBase.SetLocationTop(top)

    ' The layout is worked out from equal Left values, so SetLocationLeft must run before this.
    If _labels("pattern").Left = _labels("solution").Left Then
      ' Set column layout
      _labels("pattern").Top = Me.Top
      _labels("solution").Top = Me.Top + _labels("pattern").Height
    Else
      ' Set horizontal layout
      _labels("pattern").Top = Me.Top
      _labels("solution").Top = Me.Top
    End If

    ' Set solutionLine top/bottom
    _lines("solutionLine").Y1 = _labels("solution").Top + _labels("solution").Height
    _lines("solutionLine").Y2 = _labels("solution").Top + _labels("solution").Height

  End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
    _labels("solution").Color = keyColor
  End Sub

  Public Overrides Function Edit() As Boolean
    ' Configure editor dialog
    Using myEditor As New NumberPatternsEditor

    myEditor.GroupBox1.Text = ExerciseNumber.Text
    myEditor.TextBox1.Text = ValueSet.Pattern
    myEditor.TextBox2.Text = ValueSet.Solution

    Select Case myEditor.ShowDialog()
      Case System.Windows.Forms.DialogResult.OK
        ' With an empty pattern nothing is stored and False is returned, even after OK. The check
        ' is on the trimmed text, so a pattern of only spaces counts as empty.
        If myEditor.TextBox1.Text.Trim <> String.Empty Then
          ValueSet.Pattern = myEditor.TextBox1.Text.Trim
          ValueSet.Solution = myEditor.TextBox2.Text.Trim
          Return True
        End If
      Case Else
        ' do nothing
    End Select

    Return False

    End Using
  End Function

  Public Overrides Function AcquireStringSolution() As String
    Return ValueSet.Solution
  End Function

  Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
    ' Update all solution line objects
    For Each myLine In _lines
      With myLine
        .Visible = answerLineOptions.MyAnswerLineVisibility
        .Color = answerLineOptions.MyAnswerLineColor
        .DashStyle = answerLineOptions.MyAnswerLineDashStyle
        .Width = answerLineOptions.MyAnswerLineWidth
      End With
    Next
  End Sub

  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    ' Set outside this.Left
    MyBase.AdjustLocationLeft(leftAdjustment)

    ' Adjust all label object
    For Each myLabel In _labels
      ' Everything shifts by the same amount, so equal Lefts stay equal and SetLocationTop still
      ' sees the same layout.
      myLabel.Left += leftAdjustment
    Next

    ' Adjust all line objects
    For Each myLine In _lines
      myLine.X1 += leftAdjustment
      myLine.X2 += leftAdjustment
    Next
  End Sub

  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    ' Set outside this.Top
    MyBase.AdjustLocationTop(topAdjustment)

    ' Adjust all label object
    For Each myLabel In _labels
      myLabel.Top += topAdjustment
    Next

    ' Adjust all line objects
    For Each myLine In _lines
      myLine.Y1 += topAdjustment
      myLine.Y2 += topAdjustment
    Next
  End Sub

  Public Overrides Function Clone() As Object
    ' MemberwiseClone shares the collections, so each one is replaced. Otherwise moving the copy
    ' would also move the original.
    Dim myExercise = DirectCast(MyBase.MemberwiseClone, NumberPatternsExercise)
    ' Deep copy objects
    myExercise.ValueSet = DirectCast(ValueSet.Clone, NumberPatternsValueSet)
    myExercise._labels = DirectCast(_labels.Clone, XLabelCollection)
    myExercise._lines = DirectCast(_lines.Clone, XLineCollection)
    myExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

    Return myExercise
  End Function

  Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
    ' Draw exercise number
    ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    ' Draw labels if not answer or if answer and drawkey set
    For Each myLabel In _labels
      ' The solution is drawn only for the key. A visible answer line is drawn on both sheets, so
      ' a blank line remains on the student copy.
      If myLabel.Key = "solution" Then
        If drawKey Then myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      Else
        myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      End If
    Next

    ' Draw lines
    For Each myLine In _lines
      If myLine.Visible Then myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    Next
  End Sub

  Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
    Return Nothing
  End Function
#End Region

End Class
