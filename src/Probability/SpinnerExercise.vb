' Builds and lays out a probability exercise made of a spinner with three question rows below it,
' each row holding a question label, an answer label and an answer line. CreateStructure builds
' the spinner and the labels and lines from the value set, and RefreshStructureFormat must follow
' it because it needs the spinner that CreateStructure makes. RefreshStructureFormat fills in the
' text, font and colors. CalculateDimensions then sizes the exercise, and SetLocationLeft and
' SetLocationTop place each part. Draw renders the result, and the AdjustLocation methods shift
' every part together. Every part is found by a fixed string key, so the keys used in
' CreateStructure must match those used everywhere else.
Imports System.Xml

Namespace Probability
Public Class SpinnerExercise
    Inherits Items.Exercise

#Region "Declarations and Properties"

    ' Structure variables.
    Private m_questionLabels As New Components.XLabelCollection
    ''' <summary>
    ''' Answer labels are keyed "answer1" to "answer3" and pair by index with the question labels.
    ''' </summary>
    Private m_answerLabels As New Components.XLabelCollection
    ''' <summary>
    ''' The answer lines are keyed "answerLine1" to "answerLine3". Their Width is used both as a
    ''' stroke width and as the vertical gap between rows.
    ''' </summary>
    Private m_lines As New Components.XLineCollection
    ' Individual structures.
    Private MySpinner As Spinner
    ''' <summary>
    ''' Starts as an empty value set, so the default constructor still leaves the exercise with a
    ''' value set to build from.
    ''' </summary>
    Private MyValueSet As New SpinnerValueSet

#End Region

#Region "Initialization Routines"

    ' Default new.
    Public Sub New()
    End Sub

    ' Initialize current set.
    Public Sub New(ByVal valueSet As SpinnerValueSet)
        ' Replaces the default value set. CreateStructure reads NumberOfSectors, HitValues,
        ' PointerIndex and Questions(0 to 2) from it.
        MyValueSet = valueSet
    End Sub

#End Region

#Region "Structure Generation Subroutines and Functions"

    ''' <summary>
    ''' Clearing first lets the method run again without piling up duplicate keys. It also throws
    ''' away any earlier spinner, so RefreshStructureFormat, CalculateDimensions and the location
    ''' calls must run again afterwards.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_questionLabels.Clear()
        m_answerLabels.Clear()
        m_lines.Clear()

        MySpinner = New Spinner
        MySpinner.Build(MyValueSet.NumberOfSectors, MyValueSet.HitValues, MyValueSet.PointerIndex)

        ' Three question labels, three answer labels and three lines are made in matching order.
        ' The keyed lookups below depend on these exact names.
        Dim tempLabel As New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        m_questionLabels.Add(tempLabel, "question1")
        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        m_questionLabels.Add(tempLabel, "question2")
        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        m_questionLabels.Add(tempLabel, "question3")

        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        m_answerLabels.Add(tempLabel, "answer1")
        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        m_answerLabels.Add(tempLabel, "answer2")
        tempLabel = New Components.XLabel
        tempLabel.Alignment = StringAlignment.Near
        m_answerLabels.Add(tempLabel, "answer3")

        Dim tempLine As New Components.XLine
        m_lines.Add(tempLine, "answerLine1")
        tempLine = New Components.XLine
        m_lines.Add(tempLine, "answerLine2")
        tempLine = New Components.XLine
        m_lines.Add(tempLine, "answerLine3")
    End Sub

    ' The structure format needs to be refreshed whenever the font changes/size changes. 
    Public Sub RefreshStructureFormat(ByVal myFont As Font,
                                      ByVal myColor As Color,
                                      ByVal keyColor As Color,
                                      ByVal spinnerSize As Integer,
                                      ByVal questionPrefix As String,
                                      ByVal alternateEven As String,
                                      ByVal alternateOdd As String)
        ' Refresh the spinner structure.
        MySpinner.Refresh(myFont, myColor, spinnerSize)

        ' Set the question designations.
        m_questionLabels("question1").Text = questionPrefix & " " & MyValueSet.Questions(0).HitValue & " ="
        ' The first two questions show their hit value directly.
        m_questionLabels("question2").Text = questionPrefix & " " & MyValueSet.Questions(1).HitValue & " ="
        ' The third question does not show its hit value. When that value is the string "0" it
        ' shows alternateEven, and otherwise it shows alternateOdd.
        If MyValueSet.Questions(2).HitValue = "0" Then
            m_questionLabels("question3").Text = questionPrefix & " " & alternateEven & " ="
        Else
            m_questionLabels("question3").Text = questionPrefix & " " & alternateOdd & " ="
        End If

        ' Set answers.
        m_answerLabels("answer1").Text = MyValueSet.Questions(0).Probability
        m_answerLabels("answer2").Text = MyValueSet.Questions(1).Probability
        m_answerLabels("answer3").Text = MyValueSet.Questions(2).Probability

        ' Other aspects.
        For Each tempLabel As Components.XLabel In m_questionLabels
            ' CalculateDimensions must run after the text and font are set, because the label
            ' widths and heights it produces drive the whole layout.
            tempLabel.Font = myFont
            tempLabel.Color = myColor
            tempLabel.CalculateDimensions()
        Next
        For Each tempLabel As Components.XLabel In m_answerLabels
            tempLabel.Font = myFont
            tempLabel.Color = keyColor
            tempLabel.CalculateDimensions()
        Next
        m_lines("answerLine1").Color = myColor
        m_lines("answerLine2").Color = myColor
        m_lines("answerLine3").Color = myColor
    End Sub

    ''' <summary>
    ''' Width and height are worked out on their own. Both read label sizes, so
    ''' RefreshStructureFormat has to have run first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer

        ' Columns, from left to right.
        totalWidth += MySpinner.Width
        ' A question and its answer that run past the spinner widen the exercise; answer lines span
        ' the spinner's width. With a 150 spinner and a 30 numbering area, the inner width is at
        ' least 150 and the outer width at least 180.
        For Each n As String In {"1", "2", "3"}
            totalWidth = Math.Max(totalWidth, m_questionLabels("question" & n).Width + m_answerLabels("answer" & n).Width)
        Next
        ' The inner width leaves out the numbering area, and the outer width adds it back for
        ' column layout.
        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' This mirrors the stacking done in SetLocationTop. Each line width counts as the gap before
    ''' the next row, so changing the line options changes the height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        ' The spinner height plus a margin, then each question label height and its answer line width.
        Me.InnerHeight = MySpinner.Height + 2 _
                        + m_questionLabels("question1").Height + m_lines("answerLine1").Width _
                        + m_questionLabels("question2").Height + m_lines("answerLine2").Width _
                        + m_questionLabels("question3").Height + m_lines("answerLine3").Width
    End Sub

    ' Return the answer label width to assist in AlignAnswers during the build process.
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' The width of the answers may differ depending on the amount typed in.
        ' Return the widest of the three answers.
        Return Math.Max(Math.Max(m_answerLabels("answer1").Width, m_answerLabels("answer2").Width), m_answerLabels("answer3").Width)
    End Function

#End Region

#Region "Location Determination Subroutines and Functions"

    ''' <summary>
    ''' Questions and the spinner start just right of the numbering area. Each answer begins where
    ''' its question label ends. For example, with left 100, a numbering width of 30 and a question
    ''' width of 60, the question sits at 130 and the answer at 190.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        MySpinner.Left = left + Me.ExerciseNumberingAreaWidth
        m_questionLabels("question1").Left = left + Me.ExerciseNumberingAreaWidth
        m_questionLabels("question2").Left = left + Me.ExerciseNumberingAreaWidth
        m_questionLabels("question3").Left = left + Me.ExerciseNumberingAreaWidth

        m_answerLabels("answer1").Left = m_questionLabels("question1").Left + m_questionLabels("question1").Width
        m_answerLabels("answer2").Left = m_questionLabels("question2").Left + m_questionLabels("question2").Width
        m_answerLabels("answer3").Left = m_questionLabels("question3").Left + m_questionLabels("question3").Width

        ' Each answer line starts at the left edge of its row and is as wide as the spinner,
        ' whatever the lengths of the label texts.
        m_lines("answerLine1").X1 = m_questionLabels("question1").Left
        m_lines("answerLine1").X2 = m_questionLabels("question1").Left + MySpinner.Width
        m_lines("answerLine2").X1 = m_questionLabels("question2").Left
        m_lines("answerLine2").X2 = m_questionLabels("question2").Left + MySpinner.Width
        m_lines("answerLine3").X1 = m_questionLabels("question3").Left
        m_lines("answerLine3").X2 = m_questionLabels("question3").Left + MySpinner.Width
    End Sub

    ''' <summary>
    ''' The rows stack below the spinner. For example, with top 10, a spinner height of 150, label
    ''' heights of 20 and a line width of 1: question1 is at 162, line1 at 182 and question2 at 183.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        MySpinner.Top = top

        m_questionLabels("question1").Top = top + MySpinner.Height + 2
        m_answerLabels("answer1").Top = top + MySpinner.Height + 2
        ' The line sits at the bottom edge of the answer label, so it underlines the answer.
        m_lines("answerLine1").Y1 = m_answerLabels("answer1").Top + m_answerLabels("answer1").Height
        m_lines("answerLine1").Y2 = m_answerLabels("answer1").Top + m_answerLabels("answer1").Height

        ' The next row starts below the previous question label plus the line width, which keeps
        ' the line from touching the next row's text.
        m_questionLabels("question2").Top = m_questionLabels("question1").Top + m_questionLabels("question1").Height + m_lines("answerLine1").Width
        m_answerLabels("answer2").Top = m_questionLabels("question1").Top + m_questionLabels("question1").Height + m_lines("answerLine1").Width
        m_lines("answerLine2").Y1 = m_answerLabels("answer2").Top + m_answerLabels("answer2").Height
        m_lines("answerLine2").Y2 = m_answerLabels("answer2").Top + m_answerLabels("answer2").Height

        m_questionLabels("question3").Top = m_questionLabels("question2").Top + m_questionLabels("question2").Height + m_lines("answerLine2").Width
        m_answerLabels("answer3").Top = m_questionLabels("question2").Top + m_questionLabels("question2").Height + m_lines("answerLine2").Width
        m_lines("answerLine3").Y1 = m_answerLabels("answer3").Top + m_answerLabels("answer3").Height
        m_lines("answerLine3").Y2 = m_answerLabels("answer3").Top + m_answerLabels("answer3").Height
    End Sub

