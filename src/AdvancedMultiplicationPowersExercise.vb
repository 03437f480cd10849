' Lays out and formats a multiplication exercise built from a NumberGroup's numbers, their product
' and the multiplication sign, either stacked vertically or in one horizontal row.
' CalculateSolution fills the group's Solution. CreateStructure builds keyed labels and lines for
' the chosen orientation, and RefreshStructureFormat puts text and fonts into them and sizes them.
' CalculateDimensions then derives the inner and outer size from those label sizes, and
' SetLocationLeft and SetLocationTop place each piece, so the calls need that order because each
' step reads widths, heights or keys set by the one before. Edit lets the user retype the numbers
' and recomputes the solution.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedMultiplicationPowersExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Only Numbers(0) and Numbers(1) enter the product. The answer takes its Currency flag from
    ''' the first number, and its decimal places come from the product itself rather than from the
    ''' operands, with padding off, so SetFormatting, called last, formats the value actually
    ''' computed.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim n1 As Number = NumberGroup.Numbers(0)
        Dim n2 As Number = NumberGroup.Numbers(1)
        NumberGroup.Solution.DecimalValue = n1.DecimalValue * n2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Both collections are cleared first so a repeated call rebuilds from scratch instead of
    ''' appending; the orientation is stored because CalculateDimensions, SetLocationLeft and
    ''' SetLocationTop branch on it later.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Vertical order is every number, then the answer, then the operand sign;
    ''' SetLocationTopVertical depends on the sign coming after the numbers, because it gives the
    ''' sign the top of the last number it saw. Number and answer labels are right-aligned so their
    ''' digits line up.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim tmpL As Components.XLabel
        Dim tmpR As Components.XLine

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            tmpL = New Components.XLabel
            tmpL.Alignment = StringAlignment.Far
            Labels.Add(tmpL, "number")
        Next
        'now add the answer
        tmpL = New Components.XLabel
        tmpL.Alignment = StringAlignment.Far
        Labels.Add(tmpL, "answer")
        'add the operand sign
        tmpL = New Components.XLabel
        Labels.Add(tmpL, "operand")

        'draw the divider line between last number and solution
        tmpR = New Components.XLine
        Lines.Add(tmpR, "divider")
        'draw line below answer
        tmpR = New Components.XLine
        Lines.Add(tmpR, "answerLine")
    End Sub

    ''' <summary>
    ''' Labels are added in reading order, each number followed by a sign: for two numbers that
    ''' gives number, operand, number, equals, answer. SetLocationLeftHorizontal places them left to
    ''' right in exactly this collection order, so this order is the visual order.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim tmpL As Components.XLabel
        Dim tmpR As Components.XLine

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            tmpL = New Components.XLabel
            tmpL.Alignment = StringAlignment.Far
            Labels.Add(tmpL, "number")

            ' The last number is followed by an equals sign instead of a multiplication sign.
            If i = NumberGroup.Numbers.Count - 1 Then
                tmpL = New Components.XLabel
                tmpL.Alignment = StringAlignment.Far
                Labels.Add(tmpL, "equals")
            Else
                tmpL = New Components.XLabel
                tmpL.Alignment = StringAlignment.Far
                Labels.Add(tmpL, "operand")
            End If
        Next
        'now add the answer
        tmpL = New Components.XLabel
        tmpL.Alignment = StringAlignment.Far
        Labels.Add(tmpL, "answer")

        'draw line below answer
        tmpR = New Components.XLine
        Lines.Add(tmpR, "answerLine")
    End Sub

    ''' <summary>
    ''' Number labels take their text from NumberGroup.Numbers in turn through index, which starts
    ''' at zero: the first number label shows Numbers(0), the next Numbers(1), and so on, which
    ''' relies on the labels still being in the order CreateStructure added them. Only the answer
    ''' uses keyColor. Each label's CalculateDimensions runs after its text and font are set, since
    ''' the exercise's own CalculateDimensions reads those sizes.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Dim tmpL As Components.XLabel
        Dim tmpR As Components.XLine
        Dim index As Integer

        For Each tmpL In Labels
            Select Case tmpL.Key
                Case "number"
                    tmpL.Text = NumberGroup.Numbers(index).FormattedValue
                    index += 1
                    tmpL.Font = font
                    tmpL.CalculateDimensions()
                    tmpL.Color = color
                Case "operand"
                    tmpL.Text = My.Resources.SymbolMultiplication
                    tmpL.Font = font
                    tmpL.Color = color
                    tmpL.CalculateDimensions()
                Case "equals"
                    tmpL.Text = My.Resources.SymbolEquivalent
                    tmpL.Font = font
                    tmpL.Color = color
                    tmpL.CalculateDimensions()
                Case "answer"
                    tmpL.Text = NumberGroup.Solution.FormattedValue
                    tmpL.Font = font
                    tmpL.Color = keyColor
                    tmpL.CalculateDimensions()
            End Select
        Next

        ' Lines carry no text, so only their colour is refreshed.
        For Each tmpR In Lines
            tmpR.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Only the answer label uses the key colour, so a key colour change touches just that label
    ''' and leaves sizes and positions as they are.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Width is computed before height in both branches; both read label sizes, so they depend on
    ''' RefreshStructureFormat having sized the labels.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        'the inner width is based on the single widest number.
        Dim i As Integer = 0
        Dim index As Integer = 0
        Dim maxNumberWidth As Integer = 0
        Dim tmpL As Components.XLabel

        ' Every number after the first is placed CurrencyAlignmentFactor further left, so the
        ' width reserves that extra space. Example: widths 40 and 50 with a factor of 4; the first
        ' sets the maximum to 40, and 50 exceeds 40 - 4, so the maximum becomes 50 + 4 = 54.
        For Each tmpL In Labels
            If tmpL.Key = "number" Then
                If index = 0 Then
                    maxNumberWidth = tmpL.Width
                Else
                    If tmpL.Width > maxNumberWidth - Me.CurrencyAlignmentFactor Then
                        maxNumberWidth = tmpL.Width + Me.CurrencyAlignmentFactor
                    End If
                End If
                index += 1
            End If
        Next

        ' This second pass makes the width at least that of the widest number label, whatever the
        ' factor-adjusted test above decided.
        For i = 0 To Labels.Count - 1
            If (Labels(i).Key = "number") Then
                If (Labels(i).Width > maxNumberWidth) Then
                    maxNumberWidth = Labels(i).Width
                End If
            End If
        Next

        ' add the operand width to the width of the longest number
        maxNumberWidth += Labels("operand").Width

        ' OuterWidth adds the numbering area, which SetLocationLeftVertical keeps to the left of
        ' the exercise.
        InnerWidth = maxNumberWidth
        OuterWidth = maxNumberWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Every label, signs included, contributes its width plus a gap of 2, the same step
    ''' SetLocationLeftHorizontal uses; with widths 10, 8, 10, 8 and 20 the inner width is 56 + 5 ×
    ''' 2 = 66.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        'the inner width is based the width of all the numbers and symbols
        Dim i As Integer = 0
        Dim totalWidth As Integer = 0

        For i = 0 To Labels.Count - 1
            totalWidth += Labels(i).Width
            totalWidth += 2
        Next
        InnerWidth = totalWidth
        OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Height is the stacked number heights, the answer height, the gap of 2 that
    ''' SetLocationTopVertical leaves above the answer, and the Width of answerLine. Example: two
    ''' numbers of height 20, an answer of 20 and a line width of 1 give 40 + 22 + 1 = 63. The
    ''' operand adds nothing because it shares the last number's row.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim i As Integer = 0
        Dim runningHeight As Integer = 0

        For i = 0 To Labels.Count - 1
            If Labels(i).Key = "number" Then
                runningHeight += Labels(i).Height
            End If
        Next

        'add the additional padding for the answer and the line under
        runningHeight += Labels("answer").Height + 2

        runningHeight += Lines("answerLine").Width
        InnerHeight = runningHeight
    End Sub

    ''' <summary>
    ''' In a single row every label shares one top, so the answer height alone is taken as the row
    ''' height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim runningHeight As Integer = 0

        runningHeight = Labels("answer").Height
        InnerHeight = runningHeight
    End Sub

    ''' <summary>
    ''' The base class is called first, then the orientation-specific placement, which starts from
    ''' left offset by ExerciseNumberingAreaWidth.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    ''' <summary>
    ''' Everything is right-aligned to left + ExerciseNumberingAreaWidth + InnerWidth, except that
    ''' numbers after the first end CurrencyAlignmentFactor further left, as reserved in
    ''' CalculateInnerWidthVertical. The operand sits at the far left of the inner area, and both
    ''' lines span the full inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim tmpL As Components.XLabel
        Dim index As Integer

        For Each tmpL In Labels
            If tmpL.Key = "number" Then
                If index = 0 Then
                    tmpL.Left = left + ExerciseNumberingAreaWidth + InnerWidth - tmpL.Width
                Else
                    tmpL.Left = left + ExerciseNumberingAreaWidth + InnerWidth - tmpL.Width - Me.CurrencyAlignmentFactor
                End If
                index += 1
            End If
        Next

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    ''' <summary>
    ''' Labels are placed left to right in collection order with the same gap of 2 used by
    ''' CalculateInnerWidthHorizontal.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)
        Dim tmpL As Components.XLabel
        Dim runningLeft As Integer = left + ExerciseNumberingAreaWidth

        For Each tmpL In Labels
            tmpL.Left = runningLeft
            runningLeft += tmpL.Width + 2
        Next

        ' The underline starts at the answer and runs to the right edge of the column, left +
        ' columnwidth, rather than stopping at the answer's width.
        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnwidth
    End Sub

    ''' <summary>
    ''' The helpers read the Top property rather than the argument.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' runningTop moves down by each number's height, and hotTop keeps the top of the most recent
    ''' number, so the operand, which follows all numbers in the collection, lands on the last
    ''' number's row. The answer goes 2 below the last number, the divider 1 above the answer, and
    ''' answerLine at the answer's bottom edge.
    ''' </summary>
    Private Sub SetLocationTopVertical()
        Dim tmpL As Components.XLabel
        Dim runningTop As Integer = Top
        Dim hotTop As Integer = 0

        For Each tmpL In Labels
            Select Case tmpL.Key
                Case "number"
                    tmpL.Top = runningTop
                    hotTop = runningTop
                    runningTop += tmpL.Height
                Case "operand"
                    tmpL.Top = hotTop
                Case "answer"
                    tmpL.Top = runningTop + 2
            End Select
        Next

        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    ''' <summary>
    ''' All labels share one top, and only the answer is underlined.
    ''' </summary>
    Private Sub SetLocationTopHorizontal()
        Dim tmpL As Components.XLabel

        For Each tmpL In Labels
            tmpL.Top = Top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    ''' <summary>
    ''' Each number's current value goes into its own text box in order, so the editor needs at
    ''' least as many boxes as there are numbers. On OK each box is read back into the matching
    ''' number and the solution is recalculated before returning True; on any other result nothing
    ''' changes and False is returned.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using frm As New AdvancedMultiplicationEditor
        frm.GroupBox1.Text = ExerciseNumber.Text

        Dim tmpNum As Number
        Dim i As Integer
        For Each tmpNum In NumberGroup.Numbers
            frm.TextBoxArray(i).Text = tmpNum.DecimalValue
            frm.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim res As DialogResult = frm.ShowDialog
        If res = Windows.Forms.DialogResult.OK Then
            i = 0
            For Each tmpNum In NumberGroup.Numbers
                ' An empty box sets the value to 0; other text is converted with CDec, which
                ' raises an exception for text it cannot convert.
                If Not frm.TextBoxArray(i).Text = String.Empty Then
                    Dim tmpDec As Decimal = CDec(frm.TextBoxArray(i).Text)
                    ' Currency values are rounded to cents first. A value with one decimal place
                    ' is then multiplied by 10 and one with none by 100, and DecimalPlaces is
                    ' fixed at 2, so 3.5 becomes 35 and 3 becomes 300 before RemoveDecimals.
                    If tmpNum.Currency Then tmpDec = Math.Round(tmpDec, 2, MidpointRounding.AwayFromZero)
                    tmpNum.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(tmpDec)
                    If tmpNum.Currency Then
                        If tmpNum.DecimalPlaces = 1 Then tmpDec *= 10
                        If tmpNum.DecimalPlaces = 0 Then tmpDec *= 100
                        tmpNum.DecimalPlaces = 2
                    End If
                    tmpNum.GeneratedValue = Utilities.RemoveDecimals(tmpDec)
                Else
                    tmpNum.GeneratedValue = 0
                End If
                ' ModifiedValue is reset from GeneratedValue so the two agree before
                ' SetDecimalFormatting.
                tmpNum.ModifiedValue = CDec(tmpNum.GeneratedValue)
                tmpNum.SetDecimalFormatting()
                i += 1
            Next

            ' The product depends on the new values, so it is recomputed before True tells the
            ' caller the exercise changed.
            CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using

    End Function

    ''' <summary>
    ''' MemberwiseClone gives a shallow copy of this exercise; that copy is passed to the
    ''' one-argument Clone overload and the result is cast back to this type.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As AdvancedMultiplicationPowersExercise = MemberwiseClone()
        copy = DirectCast(Clone(copy), AdvancedMultiplicationPowersExercise)
        Return copy
    End Function


#End Region

End Class
