' Lays out and draws one expanded-notation exercise, made of a number label and an expanded-form
' label, with ValueSet.SolutionIsNumber deciding which one is the answer key. CreateStructure
' builds the keyed labels and line that every later call looks up. RefreshStructureFormat then
' fills in the text, fonts and colours. After that, CalculateDimensions or ReCalculateDimensions
' sizes the exercise, and CreateExpandedLines adds answer lines. SetLocationLeft and
' SetLocationTop position everything, and the Adjust methods shift it. Draw hides the answer label
' unless the key is requested. Edit runs ExpandedNotationEditor to change the number.
Option Explicit On
Option Strict On
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Items

Public Class ExpandedNotationExercise
  Inherits Exercise
#Region " Members "
  Private m_labels As New ZallaLor.MathResourceStudio7.Components.XLabelCollection
  Private m_lines As New ZallaLor.MathResourceStudio7.Components.XLineCollection
  Private m_expandedLines As New ZallaLor.MathResourceStudio7.Components.XLineCollection
  ''' <summary>
  ''' Stays zero until CreateExpandedLines sets it, and while zero the inner height falls back to
  ''' the expanded label's height.
  ''' </summary>
  Private m_expandedLineHeight As Integer
  Friend Property ValueSet() As New ExpandedNotationValueSet
  ''' <summary>
  ''' Not computed in this class, yet SetLocationLeft uses it for the gap before the expanded label
  ''' and for the number line's length. If it is left at zero, the expanded label starts 4 units
  ''' after the number label's left edge.
  ''' </summary>
  Public Property NumberLabelWidth() As Integer
#End Region

#Region " Specific Methods "

  Public Sub New(ByVal valueSet As ExpandedNotationValueSet)
    Me.ValueSet = valueSet
  End Sub
  ''' <summary>
  ''' The keys "number", "expanded" and "numberLine" are looked up by every other method, so this
  ''' must run first. The Clear calls keep repeated calls from adding duplicates.
  ''' </summary>
  Public Overrides Sub CreateStructure()
    m_labels.Clear()
    m_lines.Clear()

    Dim myLabel As New ZallaLor.MathResourceStudio7.Components.XLabel
    myLabel.Alignment = Drawing.StringAlignment.Near
    m_labels.Add(myLabel, "number")

    myLabel = New ZallaLor.MathResourceStudio7.Components.XLabel
    myLabel.Alignment = Drawing.StringAlignment.Near
    m_labels.Add(myLabel, "expanded")

    Dim myLine As New ZallaLor.MathResourceStudio7.Components.XLine
    m_lines.Add(myLine, "numberLine")
  End Sub
  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    ' Each label's dimensions are recalculated after its font is set, so that widths and heights
    ' match the new font. The answer label is then recoloured with keyColor, overriding the plain
    ' colour.
    If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
    Me.Color = color

    m_labels.Item("number").Text = ValueSet.NumberSolution
    m_labels.Item("expanded").Text = ValueSet.ExpandedSolution

    For Each label As ZallaLor.MathResourceStudio7.Components.XLabel In m_labels
      label.Font = font
      label.CalculateDimensions()
      label.Color = color
    Next
    If ValueSet.SolutionIsNumber Then
      m_labels.Item("number").Color = keyColor
      m_lines.Item("numberLine").Active = True
    Else
      m_labels.Item("expanded").Color = keyColor
      m_lines.Item("numberLine").Active = False
    End If

    ' Lines take the plain colour, never the key colour.
    For Each line As ZallaLor.MathResourceStudio7.Components.XLine In m_lines
      line.Color = color
    Next
  End Sub
  Public Overrides Sub CalculateDimensions()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub
  Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
    ' For example, a newWidth of 400 with a numbering area of 30 gives the expanded label a width
    ' of 370. Its height is recalculated before the inner sizes are derived from it.
    Me.m_labels.Item("expanded").Width = newWidth - Me.ExerciseNumberingAreaWidth
    Me.m_labels.Item("expanded").CalculateHeight()
    CalculateInnerWidthHorizontal()
    CalculateInnerHeightHorizontal()
  End Sub
  Public Function GetExpandedLineHeight() As Integer
    Return m_labels.Item("expanded").Height
  End Function
  Public Function GetNumberOfExpandedLines() As Integer
    ' Integer division counts whole rows. For example, an expanded height of 60 and a number
    ' height of 19 give a space of 20, which yields 3.
    Dim space As Integer = m_labels.Item("number").Height + 1
    Return m_labels.Item("expanded").Height \ space
  End Function
  Public Sub CreateExpandedLines(ByVal numberOfLines As Integer, ByVal expandedLineHeight As Integer)
    ' Creates the lines for the expanded members and sets the height.
    Me.m_expandedLineHeight = expandedLineHeight
    ' Runs before the lines are built, so that InnerHeight already reflects the new line height.
    CalculateInnerHeightHorizontal()
    m_expandedLines.Clear()
    If Not Me.ValueSet.SolutionIsNumber Then
      Dim myLine As ZallaLor.MathResourceStudio7.Components.XLine
      ' The range is inclusive, so numberOfLines = 3 creates 4 lines. Lines are built only when
      ' the expanded form is the answer.
      For i As Integer = 0 To numberOfLines
        myLine = New ZallaLor.MathResourceStudio7.Components.XLine
        myLine.Color = Me.Color
        m_expandedLines.Add(myLine)
      Next
    End If
  End Sub
  Private Sub CalculateInnerWidthHorizontal()
    Dim runningWidth As Integer
    ' The number label's width is doubled when it is the answer. For example, a number width of 50
    ' and an expanded width of 200 give 100 + 4 + 200 = 304; otherwise the result is 254. The
    ' 4-unit gap matches the one used in SetLocationLeft.
    If ValueSet.SolutionIsNumber Then
      runningWidth += m_labels.Item("number").Width * 2
    Else
      runningWidth += m_labels.Item("number").Width
    End If
    runningWidth += 4
    runningWidth += m_labels.Item("expanded").Width

    InnerWidth = runningWidth
    OuterWidth = runningWidth + ExerciseNumberingAreaWidth
  End Sub
  Private Sub CalculateInnerHeightHorizontal()
    If m_expandedLineHeight = 0 Then
      InnerHeight = m_labels.Item("expanded").Height
    Else
      InnerHeight = m_expandedLineHeight
    End If
  End Sub
  Public Overrides Function AcquireAnswerLabelWidth() As Integer
    If ValueSet.SolutionIsNumber Then
      Return m_labels.Item("number").Width
    Else
      Return m_labels.Item("expanded").Width
    End If
  End Function
  Public Function AcquireNumberLabelWidth() As Integer
    If ValueSet.SolutionIsNumber Then
      ' Uses the same doubling as CalculateInnerWidthHorizontal, so callers get the width that
      ' layout reserves.
      Return m_labels.Item("number").Width * 2
    Else
      Return m_labels.Item("number").Width
    End If
  End Function
  Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)

    Dim runningLeft As Integer = left + ExerciseNumberingAreaWidth
    m_labels.Item("number").Left = runningLeft
    Dim padding As Integer
    If ValueSet.SolutionIsNumber Then
      padding = 2
    Else
      padding = 1
    End If
    ' Places the expanded label after NumberLabelWidth plus the same 4-unit gap.
    runningLeft = runningLeft + Me.NumberLabelWidth + 4

    m_labels.Item("expanded").Left = runningLeft

    '  Adjust the rest of the lines.
    m_lines.Item("numberLine").X1 = m_labels.Item("number").Left
    ' The number line spans NumberLabelWidth starting from the number label's left edge.
    m_lines.Item("numberLine").X2 = m_labels.Item("number").Left + Me.NumberLabelWidth

    For Each line As Components.XLine In m_expandedLines
      line.X1 = m_labels.Item("expanded").Left
      ' Expanded lines run from the expanded label's left edge to the right edge of the column.
      line.X2 = left + columnWidth
    Next
  End Sub

#Region " Specific Methods Requiring Movement Code "

  Public Overrides Sub SetLocationTop(ByVal top As Integer)
    MyBase.SetLocationTop(top)

    '  Adjust the labels.
    For Each mylabel As ZallaLor.MathResourceStudio7.Components.XLabel In Me.m_labels
      mylabel.Top = Me.Top
    Next

    '  Adjust the number line.
    m_lines.Item("numberLine").Y1 = m_labels.Item("number").Top + m_labels.Item("number").Height
    ' Placed at the bottom edge of the number label, so the line is horizontal.
    m_lines.Item("numberLine").Y2 = m_labels.Item("number").Top + m_labels.Item("number").Height

    '  Adjust the rest of the lines.
    Dim spacing As Integer = CInt(m_labels.Item("number").Height * 0.9)
    Dim runningTop As Integer = top + spacing
    For Each line As Components.XLine In m_expandedLines
      line.Y1 = runningTop
      line.Y2 = runningTop
      runningTop += spacing
    Next
  End Sub

  Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
    ' Only the answer label is recoloured, and the other label keeps its colour.
    If Me.ValueSet.SolutionIsNumber Then
      m_labels.Item("number").Color = keyColor
    Else
      m_labels.Item("expanded").Color = keyColor
    End If
  End Sub

  Public Overrides Function Edit() As Boolean
    ' Returns True only when the dialog closes with OK and the text is not empty. On OK the
    ' editor's closing check has already parsed the text as a Decimal. The Using block disposes of
    ' the editor on every path, including the early Return.
    Using myEditor As New ExpandedNotationEditor
    myEditor.GroupBox1.Text = Me.ExerciseNumber.Text
    myEditor.TextBox1.Text = CStr(Me.ValueSet.Number)
    Dim myResult As DialogResult = myEditor.ShowDialog()
    If myResult = Windows.Forms.DialogResult.OK Then
      ' We are all set, so apply the change
      If myEditor.TextBox1.Text <> String.Empty Then
        ValueSet.Number = CDec(myEditor.TextBox1.Text)
        ValueSet.CalculateSolution()
        Return True
      End If
    End If
    End Using
    Return False
  End Function
  Public Overrides Function AcquireStringSolution() As String
    Return ValueSet.Solution
  End Function
  ''' <summary>
  ''' The same options go to both sets of lines. Active is left untouched, so an inactive number
  ''' line still stays hidden in Draw.
  ''' </summary>
  Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
    For Each line As Components.XLine In Me.m_lines
      With line
        .Visible = answerLineOptions.MyAnswerLineVisibility
        .Color = answerLineOptions.MyAnswerLineColor
        .DashStyle = answerLineOptions.MyAnswerLineDashStyle
        .Width = answerLineOptions.MyAnswerLineWidth
      End With
    Next
    For Each line As Components.XLine In Me.m_expandedLines
      With line
        .Visible = answerLineOptions.MyAnswerLineVisibility
        .Color = answerLineOptions.MyAnswerLineColor
        .DashStyle = answerLineOptions.MyAnswerLineDashStyle
        .Width = answerLineOptions.MyAnswerLineWidth
      End With
    Next
  End Sub
  Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    ' The base class moves its own parts first, then every label and line endpoint is shifted by
    ' the same amount.
    MyBase.AdjustLocationLeft(leftAdjustment)
    For Each label As Components.XLabel In m_labels
      label.Left += leftAdjustment
    Next
    For Each line As Components.XLine In m_lines
      line.X1 += leftAdjustment
      line.X2 += leftAdjustment
    Next
    For Each line As Components.XLine In m_expandedLines
      line.X1 += leftAdjustment
      line.X2 += leftAdjustment
    Next
  End Sub

  Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    ' Mirrors AdjustLocationLeft on the vertical axis.
    MyBase.AdjustLocationTop(topAdjustment)
    For Each label As Components.XLabel In m_labels
      label.Top += topAdjustment
    Next
    For Each line As Components.XLine In m_lines
      line.Y1 += topAdjustment
      line.Y2 += topAdjustment
    Next
    For Each line As Components.XLine In m_expandedLines
      line.Y1 += topAdjustment
      line.Y2 += topAdjustment
    Next
  End Sub
  Public Overrides Function Clone() As Object
    ' MemberwiseClone leaves reference fields shared, so ValueSet, the collections and
    ' ExerciseNumber are replaced with their own clones. This lets the copy be edited or moved
    ' independently.
    Dim myExercise As ExpandedNotationExercise = CType(Me.MemberwiseClone(), ExpandedNotationExercise)
    myExercise.ValueSet = CType(Me.ValueSet.Clone(), ExpandedNotationValueSet)
    myExercise.m_labels = CType(Me.m_labels.Clone(), ZallaLor.MathResourceStudio7.Components.XLabelCollection)
    myExercise.m_lines = CType(Me.m_lines.Clone(), ZallaLor.MathResourceStudio7.Components.XLineCollection)
    myExercise.m_expandedLines = CType(Me.m_expandedLines.Clone(), ZallaLor.MathResourceStudio7.Components.XLineCollection)
    myExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), ZallaLor.MathResourceStudio7.Components.XLabel)
    Return myExercise
  End Function

#End Region

#Region " Drawing Methods "
  Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
                            ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

    'Obtain the exercise label with my specific number and draw it.
    ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    ' The answer label is drawn only when drawKey is set, while the other label is always drawn.
    Dim keyLabel As String = String.Empty
    If Me.ValueSet.SolutionIsNumber Then
      keyLabel = "number"
    Else
      keyLabel = "expanded"
    End If

    For Each label As ZallaLor.MathResourceStudio7.Components.XLabel In Me.m_labels
      If label.Key = keyLabel Then
        ' this is the solution label, see if we need to draw it.
        If drawKey Then
          label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
      Else
        ' we need to draw it.
        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
      End If
    Next
    For Each line As Components.XLine In m_lines
      ' The number line needs both Visible and Active, whereas expanded lines need only Visible.
      If line.Visible And line.Active Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
    Next
    For Each line As Components.XLine In m_expandedLines
      If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
    Next
  End Sub

#End Region
  Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
    Return Nothing
  End Function

#End Region
End Class
