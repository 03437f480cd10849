Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' A chain of values added or subtracted in turn: a value whose NumberType is 1 is subtracted, any
''' other is added. Labels are keyed "number" (one per value), "operand" (one per value after the
''' first), "equals" (horizontal only) and "answer"; the base draws the answer as the hidden value.
''' </summary>
Public Class AdditionSubtractionExercise
    Inherits BasicOperationsExercise

    ''' <summary>
    ''' Keeps the given group. CalculateSolution and CreateStructure must both run before
    ''' RefreshStructureFormat, because it reads the solution and fills the labels they make.
    ''' </summary>
    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Sums from 0, so a first value with NumberType 1 is negated too: values 5 (type 0), 3 (type
    ''' 1) and 2 (type 0) give 0 + 5 - 3 + 2 = 4. The solution's decimal places come from the total
    ''' itself, and its padding follows the group's vertical orientation.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Operation = PossibleOperations.Addition
        Dim total As Decimal
        For Each number As Number In NumberGroup.Numbers
            If number.NumberType = 1 Then
                total -= number.DecimalValue
            Else
                total += number.DecimalValue
            End If
        Next
        NumberGroup.Solution.DecimalValue = total
        NumberGroup.Solution.Currency = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(total)
        NumberGroup.Solution.DecimalPadding = NumberGroup.VerticalOrientation
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Labels are added in reading order, with an operand before each number after the first. The
    ''' keyed walks in RefreshStructureFormat, SetLocationLeft and SetLocationTop rely on this
    ''' sequence. Only the vertical form gets the divider line, and its numbers are right-aligned so
    ''' their digits stack.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()
        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            If i > 0 Then Labels.Add(New XLabel With {.Alignment = StringAlignment.Near}, "operand")
            Labels.Add(New XLabel With {.Alignment = If(orientation = Enumerations.OrientationEnumeration.Vertical, StringAlignment.Far, StringAlignment.Near)}, "number")
        Next
        If orientation = Enumerations.OrientationEnumeration.Vertical Then
            Lines.Add(New XLine, "divider")
            Labels.Add(New XLabel With {.Alignment = StringAlignment.Far, .HiddenValue = 2}, "answer")
        Else
            Labels.Add(New XLabel With {.Alignment = StringAlignment.Near}, "equals")
            Labels.Add(New XLabel With {.Alignment = StringAlignment.Near, .HiddenValue = 2}, "answer")
        End If
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim index As Integer
        For Each label As XLabel In Labels
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            Select Case label.Key
                Case "number"
                    ' index counts the numbers already shown, so an operand, which always comes
                    ' before its number, reads the type of the number that follows it. For three
                    ' values the labels run number(0), operand(1), number(1), operand(2),
                    ' number(2).
                    label.Text = NumberGroup.Numbers(index).FormattedValue
                    index += 1
                Case "operand"
                    label.Text = If(NumberGroup.Numbers(index).NumberType = 1, My.Resources.SymbolSubtraction, My.Resources.SymbolAddition)
                Case "equals" : label.Text = My.Resources.SymbolEquivalent
                Case "answer" : label.Text = NumberGroup.Solution.FormattedValue
            End Select
            ' Sizes are measured here from the new text and font, so CalculateDimensions must run
            ' after this method.
            label.CalculateDimensions()
        Next
        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub

    Private Function OperandWidth() As Integer
        Dim widest As Integer
        For Each label As XLabel In Labels
            If label.Key = "operand" AndAlso label.Width > widest Then widest = label.Width
        Next
        Return widest
    End Function

    ''' <summary>
    ''' In vertical layout the width is the widest non-operand label plus the widest operand, since
    ''' operands sit in a strip at the left. With numbers 40 and 35 wide and an operand 10 wide,
    ''' that gives 50. The height adds up only the non-operand rows, because each operand shares its
    ''' number's row, plus 2 for the gap above the answer.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Dim width, height As Integer
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            For Each label As XLabel In Labels
                If label.Width > width AndAlso label.Key <> "operand" Then width = label.Width
                If label.Key <> "operand" Then height += label.Height
            Next
            width += OperandWidth()
            ' When HiddenValueStyle is 0, the answer label is widened to the whole inner width. It
            ' is never narrowed here.
            If HiddenValueStyle = 0 AndAlso Labels("answer").Width < width Then Labels("answer").Width = width
            InnerWidth = width
            InnerHeight = height + 2
        Else
            ' In horizontal layout every label but the answer takes its width plus a gap of 2,
            ' which matches the placement in SetLocationLeft. The answer's width is added after
            ' one more gap of 2, and the row is as tall as the answer label.
            For Each label As XLabel In Labels
                If label.Key <> "answer" Then width += label.Width + 2
            Next
            InnerWidthSansAnswer = width
            InnerWidth = width + 2 + Labels("answer").Width
            InnerHeight = Labels("answer").Height
        End If
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Vertical labels are right-aligned against InnerWidth, so CalculateDimensions must have set
    ''' it first. When only the answer is hidden in a non-vertical layout, the hidden span runs to
    ''' the column's right edge (left + columnWidth); otherwise it ends 2 past the answer.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
        Me.InnerLeft = left + ExerciseNumberingAreaWidth
        ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width
        Dim nextLeft As Integer = InnerLeft
        For Each label As XLabel In Labels
            If Orientation = Enumerations.OrientationEnumeration.Vertical Then
                label.Left = If(label.Key = "operand", InnerLeft, InnerLeft + InnerWidth - label.Width)
            Else
                label.Left = nextLeft
                nextLeft += label.Width + 2
            End If
        Next
        Dim answer As XLabel = Labels("answer")
        answer.HiddenValueX1 = answer.Left
        answer.HiddenValueX2 = If(HiddenValueIsAnswerOnly AndAlso Orientation <> Enumerations.OrientationEnumeration.Vertical, left + columnWidth, answer.Left + answer.Width + 2)
        For Each line As XLine In Lines
            line.X1 = InnerLeft
            line.X2 = InnerLeft + InnerWidth
        Next
    End Sub

    ''' <summary>
    ''' In vertical layout nextTop advances only for non-operand labels, so an operand shares the
    ''' top of the number after it. The answer is pushed down 2, and the divider is drawn 1 above
    ''' the answer, inside that gap. In horizontal layout all labels share one top.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        ExerciseNumber.Top = top
        Dim nextTop As Integer = top
        For Each label As XLabel In Labels
            If Orientation = Enumerations.OrientationEnumeration.Vertical Then
                If label.Key = "answer" Then nextTop += 2
                label.Top = nextTop
                If label.Key <> "operand" Then nextTop += label.Height
            Else
                label.Top = top
            End If
        Next
        For Each line As XLine In Lines
            line.Y1 = Labels("answer").Top - 1
            line.Y2 = Labels("answer").Top - 1
        Next
    End Sub

    ''' <summary>
    ''' Each value is shown as a decimal in the editor's boxes, so the editor needs at least as many
    ''' boxes as there are numbers. On OK, a blank box becomes 0, and each value is stored as its
    ''' decimal places plus RemoveDecimals' result. ModifiedValue is reset, so any rounding is
    ''' dropped, while NumberType is untouched, so signs stay. Text that CDec cannot convert raises
    ''' an exception. Cancel leaves the numbers as they were.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New AdditionSubtractionEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            editor.TextBoxArray(i).Text = CStr(NumberGroup.Numbers(i).DecimalValue)
            editor.TextBoxArray(i).Enabled = True
        Next
        If editor.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return False
        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            Dim number As Number = NumberGroup.Numbers(i)
            Dim value As Decimal = If(editor.TextBoxArray(i).Text = String.Empty, 0D, CDec(editor.TextBoxArray(i).Text))
            number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(value)
            number.GeneratedValue = Utilities.RemoveDecimals(value)
            number.ModifiedValue = number.GeneratedValue
            number.SetDecimalFormatting()
        Next
        CalculateSolution()
        Return True
        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, which the base Clone overload then completes.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As AdditionSubtractionExercise = DirectCast(MemberwiseClone(), AdditionSubtractionExercise)
        Return Clone(copy)
    End Function

End Class
