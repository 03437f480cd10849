' Lays out and draws a fraction-times-whole-number exercise as one row: first operand, operator
' label, second operand, equals sign and solution, with an answer line under the solution. A value
' set supplies the three fractions, which UpdateValues copies into their display components.
' Rendering needs CreateStructure first, because later steps look labels and lines up by the keys
' it adds. RefreshStructureFormat should run next to set fonts, then CalculateDimensions, then
' SetLocationLeft and SetLocationTop, then Draw. Edit and Clone keep the value set and the
' displays in step.
Namespace Fractions
Public Class MultiplicationXWholeNumbersExercise

    Inherits Items.Exercise

    ''' <summary>
    ''' Holds the labels under the keys "operand" and "equals" once CreateStructure has run.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    ''' <summary>
    ''' Holds the line under the key "answerLine" once CreateStructure has run.
    ''' </summary>
    Private _lines As New Components.XLineCollection

    Private Fraction1Display As New Components.XFractionLabel
    Private Fraction2Display As New Components.XFractionLabel
    Private SolutionDisplay As New Components.XFractionLabel

    ''' <summary>
    ''' The constructor replaces this default instance with the value set it is given.
    ''' </summary>
    Private _valueSet As New MultiplicationXWholeNumbersValueSet

    Friend Property ValueSet() As MultiplicationXWholeNumbersValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MultiplicationXWholeNumbersValueSet)
            _valueSet = value
        End Set
    End Property

    Sub New(ByVal valueSet As MultiplicationXWholeNumbersValueSet)
        MyBase.New()

        Me.ValueSet = valueSet
        ' The displays are created with the fields, so they can be filled here before any layout
        ' step runs.
        UpdateValues(valueSet)
    End Sub

    ''' <summary>
    ''' Copies numerator, denominator and cardinal number from each fraction of the value set into
    ''' its display, overwriting what the display showed before; sizes are not recalculated here.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As MultiplicationXWholeNumbersValueSet)

        If (valueSet Is Nothing) Then
            Throw New System.ArgumentNullException("valueSet")
        End If

        Dim Numerator As Long
        Dim Denominator As Long
        Dim CardinalNumber As Long

        With valueSet.Fraction1
            Numerator = .Numerator
            Denominator = .Denominator
            CardinalNumber = .CardinalNumber
        End With
        Me.Fraction1Display.SetValues(Numerator, Denominator, CardinalNumber)

        With valueSet.Fraction2
            Numerator = .Numerator
            Denominator = .Denominator
            CardinalNumber = .CardinalNumber
        End With
        Me.Fraction2Display.SetValues(Numerator, Denominator, CardinalNumber)

        With valueSet.Solution
            Numerator = .Numerator
            Denominator = .Denominator
            CardinalNumber = .CardinalNumber
        End With
        Me.SolutionDisplay.SetValues(Numerator, Denominator, CardinalNumber)

    End Sub

    ''' <summary>
    ''' Clearing first lets this run again without adding a second entry under the same key.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        '' CLEAR STRUCTURE
        Me._lines.Clear()
        Me._labels.Clear()

        '' LABELS

        Dim newLabel As Components.XLabel

        '' OPERATION SYMBOL -----------------------------------------------------------------------------

        newLabel = New Components.XLabel
        Me._labels.Add(newLabel, "operand")

        '' EQUALS ---------------------------------------------------------------------------------------

        newLabel = New Components.XLabel
        Me._labels.Add(newLabel, "equals")

        '' LINES

        Dim newLine As Components.XLine

        '' ANSWER LINE ----------------------------------------------------------------------------------

        newLine = New Components.XLine
        Me._lines.Add(newLine, "answerLine")

    End Sub

    ''' <summary>
    ''' The solution display gets keyColor for both of its colours, so the whole answer is shown in
    ''' the key colour. When Task is 0, a non-blank "of" format from the app settings replaces the
    ''' default "of" symbol; a format of only spaces counts as blank because of Trim. Any other Task
    ''' value shows the multiplication symbol.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

        Me.Fraction1Display.Update(font, reducedFont, color, keyColor)
        Me.Fraction2Display.Update(font, reducedFont, color, keyColor)
        Me.SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        If Me.ValueSet.Task = 0 Then
            If Not My.Forms.FormWorkspace.AppSettings.MultiplicationOfFormat.Trim = String.Empty Then
                Me._labels("operand").Text = My.Forms.FormWorkspace.AppSettings.MultiplicationOfFormat
            Else
                Me._labels("operand").Text = My.Resources.SymbolOf
            End If
        Else
            Me._labels("operand").Text = My.Resources.SymbolMultiplication
        End If

        Me._labels("operand").Font = font
        Me._labels("operand").Alignment = StringAlignment.Center
        Me._labels("operand").Color = color

        Me._labels("equals").Text = My.Resources.SymbolEquivalent
        Me._labels("equals").Font = font
        Me._labels("equals").Alignment = StringAlignment.Center
        Me._labels("equals").Color = color

        For Each Line In Me._lines
            Line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' The displays and labels must be measured before the inner width is summed, so fonts need to
    ''' be set by RefreshStructureFormat first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me.Fraction1Display.CalculateDimensions()
        Me.Fraction2Display.CalculateDimensions()
        Me.SolutionDisplay.CalculateDimensions()
        For Each label In Me._labels
            label.CalculateDimensions()
        Next

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Gaps of 2 go before the first fraction, after it and after the operator; the equals sign and
    ''' solution have none. For example, widths 20, 10, 20, 10 and 20 give 2+20+2+10+2+20+10+20 =
    ''' 86, and the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer

        width += 2 '' space
        width += Me.Fraction1Display.Width
        width += 2 '' space
        width += Me._labels("operand").Width
        width += 2 '' space
        width += Me.Fraction2Display.Width
        width += Me._labels("equals").Width
        width += Me.SolutionDisplay.Width

        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the first fraction alone; the other parts are assumed to fit within
        ' it.
        Me.InnerHeight = Me.Fraction1Display.Height
    End Sub

    ''' <summary>
    ''' Walks left to right using the same gaps that CalculateInnerWidthHorizontal sums, so the
    ''' measured width and the placed parts agree.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim Position As Integer = left

        Position += Me.ExerciseNumberingAreaWidth
        Position += 2 '' space

        Me.Fraction1Display.SetHorizontalLeft(Position)
        Position += Me.Fraction1Display.Width + 2

        Me._labels("operand").Left = Position
        Position += Me._labels("operand").Width + 2

        Me.Fraction2Display.SetHorizontalLeft(Position)
        Position += Me.Fraction2Display.Width

        Me._labels("equals").Left = Position
        Position += Me._labels("equals").Width

        Me.SolutionDisplay.SetHorizontalLeft(Position)
        '' line is drawn beneath the solution

        Me._lines("answerLine").X1 = Position
        ' The line runs from the solution's left edge to the right edge of the column, so it can
        ' be longer than the solution.
        Me._lines("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        Me.Fraction1Display.SetLocationTop(top)
        Me.Fraction2Display.SetLocationTop(top)
        Me.SolutionDisplay.SetLocationTop(top)

        ' Centres both labels on the fraction's middle using integer division; for example top
        ' 100, fraction height 40 and label height 14 give 100 + 20 - 7 = 113.
        Dim positionTop As Integer = top + (Me.Fraction1Display.Height \ 2) - (Me._labels("equals").Height \ 2)
        Me._labels("equals").Top = positionTop
        Me._labels("operand").Top = positionTop

        ' The answer line sits at the bottom edge of the solution display, so SolutionDisplay must
        ' be placed before these two lines run.
        Me._lines("answerLine").Y1 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height
        Me._lines("answerLine").Y2 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height

    End Sub

    ''' <summary>
    ''' Shifts every already-placed part by the same amount instead of laying the row out again, so
    ''' a SetLocationLeft must have come first.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2Display.AdjustLocationLeft(leftAdjustment)
        Me.SolutionDisplay.AdjustLocationLeft(leftAdjustment)
        ''
        For Each label In Me._labels
            label.Left += leftAdjustment
        Next
        ''
        For Each Line In Me._lines
            Line.X1 += leftAdjustment
            Line.X2 += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        Me.Fraction1Display.AdjustLocationTop(topAdjustment)
        Me.Fraction2Display.AdjustLocationTop(topAdjustment)
        Me.SolutionDisplay.AdjustLocationTop(topAdjustment)
        ''
        For Each label In Me._labels
            label.Top += topAdjustment
        Next
        ''
        For Each Line In Me._lines
            Line.Y1 += topAdjustment
            Line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Overwrites the answer line's colour, style and width, including the colour set in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

        Me._lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        Me._lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        Me._lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        Me._lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth

    End Sub

    ''' <summary>
    ''' Only the solution is recoloured; the answer line keeps its own colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.SolutionDisplay.SetColor(keyColor)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Me.Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me.Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' The solution shows only when drawing the key, while the operands, labels and line are
        ' drawn in both cases.
        If drawKey Then
            Me.SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        ''

        Me._labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Me._labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each Line In Me._lines
            Line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function AcquireStringSolution() As String

        Return Me.ValueSet.AcquireFormattedSolution()

    End Function

    ''' <summary>
    ''' In both branches the editor receives a fraction and a whole number. Task 0 treats Fraction1
    ''' as the fraction and Fraction2's cardinal number as the whole number, and any other Task
    ''' swaps them. On OK the results are mapped back to the same slots, then the solution is
    ''' recalculated and the displays refreshed. Returns True on OK, otherwise False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New MultiplicationXWholeNumbersEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        If Me.ValueSet.Task = 0 Then
            editor.Setup(Me.ValueSet.Fraction1, Me.ValueSet.Fraction2.CardinalNumber)
        Else
            editor.Setup(Me.ValueSet.Fraction2, Me.ValueSet.Fraction1.CardinalNumber)
        End If

        Dim dialogResult As DialogResult = editor.ShowDialog

        If dialogResult = DialogResult.OK Then

            If Me.ValueSet.Task = 0 Then
                Me.ValueSet.Fraction1 = editor.AcquireFraction1
                Me.ValueSet.Fraction2 = editor.AcquireFraction2
            Else
                Me.ValueSet.Fraction1 = editor.AcquireFraction2
                Me.ValueSet.Fraction2 = editor.AcquireFraction1
            End If

            ' The solution must be recalculated before UpdateValues, or the solution display would
            ' show the answer to the old operands.
            Me.ValueSet.CalculateSolution()
            Me.UpdateValues(Me.ValueSet)

            Return True

        End If

        End Using

        Return False

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies references. The displays, labels, lines and number are replaced
        ' below so the copy can be laid out on its own. ValueSet is replaced too, so an edit to the
        ' copy leaves the original's as it was.
        Dim clonedExercise As MultiplicationXWholeNumbersExercise = Me.MemberwiseClone
        ''
        clonedExercise.Fraction1Display = Me.Fraction1Display.Clone
        clonedExercise.Fraction2Display = Me.Fraction2Display.Clone
        clonedExercise.SolutionDisplay = Me.SolutionDisplay.Clone
        ''
        clonedExercise._labels = Me._labels.Clone
        clonedExercise._lines = Me._lines.Clone
        ''
        clonedExercise.ExerciseNumber = Me.ExerciseNumber.Clone
        clonedExercise._valueSet = Me._valueSet.Clone
        ''
        Return clonedExercise

    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        Return Nothing

    End Function

End Class
End Namespace
