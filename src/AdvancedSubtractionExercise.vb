''' <summary>
''' Models a subtraction of two numbers from NumberGroup, laid out either stacked in a column or
''' inline. CalculateSolution fills NumberGroup.Solution; CreateStructure builds labels and lines
''' keyed by role; RefreshStructureFormat sets their text, font and color and measures each label;
''' CalculateDimensions turns those label sizes into InnerWidth and InnerHeight; SetLocationLeft and
''' SetLocationTop then place every component from those sizes, so the steps rely on running in that
''' order. Edit round-trips the numbers through AdvancedSubtractionEditor and recalculates the
''' solution.
''' </summary>
Public Class AdvancedSubtractionExercise
    Inherits AdvancedOperationsExercise

#Region " Initialization "

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

#Region " Calculation "

    ''' <summary>
    ''' Only Numbers(0) minus Numbers(1) is computed, e.g. 12.5 and 3.25 give 9.25; the currency
    ''' flag comes from the first number and the decimal-place count from the result itself.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim number1 As MyMath.Number = NumberGroup.Numbers(0)
        Dim number2 As MyMath.Number = NumberGroup.Numbers(1)
        NumberGroup.Solution.DecimalValue = Decimal.Subtract(number1.DecimalValue, number2.DecimalValue)
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Padding follows NumberGroup.VerticalOrientation and is set before SetFormatting so the
        ' formatted value reflects it.
        If NumberGroup.VerticalOrientation Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()
    End Sub

#End Region

#Region " Structure Creation "

    ''' <summary>
    ''' Orientation is stored first because every later layout step branches on it, and both
    ''' collections are emptied so a repeated call does not pile the old layout's components onto
    ''' the new one.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        'set orientation
        Me.Orientation = orientation
        'clear components
        Me.Labels.Clear()
        Me.Lines.Clear()
        'create new structure
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the number labels come first, then answer, then operand, because
    ''' SetLocationTopVertical walks the labels in this order, stacking numbers before placing the
    ''' answer and operand relative to them.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        Dim n As Integer
        Dim label As Components.XLabel
        Dim line As Components.XLine

        For n = 0 To NumberGroup.Numbers.Count - 1
            label = New Components.XLabel()
            label.Alignment = StringAlignment.Far
            Me.Labels.Add(label, "number")
        Next n
        label = New Components.XLabel()
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        label = New Components.XLabel()
        Me.Labels.Add(label, "operand")

        line = New Components.XLine()
        Me.Lines.Add(line, "divider")

        line = New Components.XLine()
        Me.Lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' Labels go in reading order, for two numbers number, operand, number, equals, answer, since
    ''' the horizontal width and left-position steps walk them left to right; the last number is
    ''' followed by the equals sign instead of an operand.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        Dim n As Integer
        Dim label As Components.XLabel
        Dim line As Components.XLine

        For n = 0 To NumberGroup.Numbers.Count - 1
            label = New Components.XLabel()
            label.Alignment = StringAlignment.Far
            Me.Labels.Add(label, "number")
            If n = NumberGroup.Numbers.Count - 1 Then
                label = New Components.XLabel()
                label.Alignment = StringAlignment.Far
                Me.Labels.Add(label, "equals")
            Else
                label = New Components.XLabel()
                label.Alignment = StringAlignment.Far
                Me.Labels.Add(label, "operand")
            End If
        Next n

        label = New Components.XLabel()
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        line = New Components.XLine()
        Me.Lines.Add(line, "answerLine")

    End Sub

#End Region

#Region " Format Refresh "

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        Dim number As Integer
        Dim label As Components.XLabel
        Dim line As Components.XLine

        ' Each label gets its text and font before its CalculateDimensions call, whose sizes the
        ' later width and height steps read; only the answer uses keyColor, which
        ' ApplyKeyColorChange can change without a full refresh.
        For Each label In Me.Labels
            Select Case label.Key
                Case "number"
                    ' number pairs the n-th number label with NumberGroup.Numbers(n) in collection
                    ' order.
                    label.Text = NumberGroup.Numbers(number).FormattedValue
                    number += 1
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "operand"
                    label.Text = My.Resources.SymbolSubtraction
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
        Next label

        For Each line In Me.Lines
            line.Color = color
        Next line

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.Labels("answer").Color = keyColor
    End Sub

#End Region

#Region " Dimension Calculation "

    Public Overrides Sub CalculateDimensions()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Numbers after the first sit CurrencyAlignmentFactor further left, so they need their width
    ''' plus that factor; e.g. first width 40, factor 5, second 42: 42 &gt; 35 gives 47, then the
    ''' operand width is added.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        Dim number As Integer
        Dim maxNumberWidth As Integer = 0
        Dim label As Components.XLabel

        For Each label In Me.Labels
            If label.Key = "number" Then
                If number = 0 Then
                    maxNumberWidth = label.Width
                Else
                    If label.Width > (maxNumberWidth - CurrencyAlignmentFactor) Then
                        maxNumberWidth = label.Width + CurrencyAlignmentFactor
                    End If
                End If
                number += 1
            End If
        Next label

        maxNumberWidth += Me.Labels("operand").Width

        Me.InnerWidth = maxNumberWidth
        Me.OuterWidth = maxNumberWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim number As Integer
        Dim maxNumberWidth As Integer = 0

        ' Each label adds its width plus a 2-pixel gap, the same step SetLocationLeftHorizontal
        ' advances by; widths 20, 8, 20, 8, 30 give 86 + 10 = 96.
        For number = 0 To Me.Labels.Count - 1
            maxNumberWidth += Me.Labels(number).Width
            maxNumberWidth += 2
        Next number

        Me.InnerWidth = maxNumberWidth
        Me.OuterWidth = maxNumberWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightVertical()

        Dim number As Integer
        Dim maxNumberHeight As Integer = 0

        For number = 0 To Me.Labels.Count - 1
            If Me.Labels(number).Key = "number" Then
                maxNumberHeight += Me.Labels(number).Height
            End If
        Next

        ' The 2 matches the gap SetLocationTopVertical leaves above the answer, and the answer
        ' line's Width is added for the room it takes below the answer.
        maxNumberHeight += Me.Labels("answer").Height + 2
        maxNumberHeight += Me.Lines("answerLine").Width

        Me.InnerHeight = maxNumberHeight

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        Dim maxNumberHeight As Integer = 0

        ' Inline layout is one row, so only the answer label's height counts.
        maxNumberHeight = Me.Labels("answer").Height

        Me.InnerHeight = maxNumberHeight

    End Sub