#End Region

#Region "Utility Subroutines and Functions"

    ''' <summary>
    ''' Only the answer labels use the key color, while the questions keep the normal color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_answerLabels("answer1").Color = keyColor
        m_answerLabels("answer2").Color = keyColor
        m_answerLabels("answer3").Color = keyColor
    End Sub

    ''' <summary>
    ''' This exercise type has no editor. It shows a message and returns False, so callers treat it
    ''' as unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ' Just notify the student that they can't edit.
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' The three probabilities are joined in question order with ", ". For example, answers a, b
    ''' and c give "a, b, c".
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Dim solutionStrings As String = String.Empty

        solutionStrings = MyValueSet.Questions(0).Probability _
            & ", " & MyValueSet.Questions(1).Probability _
            & ", " & MyValueSet.Questions(2).Probability

        Return solutionStrings
    End Function

    ''' <summary>
    ''' The same options apply to all three lines. Width also sets the row spacing, so
    ''' SetLocationTop and CalculateDimensions must run again for the new width to move anything.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_lines("answerLine1").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine1").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine1").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine1").Width = answerLineOptions.MyAnswerLineWidth

        m_lines("answerLine2").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine2").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine2").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine2").Width = answerLineOptions.MyAnswerLineWidth

        m_lines("answerLine3").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine3").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine3").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine3").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Every part moves by the same amount, which keeps the layout from SetLocationLeft intact
    ''' without working it out again.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each myLabel As Components.XLabel In m_questionLabels
            myLabel.Left += leftAdjustment
        Next
        For Each myLabel As Components.XLabel In m_answerLabels
            myLabel.Left += leftAdjustment
        Next
        For Each myLine As Components.XLine In m_lines
            myLine.X1 += leftAdjustment
            myLine.X2 += leftAdjustment
        Next
        MySpinner.Left += leftAdjustment
    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of AdjustLocationLeft and shifts both ends of each line.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each myLabel As Components.XLabel In m_questionLabels
            myLabel.Top += topAdjustment
        Next
        For Each myLabel As Components.XLabel In m_answerLabels
            myLabel.Top += topAdjustment
        Next
        For Each myLine As Components.XLine In m_lines
            myLine.Y1 += topAdjustment
            myLine.Y2 += topAdjustment
        Next
        MySpinner.Top += topAdjustment
    End Sub

