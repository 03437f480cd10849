' Lays out and edits an addition exercise, either vertical (numbers stacked over a divider, answer
' and answer line) or horizontal (number + number = answer). CreateStructure builds the keyed
' labels and lines, RefreshStructureFormat fills and sizes them, CalculateDimensions derives the
' inner and outer size from those label sizes, and SetLocationLeft/SetLocationTop place everything
' using InnerWidth; each step depends on the one before it. Edit writes the values back into the
' NumberGroup from the editor dialog and recomputes the solution.
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedAdditionExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Uses only the first two numbers. The answer takes the first number's currency flag and as
    ''' many decimal places as the sum actually has.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim n1 As Number = Me.NumberGroup.Numbers.Item(0)
        Dim n2 As Number = Me.NumberGroup.Numbers.Item(1)
        Me.NumberGroup.Solution.DecimalValue = n1.DecimalValue + n2.DecimalValue
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        Me.NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(Me.NumberGroup.Solution.DecimalValue)
        ' Decimal padding is switched on only for vertical layout.
        If Me.NumberGroup.VerticalOrientation = True Then
            Me.NumberGroup.Solution.DecimalPadding = True
        Else
            Me.NumberGroup.Solution.DecimalPadding = False
        End If
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Clearing first lets the structure be rebuilt when the orientation changes without leaving
    ''' labels from the old layout.
    ''' </summary>
    Public Overrides Sub CreateStructure(orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Me.CreateNewStructureVertical()
        Else
            Me.CreateNewStructureHorizontal()
        End If
    End Sub

    Private Sub CreateNewStructureVertical()
        Dim XL As Components.XLabel
        Dim X As Integer = 0
        ' number - these are the number values
        For X = 0 To Me.NumberGroup.Numbers.Count - 1
            XL = New Components.XLabel
            XL.Alignment = StringAlignment.Far
            Me.Labels.Add(XL, "number")
        Next
        ' answer - the unknown value
        XL = New Components.XLabel
        XL.Alignment = StringAlignment.Far
        Me.Labels.Add(XL, "answer")
        ' operand
        XL = New Components.XLabel
        Me.Labels.Add(XL, "operand")
        ' lines
        Dim XLine As Components.XLine
        ' divider
        XLine = New Components.XLine
        Me.Lines.Add(XLine, "divider")
        ' answer line
        XLine = New Components.XLine
        Me.Lines.Add(XLine, "answerLine")
    End Sub

    Private Sub CreateNewStructureHorizontal()
        Dim XL As Components.XLabel
        Dim X As Integer = 0
        ' number
        ' equals
        For X = 0 To Me.NumberGroup.Numbers.Count - 1
            XL = New Components.XLabel
            XL.Alignment = StringAlignment.Far
            Me.Labels.Add(XL, "number")
            If X = Me.NumberGroup.Numbers.Count - 1 Then
                XL = New Components.XLabel
                XL.Alignment = StringAlignment.Far
                Me.Labels.Add(XL, "equals")
            Else
                XL = New Components.XLabel
                XL.Alignment = StringAlignment.Far
                Me.Labels.Add(XL, "operand")
            End If
        Next
        ' answer - the unknown value
        XL = New Components.XLabel
        XL.Alignment = StringAlignment.Far
        Me.Labels.Add(XL, "answer")
        ' lines
        Dim XLine As Components.XLine
        ' answer line
        XLine = New Components.XLine
        Me.Lines.Add(XLine, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        Dim i As Integer
        ' The counter i pairs the nth "number" label with Numbers(n), which works because the
        ' labels were added in number order.
        For Each xl As Components.XLabel In Me.Labels
            Select Case xl.Key
                Case "number"
                    xl.Text = Me.NumberGroup.Numbers(i).FormattedValue
                    i += 1
                    xl.Font = font
                    xl.CalculateDimensions()
                    xl.Color = color
                Case "operand"
                    xl.Text = My.Resources.SymbolAddition
                    xl.Font = font
                    xl.Color = color
                    xl.CalculateDimensions()
                Case "equals"
                    xl.Text = My.Resources.SymbolEquivalent
                    xl.Font = font
                    xl.Color = color
                    xl.CalculateDimensions()
                ' Only the answer uses keyColor, so ApplyKeyColorChange can recolor it alone
                ' without any resizing.
                Case "answer"
                    xl.Text = Me.NumberGroup.Solution.FormattedValue
                    xl.Font = font
                    xl.Color = keyColor
                    xl.CalculateDimensions()
            End Select
        Next

        For Each xLine As Components.XLine In Me.Lines
            xLine.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Me.Labels.Item("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Me.CalculateInnerWidthVertical()
            Me.CalculateInnerHeightVertical()
        Else
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        Dim X As Integer = 0
        Dim xl As Components.XLabel
        Dim highestValueWidth As Integer = 0
        ' The first number sets the width; each later number is shifted left by
        ' CurrencyAlignmentFactor, so it needs that much more room. For example, with a first
        ' width of 40, a second of 45 and a factor of 5, 45 > 35, giving 50.
        For Each xl In Me.Labels
            If xl.Key = "number" Then
                If X = 0 Then
                    highestValueWidth = xl.Width
                Else
                    If xl.Width > highestValueWidth - CurrencyAlignmentFactor Then
                        highestValueWidth = xl.Width + CurrencyAlignmentFactor
                    End If
                End If
                X += 1
            End If
        Next
        ' The operand sits to the left of the widest number, so its width is added on top.
        highestValueWidth = highestValueWidth + Me.Labels.Item("operand").Width
        Me.InnerWidth = highestValueWidth
        Me.OuterWidth = highestValueWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim X As Integer = 0
        Dim widthTotal As Integer = 0
        ' Sums every label plus a 2-pixel gap after each, matching the spacing used in
        ' SetLocationLeftHorizontal.
        For X = 0 To Me.Labels.Count - 1
            widthTotal += Me.Labels.Item(X).Width
            widthTotal += 2
        Next
        Me.InnerWidth = widthTotal
        Me.OuterWidth = widthTotal + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim X As Integer = 0
        Dim heightTotal As Integer = 0
        For X = 0 To Me.Labels.Count - 1
            If Me.Labels.Item(X).Key = "number" Then
                heightTotal += Me.Labels.Item(X).Height
            End If
        Next
        ' The 2 matches the gap SetLocationTopVertical leaves above the answer, and the answer
        ' line's Width is added below it.
        heightTotal += Me.Labels.Item("answer").Height + 2
        heightTotal += Me.Lines.Item("answerLine").Width
        Me.InnerHeight = heightTotal
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim heightTotal As Integer = 0
        ' All labels share one top, so the answer's height stands for the whole row.
        heightTotal = Me.Labels.Item("answer").Height
        Me.InnerHeight = heightTotal
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        ' The base class positions its own elements first; the orientation-specific code then
        ' places the labels and lines.
        MyBase.SetLocationLeft(left, columnWidth)
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Me.SetLocationLeftVertical(left)
        Else
            Me.SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(left As Integer)
        Dim eanWidth As Integer = Me.ExerciseNumberingAreaWidth
        Me.Labels.Item("operand").Left = left + eanWidth
        ' The answer and the numbers are right-aligned to the inner area's right edge, after the
        ' numbering area.
        Me.Labels.Item("answer").Left = left + eanWidth + Me.InnerWidth - Me.Labels.Item("answer").Width
        Dim i As Integer
        For Each xl As Components.XLabel In Me.Labels
            If xl.Key = "number" Then
                If i = 0 Then
                    xl.Left = left + eanWidth + Me.InnerWidth - xl.Width
                Else
                    ' Numbers after the first are set back by the same factor that
                    ' CalculateInnerWidthVertical reserved.
                    xl.Left = left + eanWidth + Me.InnerWidth - xl.Width - CurrencyAlignmentFactor
                End If
                i += 1
            End If
        Next
        ' The divider and the answer line both span the full inner width.
        Me.Lines.Item("divider").X1 = left + eanWidth
        Me.Lines.Item("divider").X2 = left + eanWidth + Me.InnerWidth
        Me.Lines.Item("answerLine").X1 = left + eanWidth
        Me.Lines.Item("answerLine").X2 = left + eanWidth + Me.InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(left As Integer, columnWidth As Integer)
        Dim nextLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        For Each xl As Components.XLabel In Me.Labels
            xl.Left = nextLeft
            nextLeft = nextLeft + xl.Width + 2
        Next
        Me.Lines.Item("answerLine").X1 = Me.Labels.Item("answer").Left
        ' The answer line runs from the answer's left edge out to the column's right edge, not
        ' just under the answer text.
        Me.Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            Me.SetLocationTopVertical(top)
        Else
            Me.SetLocationTopHorizontal(top)
        End If
    End Sub

    Private Sub SetLocationTopVertical(top As Integer)
        Dim nextTop As Integer = top
        Dim answerTop As Integer = 0
        ' Numbers stack downward. answerTop keeps the last number's top, so the operand, which
        ' comes after all numbers, lines up with the last one.
        For Each xl As Components.XLabel In Me.Labels
            Select Case xl.Key
                Case "number"
                    xl.Top = nextTop
                    answerTop = nextTop
                    nextTop = nextTop + xl.Height
                Case "operand"
                    xl.Top = answerTop
                Case "answer"
                    ' The answer sits 2 pixels below the last number, leaving room for the divider
                    ' 1 pixel above it.
                    xl.Top = nextTop + 2
            End Select
        Next
        Me.Lines.Item("divider").Y1 = Me.Labels.Item("answer").Top - 1
        Me.Lines.Item("divider").Y2 = Me.Labels.Item("answer").Top - 1
        Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
        Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal(top As Integer)
        For Each xl As Components.XLabel In Me.Labels
            xl.Top = top
        Next
        Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
        Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' Fills one box per number, shows the dialog modally and, only on OK, writes each box back and
    ''' recalculates the solution; it returns whether the values were applied. Using disposes the
    ''' dialog on every path.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor = New AdvancedAdditionEditor()

        editor.GroupBox1.Text = ExerciseNumber.Text

        Dim tempNumber As Number
        Dim textboxCounter As Integer
        Dim valueTemp As Decimal
        For Each tempNumber In NumberGroup.Numbers
            editor.TextBoxArray(textboxCounter).Text = tempNumber.DecimalValue
            editor.TextBoxArray(textboxCounter).Enabled = True
            textboxCounter += 1
        Next
        Dim result As System.Windows.Forms.DialogResult = editor.ShowDialog()
        If result = DialogResult.OK Then
            textboxCounter = 0
            For Each tempNumber In Me.NumberGroup.Numbers
                ' A blank box stores zero.
                If Not editor.TextBoxArray(textboxCounter).Text = String.Empty Then
                    valueTemp = CDec(editor.TextBoxArray(textboxCounter).Text)
                    ' Currency values are first rounded to cents, with midpoints going away from
                    ' zero.
                    If tempNumber.Currency Then valueTemp = Math.Round(valueTemp, 2, MidpointRounding.AwayFromZero)
                    tempNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(valueTemp)
                    ' Scales currency values to two decimal places before the decimals are
                    ' removed. For example, 3.5 has one place and becomes 35, and 7 has none and
                    ' becomes 700, so both are stored with DecimalPlaces set to 2.
                    If tempNumber.Currency = True Then
                        If tempNumber.DecimalPlaces = 1 Then
                            valueTemp = valueTemp * 10
                        End If
                        If tempNumber.DecimalPlaces = 0 Then
                            valueTemp = valueTemp * 100
                        End If
                        tempNumber.DecimalPlaces = 2
                    End If
                    tempNumber.GeneratedValue = Utilities.RemoveDecimals(valueTemp)
                Else
                    tempNumber.GeneratedValue = 0
                End If
                ' ModifiedValue is reset from the new GeneratedValue so that both agree before
                ' formatting.
                tempNumber.ModifiedValue = CDec(tempNumber.GeneratedValue)
                tempNumber.SetDecimalFormatting()
                textboxCounter += 1
            Next
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' A shallow member copy is handed to the base Clone, and the object it returns is the
        ' result.
        Dim op As AdvancedAdditionExercise = MyBase.MemberwiseClone
        op = CType(MyBase.Clone(op), AdvancedAdditionExercise)
        Return op
    End Function
End Class
