''' <summary>
''' Builds and lays out a division exercise that divides Numbers(0) by Numbers(1), with the rounded
''' quotient as the solution. The exercise is drawn vertically (the layout depends on
''' AppSettings.VerticalDivisionFormat) or horizontally as one row. The methods depend on each other
''' in a fixed order: CreateStructure makes the keyed labels and lines, RefreshStructureFormat sets
''' their text and measures them, CalculateDimensions sizes the exercise from those measurements,
''' and SetLocationLeft and SetLocationTop place each part using InnerWidth and the label sizes.
''' Edit rewrites the numbers from a dialog and calls CalculateSolution again.
''' </summary>
Public Class AdvancedDivisionDivisorsExercise
    Inherits AdvancedOperationsExercise
    ''' <summary>
    ''' The integer value of this enum plus one is the number of decimal places in the solution, so
    ''' a member whose value is 1 gives two places.
    ''' </summary>
    Public Property RoundAnswer() As Enumerations.DecimalRoundingEnumeration = Enumerations.DecimalRoundingEnumeration.RoundTo2

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Dim dividend As MyMath.Number = Me.NumberGroup.Numbers.Item(0)
        Dim divisor As MyMath.Number = Me.NumberGroup.Numbers.Item(1)
        Dim decimalPlaces As Integer = CType(Me.RoundAnswer, Integer) + 1
        ' Decimal division by zero raises an exception, so a zero divisor gives a solution of 0
        ' instead.
        If divisor.DecimalValue = 0 Then
            Me.NumberGroup.Solution.DecimalValue = 0
        Else
            Me.NumberGroup.Solution.DecimalValue = dividend.DecimalValue / divisor.DecimalValue
            ' Midpoints round away from zero: 10 / 3 with 2 places gives 3.33, and 0.125 with 2
            ' places gives 0.13.
            Me.NumberGroup.Solution.DecimalValue = Math.Round(Me.NumberGroup.Solution.DecimalValue, decimalPlaces, MidpointRounding.AwayFromZero)
        End If
        Me.NumberGroup.Solution.DecimalPlaces = decimalPlaces
        ' The solution is a currency value only when the dividend is one; the divisor's flag is
        ' ignored.
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        Me.NumberGroup.Solution.DecimalPadding = False
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Both collections are cleared first, so calling this again, for example after the orientation
    ''' changes, rebuilds the parts rather than adding duplicates. Later methods look the parts up
    ''' by the keys used here.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The vertical layout has no operand or equals labels; RefreshStructureFormat fills those only
    ''' when the orientation is horizontal.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim lbl As Components.XLabel
        Dim xln As Components.XLine
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "divisor", "number")
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "dividend", "number")
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "answer")
        xln = New Components.XLine
        xln.Style = "division"
        Me.Lines.Add(xln, "divider")
    End Sub

    ''' <summary>
    ''' The labels are added in left-to-right reading order. CalculateInnerWidthHorizontal walks
    ''' them by index, so every label in the collection counts toward the width.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim lbl As Components.XLabel
        Dim xln As Components.XLine
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "dividend", "number")
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "operand")
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "divisor", "number")
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "equals")
        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "answer")
        xln = New Components.XLine
        Me.Lines.Add(xln, "answerLine")
    End Sub

    ''' <summary>
    ''' Each label gets its text, font and color and is then measured, so the label widths are
    ''' current before CalculateDimensions reads them. The answer uses keyColor, which keeps the
    ''' solution visually separate from the question.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim lbl As Components.XLabel
        Dim xln As Components.XLine
        lbl = Me.Labels.Item("divisor")
        lbl.Text = Me.NumberGroup.Numbers.Item(1).FormattedValue
        lbl.Font = font
        lbl.Color = color
        lbl.CalculateDimensions()
        lbl = Me.Labels.Item("dividend")
        lbl.Text = Me.NumberGroup.Numbers.Item(0).FormattedValue
        lbl.Font = font
        lbl.Color = color
        lbl.CalculateDimensions()
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            lbl = Me.Labels.Item("operand")
            lbl.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            lbl.Font = font
            lbl.Color = color
            lbl.CalculateDimensions()
            lbl = Me.Labels.Item("equals")
            lbl.Text = My.Resources.SymbolEquivalent
            lbl.Font = font
            lbl.Color = color
            lbl.CalculateDimensions()
        End If
        lbl = Me.Labels.Item("answer")
        lbl.Text = Me.NumberGroup.Solution.FormattedValue
        lbl.Font = font
        lbl.Color = keyColor
        lbl.CalculateDimensions()
        For Each xln In Me.Lines
            xln.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Only the answer's color changes; no text changes and nothing is measured again, so the
    ''' layout stays as it was.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.Labels.Item("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' This reads label widths and heights, so RefreshStructureFormat must run first.
    ''' SetLocationLeft depends on the InnerWidth set here.
    ''' </summary>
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
    ''' Standard width is the wider of dividend and answer, plus the divisor and a 4-pixel gap. For
    ''' dividend 40, answer 30 and divisor 20, the result is 64.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim iW As Integer = 0
        If Me.Labels.Item("dividend").Width >= Me.Labels.Item("answer").Width Then
            iW = Me.Labels.Item("dividend").Width
        Else
            iW = Me.Labels.Item("answer").Width
        End If
        iW += Me.Labels.Item("divisor").Width + 4
        ' In the alternate format the divisor and answer share a column to the right of the
        ' dividend, so with the same numbers the width is 40 + 2 + 30 = 72.
        If FormWorkspace.AppSettings.VerticalDivisionFormat <> 0 Then iW = Me.Labels.Item("dividend").Width + 2 + Math.Max(Me.Labels.Item("divisor").Width, Me.Labels.Item("answer").Width)
        Me.InnerWidth = iW
        Me.OuterWidth = iW + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Every label adds its width plus 2 pixels, including the last one. For widths 30, 10, 20, 10
    ''' and 25 the total is 95 + 10 = 105.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim iW As Integer = 0
        For i = 0 To Me.Labels.Count - 1
            iW += Me.Labels.Item(i).Width
            iW += 2
        Next
        Me.InnerWidth = iW
        Me.OuterWidth = iW + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Two rows are stacked, and both vertical formats use this height. The horizontal height below
    ''' is a single row, the answer's height.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim iH As Integer = 0
        iH = Me.Labels.Item("answer").Height + Me.Labels.Item("dividend").Height + 2
        Me.InnerHeight = iH
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim iH As Integer = 0
        iH = Me.Labels.Item("answer").Height
        Me.InnerHeight = iH
    End Sub

    ''' <summary>
    ''' The layout depends on InnerWidth, so CalculateDimensions must have run before this is
    ''' called.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' The wider of dividend and answer is right-aligned to the inner area, and the narrower one
    ''' shares its left edge. With left 0, numbering width 20, InnerWidth 64, dividend 40 and
    ''' divisor 20, the dividend is placed at 44 and the divisor at 44 - 20 - 4 = 20, which is
    ''' exactly the end of the numbering area. The divider runs from 2 pixels left of the dividend
    ''' to the dividend's right edge.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim lbl As Components.XLabel
        If Me.Labels.Item("dividend").Width >= Me.Labels.Item("answer").Width Then
            lbl = Me.Labels.Item("dividend")
            lbl.Left = left + Me.ExerciseNumberingAreaWidth + InnerWidth - lbl.Width
            lbl = Me.Labels.Item("answer")
            lbl.Left = Me.Labels.Item("dividend").Left
        Else
            lbl = Me.Labels.Item("answer")
            lbl.Left = left + Me.ExerciseNumberingAreaWidth + InnerWidth - lbl.Width
            lbl = Me.Labels.Item("dividend")
            lbl.Left = Me.Labels.Item("answer").Left
        End If
        lbl = Me.Labels.Item("divisor")
        lbl.Left = Me.Labels.Item("dividend").Left - lbl.Width - 4
        Me.Lines.Item("divider").X1 = Me.Labels.Item("dividend").Left - 2
        Me.Lines.Item("divider").X2 = Me.Labels.Item("dividend").Left + Me.Labels.Item("dividend").Width
    End Sub

    ''' <summary>
    ''' The dividend starts at the inner area's left edge, and the divisor and the answer below it
    ''' start 2 pixels further right. The divider spans the wider of those two labels.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        Dim iW As Integer
        Me.Labels.Item("dividend").Left = left + Me.ExerciseNumberingAreaWidth
        Me.Labels.Item("divisor").Left = Me.Labels.Item("dividend").Left + Me.Labels.Item("dividend").Width + 2
        Me.Labels.Item("answer").Left = Me.Labels.Item("divisor").Left
        If Me.Labels.Item("answer").Width > Me.Labels.Item("divisor").Width Then
            iW = Me.Labels.Item("answer").Width
        Else
            iW = Me.Labels.Item("divisor").Width
        End If
        Me.Lines.Item("divider").X1 = Me.Labels.Item("divisor").Left
        Me.Lines.Item("divider").X2 = Me.Labels.Item("divisor").Left + iW
    End Sub

    ''' <summary>
    ''' Labels are placed left to right with a 2-pixel gap, matching the width sum in
    ''' CalculateInnerWidthHorizontal. The answer line runs from the answer to the column's right
    ''' edge, left + columnWidth.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim l As Integer = left + Me.ExerciseNumberingAreaWidth
        Dim lbl As Components.XLabel
        lbl = Me.Labels.Item("dividend")
        lbl.Left = l
        l += lbl.Width + 2
        lbl = Me.Labels.Item("operand")
        lbl.Left = l
        l += lbl.Width + 2
        lbl = Me.Labels.Item("divisor")
        lbl.Left = l
        l += lbl.Width + 2
        lbl = Me.Labels.Item("equals")
        lbl.Left = l
        l += lbl.Width + 2
        lbl = Me.Labels.Item("answer")
        lbl.Left = l
        l += lbl.Width + 2
        Me.Lines.Item("answerLine").X1 = Me.Labels.Item("answer").Left
        Me.Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' The answer sits on the top row, and the divisor and dividend sit one answer-height lower.
    ''' The divider is 1 pixel above the dividend, and its arms scale with the dividend's height: a
    ''' height of 20 gives an ArmHeight of 16 and an ArmDepth of 2.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim t As Integer = top
        Dim lbl As Components.XLabel
        lbl = Me.Labels.Item("answer")
        lbl.Top = Me.Top
        t += lbl.Height
        lbl = Me.Labels.Item("divisor")
        lbl.Top = t
        lbl = Me.Labels.Item("dividend")
        lbl.Top = t
        Me.Lines.Item("divider").Y1 = Me.Labels.Item("dividend").Top - 1
        Me.Lines.Item("divider").Y2 = Me.Labels.Item("dividend").Top - 1
        Me.Lines.Item("divider").ArmHeight = CInt(Me.Labels.Item("dividend").Height * 0.8)
        Me.Lines.Item("divider").ArmDepth = CInt(Me.Labels.Item("dividend").Height * 0.1)
    End Sub

    ''' <summary>
    ''' Dividend and divisor share the top row and the answer sits under the divisor. The line is
    ''' drawn 1 pixel above the answer, so it separates the divisor from the answer.
    ''' </summary>
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        Me.Labels.Item("dividend").Top = top
        Me.Labels.Item("divisor").Top = top
        Me.Labels.Item("answer").Top = top + Me.Labels.Item("divisor").Height
        Me.Lines.Item("divider").Y1 = Me.Labels.Item("answer").Top - 1
        Me.Lines.Item("divider").Y2 = Me.Labels.Item("answer").Top - 1
        Me.Lines.Item("divider").ArmHeight = CInt(Me.Labels.Item("divisor").Height * 0.8)
    End Sub

    ''' <summary>
    ''' All labels share one row. The answer line is placed at the answer's bottom edge.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Me.Top = top
        For Each lbl As Components.XLabel In Me.Labels
            lbl.Top = top
        Next
        Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
        Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' The dialog's boxes are filled in the same order as Numbers, using i, which starts at 0. On
    ''' OK each box is read back to the number at the same index, and an empty box becomes 0.
    ''' GeneratedValue and ModifiedValue are both reset to the typed value, and the solution is
    ''' recalculated. Returning False leaves the numbers unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim n As MyMath.Number
        Dim i As Integer
        Dim x As Decimal
        Dim f As New AdvancedDivisionEditor
        f.GroupBox1.Text = Me.ExerciseNumber.Text
        For Each n In Me.NumberGroup.Numbers
            f.TextBoxArray(i).Text = CStr(n.DecimalValue)
            f.TextBoxArray(i).Enabled = True
            i = i + 1
        Next
        Dim dr As DialogResult = f.ShowDialog
        If dr = Windows.Forms.DialogResult.OK Then
            i = 0
            For Each n In Me.NumberGroup.Numbers
                If f.TextBoxArray(i).Text <> String.Empty Then
                    x = CType(f.TextBoxArray(i).Text, Decimal)
                    ' A currency amount is rounded to cents (3.456 becomes 3.46). One or zero
                    ' decimal places is scaled by 10 or 100 before DecimalPlaces is forced to 2.
                    If n.Currency Then x = Math.Round(x, 2, MidpointRounding.AwayFromZero)
                    n.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(x)
                    If n.Currency Then
                        If n.DecimalPlaces = 1 Then x = x * 10
                        If n.DecimalPlaces = 0 Then x = x * 100
                        n.DecimalPlaces = 2 'arbitrary
                    End If
                    n.GeneratedValue = MyMath.Utilities.RemoveDecimals(x)
                Else
                    n.GeneratedValue = 0
                End If
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()
                i = i + 1
            Next
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The shallow copy from MemberwiseClone is passed to the base Clone overload, and its result
    ''' is returned as this type.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim obj As AdvancedDivisionDivisorsExercise = DirectCast(MyBase.MemberwiseClone, AdvancedDivisionDivisorsExercise)
        obj = CType(MyBase.Clone(obj), AdvancedDivisionDivisorsExercise)
        Return obj
    End Function
End Class