#End Region

#Region "Clone Subroutine"

    ''' <summary>
    ''' MemberwiseClone copies the references. Each reference member is then replaced with its own
    ''' clone so that moving or restyling the copy does not change the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim MyClone As SpinnerExercise = MemberwiseClone()
        ' Structure things.
        MyClone.MyValueSet = CType(MyValueSet.Clone, SpinnerValueSet)
        MyClone.MySpinner = CType(MySpinner.Clone, Spinner)
        MyClone.m_questionLabels = m_questionLabels.Clone
        MyClone.m_answerLabels = m_answerLabels.Clone
        MyClone.m_lines = m_lines.Clone
        ' Objects inherited from the base class maintained here -- ExerciseNumber is specific to th class.
        MyClone.ExerciseNumber = ExerciseNumber.Clone
        Return MyClone
    End Function

#End Region

#Region "Draw Subroutine"

    ''' <summary>
    ''' Parts are drawn in this order: the exercise number, the spinner, the questions, then the
    ''' answers only when drawKey is set, and finally the answer lines.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Exercise number.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' Draw the spinner.
        MySpinner.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)

        ' Draw questions.
        For Each TempLabel As Components.XLabel In m_questionLabels
            TempLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
        ' Draw answers.
        For Each TempLabel As Components.XLabel In m_answerLabels
            If drawKey = True Then TempLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
        ' Draw the visible, active answer lines.
        For Each TempLine As Components.XLine In m_lines
            ' A line is drawn only when it is both visible and active. Visibility comes from
            ' SetAnswerLineOptions.
            If TempLine.Visible = True And TempLine.Active = True Then
                TempLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' This flag keeps the owned components from being disposed more than once.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    ' Each owned part is checked for Nothing before it is disposed.
                    If MySpinner IsNot Nothing Then MySpinner.Dispose()
                    If m_questionLabels IsNot Nothing Then m_questionLabels.Dispose()
                    If m_answerLabels IsNot Nothing Then m_answerLabels.Dispose()
                    If m_lines IsNot Nothing Then m_lines.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            ' The base class is always disposed, even if disposing one of the owned parts throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
