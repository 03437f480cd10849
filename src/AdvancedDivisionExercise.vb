''' <summary>
''' Represents a division exercise on a group of two numbers, with Numbers(0) as the dividend and
''' Numbers(1) as the divisor. It computes the rounded quotient into the group's Solution. It builds
''' named labels and lines for either a vertical long-division layout or a horizontal dividend,
''' operator, divisor, equals, answer row. The steps must run in order: CreateStructure, then
''' RefreshStructureFormat, which sets label text and measures it, then CalculateDimensions, then
''' SetLocationLeft and SetLocationTop, because each step reads the labels, widths or InnerWidth
''' produced by the one before. Edit round-trips the values through AdvancedDivisionEditor and
''' recomputes the solution.
''' </summary>
Public Class AdvancedDivisionExercise
    Inherits AdvancedOperationsExercise


    Private _roundAnswer As Enumerations.DecimalRoundingEnumeration = Enumerations.DecimalRoundingEnumeration.RoundTo2
    Public Property RoundAnswer() As Enumerations.DecimalRoundingEnumeration
        Get
            Return Me._roundAnswer
        End Get
        Set(ByVal value As Enumerations.DecimalRoundingEnumeration)
            Me._roundAnswer = value
        End Set
    End Property


    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub


    Public Overrides Sub CalculateSolution()
        Dim num1 As MyMath.Number = Me.NumberGroup.Numbers.Item(0)
        Dim num2 As MyMath.Number = Me.NumberGroup.Numbers.Item(1)
        ' The digit count is the enum's integer value plus one, and the same count is stored as
        ' DecimalPlaces so the display shows exactly the rounded digits. For example, with rounds
        ' = 2, 10 / 3 gives 3.33.
        Dim rounds As Integer = Me.RoundAnswer + 1

        ' A zero divisor yields a solution of 0 instead of letting the decimal division throw.
        If (num2.DecimalValue = 0) Then
            Me.NumberGroup.Solution.DecimalValue = 0
        Else
            Me.NumberGroup.Solution.DecimalValue = num1.DecimalValue / num2.DecimalValue
            ' AwayFromZero turns 2.345 into 2.35 and -2.345 into -2.35 at two places, where the
            ' default banker's rounding would give 2.34.
            Me.NumberGroup.Solution.DecimalValue = Decimal.Round(Me.NumberGroup.Solution.DecimalValue, rounds, MidpointRounding.AwayFromZero)
        End If

        Me.NumberGroup.Solution.DecimalPlaces = rounds
        ' The result is flagged as currency whenever the dividend is, regardless of the divisor's
        ' flag.
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers.Item(0).Currency
        Me.NumberGroup.Solution.DecimalPadding = False
        Me.NumberGroup.Solution.SetFormatting()
    End Sub


    ''' <summary>
    ''' Orientation is stored before anything else because every later layout method branches on it.
    ''' Both collections are cleared so repeated calls rebuild the parts from scratch.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation

        Me.Labels.Clear()
        Me.Lines.Clear()

        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub


    ''' <summary>
    ''' These label keys are the names that RefreshStructureFormat, CalculateDimensions and the
    ''' SetLocation methods look up, so a renamed key must be changed in all of them.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim l As Components.XLabel
        Dim line As Components.XLine

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "divisor", "number")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "dividend", "number")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "answer")

        line = New Components.XLine
        line.Style = "division"
        Me.Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' "operand" and "equals" exist only in this layout, which is why RefreshStructureFormat fills
    ''' them only when Orientation is Horizontal.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim l As Components.XLabel
        Dim line As Components.XLine

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "dividend", "number")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "operand")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "divisor", "number")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "equals")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        Me.Labels.Add(l, "answer")

        line = New Components.XLine
        Me.Lines.Add(line, "answerLine")
    End Sub


    ''' <summary>
    ''' Each label gets its text, font and color and is then measured, so the widths and heights
    ''' read by CalculateDimensions are only valid after this runs.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim i As Integer
        Dim l As Components.XLabel

        l = Me.Labels.Item("divisor")
        l.Text = Me.NumberGroup.Numbers.Item(1).FormattedValue
        i += 1
        l.Font = font
        l.Color = color
        l.CalculateDimensions()

        l = Me.Labels.Item("dividend")
        l.Text = Me.NumberGroup.Numbers.Item(0).FormattedValue
        i += 1
        l.Font = font
        l.Color = color
        l.CalculateDimensions()

        If (Me.Orientation = Enumerations.OrientationEnumeration.Horizontal) Then
            l = Me.Labels.Item("operand")
            l.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            l.Font = font
            l.Color = color
            l.CalculateDimensions()

            l = Me.Labels.Item("equals")
            l.Text = My.Resources.SymbolEquivalent
            l.Font = font
            l.Color = color
            l.CalculateDimensions()
        End If

        ' The answer alone uses keyColor, which ApplyKeyColorChange can later swap without
        ' re-measuring.
        l = Me.Labels.Item("answer")
        l.Text = Me.NumberGroup.Solution.FormattedValue
        l.Font = font
        l.Color = keyColor
        l.CalculateDimensions()

        For Each line As Components.XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Labels.Item("answer").Color = keyColor
    End Sub


    Public Overrides Sub CalculateDimensions()
        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        Dim w As Integer = 0
        Dim verticalSpacing As Integer = 4

        ' Standard vertical width is the wider of dividend and answer, plus the divisor and a
        ' 4-pixel gap. For example, dividend 40, answer 30 and divisor 20 give 64.
        If (Me.Labels.Item("dividend").Width >= Me.Labels.Item("answer").Width) Then
            w = Me.Labels.Item("dividend").Width
        Else
            w = Me.Labels.Item("answer").Width
        End If

        w += (Me.Labels.Item("divisor").Width + verticalSpacing)
        ' For any nonzero format, the dividend sits left with the divisor or answer 2 pixels to
        ' its right, so the width is recomputed; with the same numbers this gives 40 + 2 + 30 =
        ' 72.
        If FormWorkspace.AppSettings.VerticalDivisionFormat <> 0 Then w = Me.Labels.Item("dividend").Width + 2 + Math.Max(Me.Labels.Item("divisor").Width, Me.Labels.Item("answer").Width)

        Me.InnerWidth = w
        ' The outer width adds the numbering area that the SetLocation methods skip past.
        Me.OuterWidth = w + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim w As Integer = 0
        Dim i As Integer = 0

        w = 0
        ' The sum includes a 2-pixel gap after every label, the same spacing
        ' SetLocationLeftHorizontal uses. For example, widths 20, 10, 15, 10 and 25 give 80 + 10 =
        ' 90.
        For i = 0 To Me.Labels.Count - 1
            w += Me.Labels.Item(i).Width
            w += 2
        Next

        Me.InnerWidth = w
        Me.OuterWidth = w + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim h As Integer = 0
        ' The answer row sits above the dividend row with a 2-pixel gap; the divisor shares the
        ' dividend row, so its height is not added.
        h = Me.Labels.Item("answer").Height + Me.Labels.Item("dividend").Height + 2
        Me.InnerHeight = h
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim h As Integer = 0
        ' All labels share one row, and the height is taken from the answer label only.
        h = Me.Labels.Item("answer").Height
        Me.InnerHeight = h
    End Sub


    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            If (FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionDisplayEnumeration.Standard) Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        With Me.Labels
            Dim [label] As Components.XLabel
            ' The wider of dividend and answer is right-aligned to the inner right edge, and the
            ' narrower is given the same left edge, so both start at one x position.
            If (.Item("dividend").Width >= .Item("answer").Width) Then
                [label] = .Item("dividend")
                [label].Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - [label].Width

                [label] = .Item("answer")
                [label].Left = .Item("dividend").Left
            Else
                [label] = .Item("answer")
                [label].Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - [label].Width

                [label] = .Item("dividend")
                [label].Left = .Item("answer").Left
            End If

            [label] = .Item("divisor")
            ' The 4-pixel gap matches verticalSpacing in CalculateInnerWidthVertical. The divider
            ' starts 2 pixels left of the dividend and ends at its right edge.
            [label].Left = .Item("dividend").Left - [label].Width - 4

            Me.Lines.Item("divider").X1 = .Item("dividend").Left - 2
            Me.Lines.Item("divider").X2 = .Item("dividend").Left + .Item("dividend").Width
        End With
    End Sub

    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        With Me.Labels
            Dim w As Integer

            ' In this layout the dividend starts at the left, the divisor sits 2 pixels to its
            ' right, and the answer is placed under the divisor. The divider spans the wider of
            ' divisor and answer.
            .Item("dividend").Left = left + Me.ExerciseNumberingAreaWidth
            .Item("divisor").Left = .Item("dividend").Left + .Item("dividend").Width + 2
            .Item("answer").Left = .Item("divisor").Left

            If (.Item("answer").Width > .Item("divisor").Width) Then
                w = .Item("answer").Width
            Else
                w = .Item("divisor").Width
            End If

            Me.Lines.Item("divider").X1 = .Item("divisor").Left
            Me.Lines.Item("divider").X2 = .Item("divisor").Left + w
        End With
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        ' Labels are placed left to right, each advancing the cursor by its width plus 2, in the
        ' same order they were added.
        Dim currentLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        Dim horizontalSpacing As Integer = 2
        Dim l As Components.XLabel

        '("dividend", "operand", "divisor", "equals", "answer")

        l = Me.Labels.Item("dividend")
        l.Left = currentLeft
        currentLeft += l.Width + horizontalSpacing

        l = Me.Labels.Item("operand")
        l.Left = currentLeft
        currentLeft += l.Width + horizontalSpacing

        l = Me.Labels.Item("divisor")
        l.Left = currentLeft
        currentLeft += l.Width + horizontalSpacing

        l = Me.Labels.Item("equals")
        l.Left = currentLeft
        currentLeft += l.Width + horizontalSpacing

        l = Me.Labels.Item("answer")
        l.Left = currentLeft
        currentLeft += l.Width + horizontalSpacing

        Me.Lines.Item("answerLine").X1 = Me.Labels.Item("answer").Left
        ' The answer line runs from the answer's left edge to the right edge of the column,
        ' whatever the answer's width.
        Me.Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If (Me.Orientation = Enumerations.OrientationEnumeration.Vertical) Then
            If (FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionDisplayEnumeration.Standard) Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)

        With Me.Labels
            Dim currentTop As Integer
            Dim l As Components.XLabel

            currentTop = top

            'answer
            l = .Item("answer")
            ' The answer is placed at Me.Top, which is set by the base call, while the lower row
            ' is counted from the top parameter plus the answer height.
            l.Top = Me.Top
            currentTop += l.Height

            'divisor, dividend
            l = .Item("divisor")
            l.Top = currentTop

            l = .Item("dividend")
            l.Top = currentTop

            'divider
            Me.Lines.Item("divider").Y1 = .Item("dividend").Top - 1
            Me.Lines.Item("divider").Y2 = .Item("dividend").Top - 1
            Me.Lines.Item("divider").ArmHeight = .Item("dividend").Height * 0.8
            Me.Lines.Item("divider").ArmDepth = .Item("dividend").Height * 0.1
        End With

    End Sub

    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)

        With Me.Labels
            ' The dividend and divisor share the top row, and the answer goes directly below the
            ' divisor, with the divider 1 pixel above the answer.
            .Item("dividend").Top = top
            .Item("divisor").Top = top
            .Item("answer").Top = top + .Item("divisor").Height
            Me.Lines.Item("divider").Y1 = .Item("answer").Top - 1
            Me.Lines.Item("divider").Y2 = .Item("answer").Top - 1
            Me.Lines.Item("divider").ArmHeight = .Item("divisor").Height * 0.8
        End With

    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        ' Me.Top is also set here, and every label shares one top. The answer line is then drawn
        ' along the answer's bottom edge as an underline.
        Me.Top = top

        For Each l As Components.XLabel In Me.Labels
            l.Top = top
        Next

        Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
        Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height

    End Sub

    Public Overrides Function [Edit]() As Boolean
        Using editor As New AdvancedDivisionEditor

        ' The group box caption shows this exercise's number.
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        Dim i As Integer
        For Each n As MyMath.Number In Me.NumberGroup.Numbers
            ' Values are loaded in collection order, so Numbers(0) goes to TextBox1 and Numbers(1)
            ' to TextBox2.
            editor.TextBoxArray(i).Text = n.DecimalValue
            editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim result As DialogResult
        result = editor.ShowDialog()

        If (result = System.Windows.Forms.DialogResult.OK) Then
            i = 0
            For Each n As MyMath.Number In Me.NumberGroup.Numbers
                If (editor.TextBoxArray(i).Text <> String.Empty) Then
                    ' CDec is reached only after the editor's closing check has accepted the text;
                    ' an empty box instead sets the value to 0.
                    Dim d As Decimal = CDec(editor.TextBoxArray(i).Text)
                    ' A currency entry is first rounded to cents.
                    If n.Currency Then d = Math.Round(d, 2, MidpointRounding.AwayFromZero)
                    n.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(d)
                    ' The value is scaled so it carries the same digits as a two-decimal amount,
                    ' and DecimalPlaces is forced to 2: 3.5 becomes 35, and 4 becomes 400.
                    If (n.Currency) Then
                        If (n.DecimalPlaces = 1) Then
                            d *= 10
                        End If
                        If (n.DecimalPlaces = 0) Then
                            d *= 100
                        End If
                        n.DecimalPlaces = 2
                    End If
                    n.GeneratedValue = MyMath.Utilities.RemoveDecimals(d)
                Else
                    n.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new GeneratedValue, and the formatting is
                ' refreshed from the new decimal places.
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()
                i += 1
            Next
            ' The solution is recomputed from the edited numbers before reporting success.
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object
        Dim exercise As AdvancedDivisionExercise
        ' A shallow copy is passed to the Clone overload that takes an exercise, and that
        ' overload's result is returned.
        exercise = MemberwiseClone()
        exercise = Me.Clone(exercise)
        Return exercise
    End Function

End Class
