' Multiplication exercise that multiplies the first two numbers of its NumberGroup into the
' Solution and lays the problem out as keyed labels and lines, either stacked or in one row. The
' layout steps must run in order. CreateStructure rebuilds the label and line lists for the
' orientation. RefreshStructureFormat sets texts and fonts and measures each label.
' CalculateDimensions turns those widths into InnerWidth and InnerHeight. SetLocationLeft and
' SetLocationTop then place items from those sizes. Edit shows the editor dialog, writes edited
' values back into the numbers and recomputes the solution.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedMultiplicationExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()

        Dim number1 As Number = NumberGroup.Numbers(0)
        Dim number2 As Number = NumberGroup.Numbers(1)

        ' Only the first two numbers are used, and the product takes its currency flag from the
        ' first. DecimalPlaces comes from the product itself rather than from padding.
        NumberGroup.Solution.DecimalValue = number1.DecimalValue * number2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()

    End Sub

    Public Overrides Sub CreateStructure(ByVal newOrientation As OrientationEnumeration)

        Orientation = newOrientation

        ' Both lists are cleared so that switching orientation does not leave old labels and lines
        ' behind.
        Labels.Clear()
        Lines.Clear()

        If Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Number labels are added first, in the same order as NumberGroup.Numbers, because
    ''' RefreshStructureFormat pairs them by counting. The operand comes after the answer, and
    ''' SetLocationTopVertical puts it on the row of the last number.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        Dim label As XLabel
        Dim line As XLine

        Dim j As Int32 = 0
        For j = 0 To NumberGroup.Numbers.Count - 1
            label = New XLabel
            label.Alignment = StringAlignment.Far
            Labels.Add(label, "number")
        Next

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        label = New XLabel
        Labels.Add(label, "operand")

        line = New XLine
        Lines.Add(line, "divider")

        line = New XLine
        Lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' Labels go in reading order, for example number, operand, number, equals, answer.
    ''' SetLocationLeftHorizontal lays them out left to right in that order.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        Dim label As XLabel
        Dim line As XLine

        Dim j As Int32 = 0
        For j = 0 To NumberGroup.Numbers.Count - 1
            label = New XLabel
            label.Alignment = StringAlignment.Far
            Labels.Add(label, "number")
            If j = NumberGroup.Numbers.Count - 1 Then
                label = New XLabel
                label.Alignment = StringAlignment.Far
                Labels.Add(label, "equals")
            Else
                label = New XLabel
                label.Alignment = StringAlignment.Far
                Labels.Add(label, "operand")

            End If

        Next
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        line = New XLine
        Lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' i starts at zero and moves forward only on number labels, so the nth number label shows
    ''' Numbers(n). Only the answer uses keyColor.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        Dim i As Int32

        For Each label As XLabel In Labels
            Select Case label.Key
                Case "number"
                    label.Text = NumberGroup.Numbers(i).FormattedValue
                    i += 1
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "operand"

                    label.Text = My.Resources.SymbolMultiplication
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = NumberGroup.Solution.FormattedValue
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        For Each Line As XLine In Lines
            Line.Color = color
        Next


    End Sub

    ''' <summary>
    ''' Only the answer label uses the key color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()

        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Each number after the first is placed CurrencyAlignmentFactor further left than the first.
    ''' So if one is wider than the base minus that factor, the base grows to its width plus the
    ''' factor. For example, with first width 40, second 50 and factor 5, 50 &gt; 35 makes the width
    ''' 55.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        Dim number As Int32 = 0

        Dim dividendWidth As Int32 = 0

        For Each label As XLabel In Labels

            If label.Key = "number" Then

                If number = 0 Then
                    dividendWidth = label.Width
                Else
                    If label.Width > dividendWidth - CurrencyAlignmentFactor Then
                        dividendWidth = label.Width + CurrencyAlignmentFactor

                    End If

                End If
                number += 1

            End If

        Next

        ' Raises the width to at least the widest number label.
        For number = 0 To Labels.Count - 1
            If Labels(number).Key = "number" Then
                If Labels(number).Width > dividendWidth Then
                    dividendWidth = Labels(number).Width
                End If
            End If
        Next number

        ' The operand sits at the left edge beside the numbers, so its width is added to the
        ' column.
        dividendWidth = dividendWidth + Labels("operand").Width

        InnerWidth = dividendWidth

        OuterWidth = dividendWidth + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Every label, the answer included, adds its width plus a 2-pixel gap. For example, widths 20,
    ''' 10, 20, 10 and 30 give 90 + 10 = 100. This matches the step SetLocationLeftHorizontal uses.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim number As Int32 = 0

        ' aWidth adds up the widths of all labels, plus 2 between each.
        Dim aWidth As Int32 = 0

        For number = 0 To Labels.Count - 1
            aWidth = aWidth + Labels(number).Width
            aWidth = aWidth + 2
        Next

        InnerWidth = aWidth

        OuterWidth = aWidth + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The operand is left out because it shares the last number's row. The divider is left out
    ''' because it sits inside the 2-pixel gap above the answer. The answer line adds its Width.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()

        ' heights is used to initialize and increment height values of the
        ' following labels/lines as it considers each in turn:
        '   1. "number" key labels
        '   2. "answer" key label
        '   3. "answerLine" key line
        Dim heights As Int32 = 0

        For i As Int32 = 0 To Labels.Count - 1
            If Labels(i).Key = "number" Then heights = heights + Labels(i).Height

        Next

        heights = heights + (Labels("answer").Height + 2)
        heights = heights + Lines("answerLine").Width


        InnerHeight = heights

    End Sub

    ''' <summary>
    ''' All labels share one row, and the answer label's height alone is taken as the row height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        ' heights is the height of the "answer" key label.
        Dim heights As Int32 = 0

        heights = Labels("answer").Height
        InnerHeight = heights

    End Sub

    ''' <summary>
    ''' The base class is positioned first, then the labels and lines for the current orientation.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Int32, ByVal columnWidth As Int32)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    ''' <summary>
    ''' Numbers and answer are right-aligned to InnerWidth, which must already be computed. Every
    ''' number after the first is shifted left by CurrencyAlignmentFactor.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Int32)

        Labels("operand").Left = left + ExerciseNumberingAreaWidth

        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim j As Int32

        For Each label As XLabel In Labels
            If label.Key = "number" Then
                If j = 0 Then
                    label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width
                Else
                    label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width - CurrencyAlignmentFactor
                End If
                j += 1

            End If
        Next

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

    End Sub

    ''' <summary>
    ''' The answer line starts at the answer label and runs to the right edge of the column, not
    ''' just to the answer's width.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Int32, ByVal columnwidth As Int32)
        Dim incremental As Int32 = left + ExerciseNumberingAreaWidth

        For Each label As XLabel In Labels
            label.Left = incremental
            incremental += (label.Width + 2)
        Next


        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnwidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Int32)
        MyBase.SetLocationTop(top)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If

    End Sub

    ''' <summary>
    ''' currentDigit keeps the top of the last number seen, so the operand, which follows the
    ''' numbers in the list, lands on the last number's row. The answer sits 2 pixels below the
    ''' stack.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Int32)

        Dim incremental As Int32 = top
        Dim currentDigit As Int32

        For Each label As XLabel In Labels
            Select Case label.Key
                Case "number"
                    label.Top = incremental
                    currentDigit = incremental
                    incremental = incremental + label.Height
                Case "operand"
                    label.Top = currentDigit
                Case "answer"
                    label.Top = incremental + 2

            End Select
        Next

        ' The divider sits 1 pixel above the answer, inside the gap, and the answer line lies
        ' under the answer.
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height

    End Sub

    ''' <summary>
    ''' One row, so every label gets the same top.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Int32)


        For Each label As XLabel In Labels
            label.Top = top
        Next



        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height

    End Sub



    Public Overrides Function Edit() As Boolean

        ' Using disposes the dialog once Edit returns.
        Using Editor As New AdvancedMultiplicationEditor

        Editor.GroupBox1.Text = ExerciseNumber.Text

        Dim i As Integer = 0
        For Each Number As Number In NumberGroup.Numbers
            ' DecimalValue is converted to text implicitly.
            Editor.TextBoxArray(i).Text = Number.DecimalValue
            Editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim WasChanged As DialogResult = Editor.ShowDialog

        If WasChanged = DialogResult.OK Then

            i = 0
            For Each Number As Number In NumberGroup.Numbers

                Dim NewDecimal As Decimal
                If Editor.TextBoxArray(i).Text <> String.Empty Then
                    ' The text is converted implicitly to Decimal. IsValidEdit has already checked
                    ' that it parses.
                    NewDecimal = Editor.TextBoxArray(i).Text
                    Number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NewDecimal)

                    ' Currency values are rounded to two places if they have more. A value with
                    ' one or zero places is multiplied by 10 or 100 before RemoveDecimals, so 3
                    ' becomes 300, and DecimalPlaces is then set to 2.
                    If Number.Currency = True Then
                        ' scale decimal to proper currency place
                        If Number.DecimalPlaces > 2 Then
                            NewDecimal = Math.Round(NewDecimal, 2)
                            Number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NewDecimal)
                        End If
                        If Number.DecimalPlaces = 1 Then NewDecimal *= 10
                        If Number.DecimalPlaces = 0 Then NewDecimal *= 100
                        ' change DecimalPlaces to 2 for cents
                        Number.DecimalPlaces = 2
                    End If

                    Number.GeneratedValue = Utilities.RemoveDecimals(NewDecimal)
                Else
                    Number.GeneratedValue = 0
                End If

                ' ModifiedValue is overwritten, so the edited value replaces any earlier
                ' modification.
                Number.ModifiedValue = Number.GeneratedValue
                Number.SetDecimalFormatting()
                i += 1
            Next

            ' recalculate solution
            CalculateSolution()
            Return True

        Else
            Return False
        End If

        End Using

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies fields shallowly, so reference fields still point to the
        ' original's objects when the copy is passed to the Clone overload that takes an exercise.
        Dim newExercise As AdvancedMultiplicationExercise = DirectCast(MemberwiseClone(), AdvancedMultiplicationExercise)

        newExercise = DirectCast(Clone(newExercise), AdvancedMultiplicationExercise)

        Return newExercise

    End Function

End Class
