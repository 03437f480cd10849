''' <summary>
''' Builds and lays out an addition exercise with any number of addends, either as a vertical column
''' or as a horizontal row. CalculateSolution sums the numbers into NumberGroup.Solution, and Edit
''' reloads the numbers from a dialog and then recomputes that sum. Drawing follows a fixed order:
''' CreateStructure makes keyed labels and lines, and RefreshStructureFormat fills in text and font
''' and sizes each label. CalculateDimensions then derives the inner width and height from those
''' label sizes, and SetLocationLeft and SetLocationTop place everything using InnerWidth and the
''' base class's Top.
''' </summary>
Public Class MultipleAddendsExercise
    Inherits AdvancedOperationsExercise


    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub


    Public Overrides Sub CalculateSolution()
        ' The sum is reset first so that calling this more than once does not keep adding onto the
        ' previous total.
        NumberGroup.Solution.DecimalValue = 0.0

        For Each number As MyMath.Number In NumberGroup.Numbers
            NumberGroup.Solution.DecimalValue += number.DecimalValue
        Next

        ' The currency flag comes from the first number, so at least one number is needed here.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        ' Padding on the solution follows the group's orientation: on for vertical layouts and off
        ' for horizontal ones.
        If (NumberGroup.VerticalOrientation = True) Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If

        ' Formatting is applied last, after the value, currency, decimal places and padding are
        ' all set.
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation

        ' Clearing both collections lets the structure be rebuilt, for example on an orientation
        ' change, without duplicating labels or lines.
        Labels.Clear()
        Lines.Clear()

        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    Private Sub CreateNewStructureVertical()
        Dim l As Components.XLabel
        Dim ln As Components.XLine

        ' Vertical layout has one right-aligned label per addend, then the answer, a single plus
        ' sign and two lines; the plus label keeps default alignment.
        For x As Integer = 0 To NumberGroup.Numbers.Count - 1
            l = New Components.XLabel()
            l.Alignment = StringAlignment.Far
            Labels.Add(l, "addend")
        Next

        l = New Components.XLabel()
        l.Alignment = StringAlignment.Far
        Labels.Add(l, "answer")

        l = New Components.XLabel()
        Labels.Add(l, "operand")

        ln = New Components.XLine()
        Lines.Add(ln, "divider")

        ln = New Components.XLine()
        Lines.Add(ln, "answerLine")
    End Sub

    Private Sub CreateNewStructureHorizontal()
        Dim l As Components.XLabel
        Dim ln As Components.XLine

        ' Labels are added in reading order, which later code depends on; three numbers give
        ' addend, +, addend, +, addend, =, answer.
        For x As Integer = 0 To NumberGroup.Numbers.Count - 1
            l = New Components.XLabel()
            l.Alignment = StringAlignment.Far
            Labels.Add(l, "addend")

            If (x = (NumberGroup.Numbers.Count - 1)) Then
                l = New Components.XLabel()
                l.Alignment = StringAlignment.Far
                Labels.Add(l, "equals")
            Else
                l = New Components.XLabel()
                l.Alignment = StringAlignment.Far
                Labels.Add(l, "operand")
            End If
        Next

        l = New Components.XLabel()
        l.Alignment = StringAlignment.Far
        Labels.Add(l, "answer")

        ln = New Components.XLine()
        Lines.Add(ln, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim addendIndex As Integer

        ' addendIndex starts at 0, and because addend labels were created in number order, each
        ' one gets the matching number's text.
        For Each l As Components.XLabel In Labels
            Select Case l.Key
                Case "addend"
                    l.Text = Me.NumberGroup.Numbers(addendIndex).FormattedValue
                    addendIndex += 1 ' ensures that "addend" indexes are sequential

                    l.Font = font
                    ' The label is sized only after its text and font are set, since the dimension
                    ' calculation uses both.
                    l.CalculateDimensions()
                    l.Color = color
                Case "operand"
                    l.Text = My.Resources.SymbolAddition
                    l.Font = font
                    l.Color = color
                    l.CalculateDimensions()
                Case "equals"
                    l.Text = My.Resources.SymbolEquivalent
                    l.Font = font
                    l.Color = color
                    l.CalculateDimensions()
                Case "answer"
                    l.Text = Me.NumberGroup.Solution.FormattedValue
                    l.Font = font
                    ' Only the answer label uses keyColor, which is why ApplyKeyColorChange below
                    ' needs to recolor just that one label.
                    l.Color = keyColor
                    l.CalculateDimensions()
            End Select
        Next

        For Each ln As Components.XLine In Lines
            ln.Color = color
        Next

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            Me.CalculateInnerWidthVertical()
            Me.CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        Dim x As Integer = 0
        Dim w As Integer = 0

        ' The first addend sets the width, and each later addend needs its own width plus
        ' CurrencyAlignmentFactor. For example, with widths 40 and 38 and a factor of 8, 38 > 32
        ' gives w = 46, while a third addend of 30 (30 > 38 is false) leaves it unchanged.
        For Each l As Components.XLabel In Labels
            If (l.Key = "addend") Then
                If (x = 0) Then
                    w = l.Width
                Else
                    If (l.Width > (w - Me.CurrencyAlignmentFactor)) Then
                        w = l.Width + Me.CurrencyAlignmentFactor
                    End If
                End If

                x += 1
            End If
        Next

        ' The plus sign sits to the left of the column, so its width is added on top of the widest
        ' addend.
        w += Labels("operand").Width

        Me.InnerWidth = w
        Me.OuterWidth = w + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim x As Integer = 0
        Dim w As Integer = 0

        ' Each label adds its width plus a 2-pixel gap, the same step SetLocationLeftHorizontal
        ' uses when placing them.
        For x = 0 To Labels.Count - 1
            w += Labels(x).Width
            w += 2
        Next

        Me.InnerWidth = w
        Me.OuterWidth = w + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim x As Integer = 0
        Dim h As Integer = 0

        ' Height is the stacked addends plus the answer, the 2-pixel gap above it and the answer
        ' line's width as its thickness, matching SetLocationTopVertical.
        For x = 0 To Labels.Count - 1
            If (Labels(x).Key = "addend") Then
                h += Labels(x).Height
            End If
        Next

        h += Labels("answer").Height + 2
        h += Lines("answerLine").Width

        Me.InnerHeight = h
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim x As Integer = 0
        Dim h As Integer = 0

        ' Every label in a horizontal layout shares one row, so the answer's height serves as the
        ' row height.
        h = Labels("answer").Height

        Me.InnerHeight = h
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The base call runs first; the vertical branch relies on ExerciseNumberingAreaWidth and
        ' InnerWidth already being set.
        MyBase.SetLocationLeft(left, columnWidth)

        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            Me.SetLocationLeftVertical(left)
        Else
            Me.SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        ' The plus sign sits at the left edge of the inner area, and the answer is right-aligned
        ' to InnerWidth.
        Labels("operand").Left = left + Me.ExerciseNumberingAreaWidth
        Labels("answer").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Labels("answer").Width

        Dim x As Integer
        For Each l As Components.XLabel In Labels
            If (l.Key = "addend") Then
                If (x = 0) Then
                    ' The first number is right-aligned at the InnerWidth
                    l.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - l.Width
                Else
                    ' Subsequent numbers are set back an additional [Currency Alignment Factor]
                    l.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - l.Width - Me.CurrencyAlignmentFactor
                End If

                x += 1
            End If
        Next

        ' Both lines span the full inner width, from the plus sign's edge to the right edge of the
        ' numbers.
        Lines("divider").X1 = left + Me.ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

        Lines("answerLine").X1 = left + Me.ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        ' Placement starts just after the numbering area and steps by each width plus 2, in the
        ' order the labels were created.
        Dim x As Integer = left + Me.ExerciseNumberingAreaWidth

        For Each l As Components.XLabel In Labels
            l.Left = x
            x += l.Width + 2
        Next

        ' The answer line runs from the answer's left edge to the column's right edge, so it can
        ' extend beyond the answer text.
        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' The base call sets Me.Top, which both branches below read.
        MyBase.SetLocationTop(top)

        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            Me.SetLocationTopVertical()
        Else
            Me.SetLocationTopHorizontal()
        End If
    End Sub

    Private Sub SetLocationTopVertical()
        Dim y As Integer = Me.Top
        Dim lastTop As Integer = 0

        For Each l As Components.XLabel In Labels
            Select Case l.Key
                Case "addend"
                    l.Top = y
                    lastTop = y
                    y += l.Height
                Case "operand"
                    ' All addends come before the operand in the collection, so lastTop holds the
                    ' top of the last addend and the plus sign shares its row.
                    l.Top = (lastTop)
                Case "answer"
                    ' The answer starts 2 pixels below the bottom of the last addend, the gap
                    ' counted in CalculateInnerHeightVertical.
                    l.Top = (y + 2)
            End Select
        Next

        ' The divider is drawn 1 pixel above the answer, and the answer line directly under it.
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal()
        For Each l As Components.XLabel In Labels
            l.Top = Me.Top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Public Overrides Function Edit() As Boolean
        ' One text box is filled and enabled per number, in order; any text boxes beyond the count
        ' of numbers are left untouched.
        Using editor As New MultipleAddendsEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        ' Set fields on form
        Dim i As Integer
        For Each n As MyMath.Number In Me.NumberGroup.Numbers
            editor.TextBoxArray(i).Text = n.DecimalValue
            editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        If (editor.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            ' Save field returns
            i = 0
            Dim input As Decimal

            For Each n As MyMath.Number In Me.NumberGroup.Numbers
                If (editor.TextBoxArray(i).Text <> String.Empty) Then
                    ' The text box string is converted implicitly to Decimal here.
                    input = editor.TextBoxArray(i).Text

                    n.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(input)

                    ' Currency input is brought to two decimal places before RemoveDecimals, so
                    ' entry 3.5 (one place) becomes 35 and entry 3 (no places) becomes 300.
                    If (n.Currency = True) Then
                        If (n.DecimalPlaces = 1) Then
                            input *= 10
                        End If

                        If (n.DecimalPlaces = 0) Then
                            input *= 100
                        End If

                        n.DecimalPlaces = 2
                    End If

                    n.GeneratedValue = MyMath.Utilities.RemoveDecimals(input)
                Else
                    ' An empty box makes that number zero instead of keeping its old value.
                    n.GeneratedValue = 0
                End If

                ' ModifiedValue is reset to the new GeneratedValue before formatting, so earlier
                ' changes to it are dropped.
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()

                i += 1
            Next
            ' The solution is recomputed from the edited numbers, and returning True tells the
            ' caller the exercise changed.
            Me.CalculateSolution()

            Return True
        Else
            Return False
        End If
        End Using
    End Function


    Public Overrides Function Clone() As Object
        Dim exercise As MultipleAddendsExercise

        ' MemberwiseClone gives a shallow copy, which is then passed through the Clone overload
        ' that takes the copy for any further copying it does.
        exercise = MemberwiseClone()
        exercise = Me.Clone(exercise)

        Return exercise
    End Function

End Class