#End Region

#Region " Set Component Locations "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Everything is right-aligned to left + ExerciseNumberingAreaWidth + InnerWidth except the
    ''' operand, which sits at the inner area's left edge; both lines span the full inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Dim number As Integer
        Dim label As Components.XLabel

        'set location of operand
        Me.Labels("operand").Left = left + Me.ExerciseNumberingAreaWidth

        'set location of answer
        Me.Labels("answer").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels("answer").Width

        'set location of numbers
        For Each label In Me.Labels
            If label.Key = "number" Then
                If number = 0 Then
                    label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width
                Else
                    ' Later numbers are pulled left by the same CurrencyAlignmentFactor that
                    ' CalculateInnerWidthVertical reserved.
                    label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width - CurrencyAlignmentFactor
                End If
                number += 1
            End If
        Next

        'set location of divider
        Me.Lines("divider").X1 = left + Me.ExerciseNumberingAreaWidth
        Me.Lines("divider").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

        'set location of answer line
        Me.Lines("answerLine").X1 = left + Me.ExerciseNumberingAreaWidth
        Me.Lines("answerLine").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim label As Components.XLabel
        Dim componentLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        'set locations of components
        For Each label In Me.Labels
            label.Left = componentLeft
            componentLeft += label.Width + 2
        Next label

        'set right alignment for operation/answer
        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        ' The answer line starts at the answer's left, already set by the loop above, and runs to
        ' the column's right edge rather than ending with the answer.
        Me.Lines("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If
    End Sub

    Private Sub SetLocationTopVertical()

        Dim label As Components.XLabel
        Dim componentTop As Integer = Me.Top
        Dim number1Top As Integer = 0

        For Each label In Me.Labels
            Select Case label.Key
                Case "number"
                    label.Top = componentTop
                    ' All number labels precede the operand in collection order, so number1Top
                    ' ends at the last number's top and the operand lines up with that row.
                    number1Top = componentTop
                    componentTop += label.Height
                Case "operand"
                    label.Top = number1Top
                Case "answer"
                    ' The answer sits 2 pixels below the stacked numbers; the divider goes 1 pixel
                    ' above it and the answer line along its bottom edge.
                    label.Top = componentTop + 2
            End Select
        Next label

        'set line location
        Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
        Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height

    End Sub

    Private Sub SetLocationTopHorizontal()

        Dim label As Components.XLabel

        For Each label In Me.Labels
            label.Top = Me.Top
        Next label

        'set line location
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height

    End Sub

#End Region

#Region " Editing "

    Public Overrides Function Edit() As Boolean

        Using editor As New AdvancedSubtractionEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        Dim number As MyMath.Number
        Dim n As Integer
        For Each number In Me.NumberGroup.Numbers
            ' Each number fills the box at the same index.
            editor.TextBoxArray(n).Text = number.DecimalValue
            editor.TextBoxArray(n).Enabled = True
            n += 1
        Next number

        ' The editor's FormClosing check prevents an OK result while any box fails
        ' Decimal.TryParse.
        Dim dialogResult As DialogResult = editor.ShowDialog()
        If dialogResult = Windows.Forms.DialogResult.OK Then
            n = 0
            For Each number In Me.NumberGroup.Numbers
                Dim decimalValue As Decimal
                ' Non-empty text is converted to Decimal; currency amounts are first rounded to
                ' two places away from zero, so 2.345 becomes 2.35.
                If editor.TextBoxArray(n).Text <> String.Empty Then
                    decimalValue = editor.TextBoxArray(n).Text
                    If number.Currency Then decimalValue = Math.Round(decimalValue, 2, MidpointRounding.AwayFromZero)
                    number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(decimalValue)
                    ' With a decimal-place count of 1 the value is scaled by 10 (3.5 becomes 35),
                    ' with 0 by 100 (3 becomes 300), and DecimalPlaces is then forced to 2.
                    If number.Currency = True Then
                        If number.DecimalPlaces = 1 Then decimalValue = decimalValue * 10
                        If number.DecimalPlaces = 0 Then decimalValue = decimalValue * 100
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(decimalValue)
                Else
                    number.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new generated value before formatting is
                ' refreshed.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                n += 1
            Next number
            ' The solution is recomputed only on OK; Cancel leaves the numbers and solution
            ' untouched.
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using

    End Function

#End Region

#Region " Cloning "

    Public Overrides Function Clone() As Object

        ' MemberwiseClone gives a shallow copy, which the base class Clone overload receives and
        ' whose result is returned.
        Dim exercise As AdvancedSubtractionExercise = Me.MemberwiseClone
        exercise = MyBase.Clone(exercise)

        Return exercise

    End Function

#End Region

End Class
