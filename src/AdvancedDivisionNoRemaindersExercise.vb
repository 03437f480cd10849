' Models a whole-number division exercise whose dividend is rewritten so that the quotient leaves
' no remainder. The exercise is drawn either vertically with a division bracket or horizontally as
' a one-line equation. CreateStructure builds keyed labels and one line for the chosen
' orientation, and RefreshStructureFormat fills in their text and colours. CalculateDimensions
' sizes the exercise from label widths, then SetLocationLeft and SetLocationTop place everything,
' with the vertical layout switching on VerticalDivisionFormat. Edit reads new numbers from a
' dialog and recalculates the solution.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components

Public Class AdvancedDivisionNoRemaindersExercise
    Inherits AdvancedOperationsExercise
    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub
#Region "solution"
    ''' <summary>
    ''' Numbers(0) is the dividend and Numbers(1) is the divisor; a zero divisor yields a solution
    ''' of 0 instead of throwing.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim num1 As Number = NumberGroup.Numbers(0)
        Dim num2 As Number = NumberGroup.Numbers(1)
        If num2.DecimalValue = 0 Then
            NumberGroup.Solution.DecimalValue = 0
        Else
            ' Truncation goes toward zero: 17 / 5 = 3.4 gives 3, and -17 / 5 gives -3. The next
            ' line then sets the dividend to 3 * 5 = 15, so the exercise reads 15 / 5 = 3.
            NumberGroup.Solution.DecimalValue = Decimal.Truncate(num1.DecimalValue / num2.DecimalValue)
        End If

        'after the solution is calcuated, reset numbers final value and formatting to eliminate any remainders
        NumberGroup.Numbers(0).ModifiedValue = NumberGroup.Solution.DecimalValue * NumberGroup.Numbers(1).DecimalValue
        NumberGroup.Numbers(0).DecimalPadding = True
        NumberGroup.Numbers(0).Currency = False
        NumberGroup.Numbers(0).SetDecimalFormatting()
        NumberGroup.Solution.SetFormatting()
    End Sub
#End Region
#Region "Exercise Structure"
    ''' <summary>
    ''' Clearing first means a rebuild after an orientation change leaves no stale labels; the keys
    ''' added here are the ones later methods look up.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub
    Private Sub CreateNewStructureVertical()

        ' Vertical layout uses three right-aligned labels and one divider line in the division
        ' style.
        Dim mylabel As XLabel
        'labels
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "divisor", "number")
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "dividend", "number")
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "answer")

        'lines
        Dim myLine As XLine
        myLine = New XLine
        myLine.Style = "division"
        Lines.Add(myLine, "divider")
    End Sub
    Private Sub CreateNewStructureHorizontal()
        ' Labels are added in reading order; CalculateInnerWidthHorizontal sums them by index.
        Dim mylabel As XLabel
        'labels
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "dividend", "number")
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "operand")
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "divisor", "number")
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "equals")
        mylabel = New XLabel
        mylabel.Alignment = StringAlignment.Far
        Labels.Add(mylabel, "answer")

        'lines
        Dim myLine As XLine
        myLine = New XLine
        Lines.Add(myLine, "answerLine")
    End Sub
    ''' <summary>
    ''' Needs the keys made by CreateStructure, and must run before CalculateDimensions, which reads
    ''' the label widths refreshed here.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim ctr As Integer

        'refresh labels
        Dim mylabel As XLabel
        mylabel = Labels("divisor")
        mylabel.Text = NumberGroup.Numbers(1).FormattedValue
        ctr += 1
        mylabel.Font = font
        mylabel.Color = color
        mylabel.CalculateDimensions()

        mylabel = Labels("dividend")
        mylabel.Text = NumberGroup.Numbers(0).FormattedValue
        ctr += 1
        mylabel.Font = font
        mylabel.Color = color
        mylabel.CalculateDimensions()

        ' The operand and equals labels exist only in the horizontal structure.
        If Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            mylabel = Labels("operand")
            mylabel.Text = Utilities.GetHorizontalDivisionFormat()
            mylabel.Font = font
            mylabel.Color = color
            mylabel.CalculateDimensions()

            mylabel = Labels("equals")
            mylabel.Text = My.Resources.SymbolEquivalent
            mylabel.Font = font
            mylabel.Color = color
            mylabel.CalculateDimensions()
        End If

        mylabel = Labels("answer")
        mylabel.Text = NumberGroup.Solution.FormattedValue
        mylabel.Font = font
        ' Only the answer takes keyColor; ApplyKeyColorChange later changes just this colour, with
        ' no relayout.
        mylabel.Color = keyColor
        mylabel.CalculateDimensions()

        'resset line font
        Dim myline As XLine
        For Each myline In Lines
            myline.Color = color
        Next

    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub
#End Region
#Region "dimensions"
    ''' <summary>
    ''' SetLocationLeftVertical reads the InnerWidth set here, so this must run before positioning.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub
    Private Sub CalculateInnerWidthVertical()
        Dim w As Integer = 0
        If Labels("dividend").Width >= Labels("answer").Width Then
            w = Labels("dividend").Width
        Else
            w = Labels("answer").Width
        End If
        ' For the standard format, the width is the wider of dividend and answer, plus the divisor
        ' and a 4-pixel gap. With dividend 30, answer 20 and divisor 15, that gives 30 + 15 + 4 =
        ' 49.
        w = w + Labels("divisor").Width + 4
        If FormWorkspace.AppSettings.VerticalDivisionFormat <> 0 Then
            ' A nonzero format uses dividend + 2 + the wider of answer and divisor instead; the
            ' same widths give 30 + 2 + 20 = 52.
            w = Labels("dividend").Width + 2 + Math.Max(Labels("answer").Width, Labels("divisor").Width)
        End If
        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim ctr, TextBoxW As Integer

        ' Each label adds its width plus the 2-pixel gap that SetLocationLeftHorizontal leaves
        ' after it.
        For ctr = 0 To Labels.Count - 1
            TextBoxW += Labels.Item(ctr).Width
            TextBoxW += 2
        Next

        InnerWidth = TextBoxW
        OuterWidth = TextBoxW + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightVertical()
        Dim h As Integer = 0
        ' Two rows plus 2 for the divider; this serves both vertical formats.
        h = Labels("answer").Height + Labels("dividend").Height + 2
        InnerHeight = h
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        Dim h As Integer = 0
        ' All horizontal labels share one row, so the answer's height stands for the whole
        ' exercise.
        h = Labels("answer").Height
        InnerHeight = h
    End Sub
#End Region
#Region "set location"
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        'locations
        Dim mylabel As XLabel
        If Labels("dividend").Width >= Labels("answer").Width Then
            mylabel = Labels("dividend")
            ' The wider of dividend and answer is right-aligned to the inner area's right edge,
            ' and the other shares its left edge.
            mylabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - mylabel.Width
            mylabel = Labels("answer")
            mylabel.Left = Labels("dividend").Left
        Else
            mylabel = Labels("answer")
            mylabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - mylabel.Width
            mylabel = Labels("dividend")
            mylabel.Left = Labels("answer").Left
        End If

        mylabel = Labels("divisor")
        ' This 4-pixel gap matches the 4 counted in CalculateInnerWidthVertical.
        mylabel.Left = Labels("dividend").Left - mylabel.Width - 4

        'lines
        Lines("divider").X1 = Labels("dividend").Left - 2
        ' The divider runs from 2 pixels before the dividend to its right edge.
        Lines("divider").X2 = Labels("dividend").Left + Labels("dividend").Width
    End Sub
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        'locations
        Labels("dividend").Left = left + ExerciseNumberingAreaWidth
        ' In the nonstandard format the dividend is at the left edge and the divisor 2 pixels to
        ' its right, with the answer directly under the divisor.
        Labels("divisor").Left = Labels("dividend").Left + Labels("dividend").Width + 2
        Labels("answer").Left = Labels("divisor").Left

        Dim endX As Integer
        If Labels("answer").Width > Labels("divisor").Width Then
            endX = Labels("answer").Width
        Else
            endX = Labels("divisor").Width
        End If

        'lines
        Lines("divider").X1 = Labels("divisor").Left
        ' The line spans the wider of answer and divisor.
        Lines("divider").X2 = Labels("divisor").Left + endX
    End Sub
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        'locations
        Dim X As Integer = left + ExerciseNumberingAreaWidth
        Dim mylabel As XLabel
        mylabel = Labels("dividend")
        ' Labels go left to right, each followed by a 2-pixel gap, mirroring the width sum.
        mylabel.Left = X
        X = X + mylabel.Width + 2

        mylabel = Labels("operand")
        mylabel.Left = X
        X = X + mylabel.Width + 2

        mylabel = Labels("divisor")
        mylabel.Left = X
        X = X + mylabel.Width + 2

        mylabel = Labels("equals")
        mylabel.Left = X
        X = X + mylabel.Width + 2

        mylabel = Labels("answer")
        mylabel.Left = X
        X = X + mylabel.Width + 2

        'lines
        Lines("answerLine").X1 = Labels("answer").Left
        ' The answer line runs from the answer's left edge to the column's end, not just under the
        ' answer.
        Lines("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        'labels
        Dim mylabel As XLabel
        Dim y As Integer = top

        mylabel = Labels("answer")
        ' The answer row comes first; the divisor and dividend share the next row, one answer
        ' height lower.
        mylabel.Top = Me.Top
        y = y + mylabel.Height

        mylabel = Labels("divisor")
        mylabel.Top = y

        mylabel = Labels("dividend")
        mylabel.Top = y

        'lines
        Lines("divider").Y1 = Labels("dividend").Top - 1
        Lines("divider").Y2 = Labels("dividend").Top - 1
        ' Bracket arm height and depth scale with the dividend's height: a 20-pixel label gives 16
        ' and 2.
        Lines("divider").ArmHeight = CInt(Labels("dividend").Height * 0.8)
        Lines("divider").ArmDepth = CInt(Labels("dividend").Height * 0.1)
    End Sub
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        'labels
        Labels("dividend").Top = top
        Labels("divisor").Top = top
        ' Dividend and divisor share the top row, and the answer sits one divisor height below.
        Labels("answer").Top = top + Labels("divisor").Height

        'lines
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        ' No arm depth is set for this format.
        Lines("divider").ArmHeight = CInt(Labels("divisor").Height * 0.8)
    End Sub
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        'labels
        Me.Top = top
        Dim mylabel As XLabel
        For Each mylabel In Labels
            mylabel.Top = top
        Next

        'lines
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        ' Y1 equals Y2, so the line lies flat along the answer's bottom edge.
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub
#End Region
#Region "disposition"
    Public Overrides Function Edit() As Boolean
        'Change the following line if your class is named differently
        'EX: MyNewEditor 
        Dim editor As New AdvancedDivisionEditor

        'This section sets up each textbox to contain the current value of
        'its corresponding number from the NumberGroup object
        editor.GroupBox1.Text = ExerciseNumber.Text
        Dim ctr As Integer = 0
        Dim tempNum As Number
        For Each tempNum In NumberGroup.Numbers
            ' Values are copied by position, so Numbers(i) fills TextBoxArray(i).
            editor.TextBoxArray(ctr).Text = tempNum.DecimalValue
            editor.TextBoxArray(ctr).Enabled = True
            ctr = ctr + 1
        Next

        'If user clicks OK button on form, set up code to process changes
        If editor.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'This section transfers the values from the form back into
            'the NumberGroup Object such that there is 1 number for each textbox
            Dim num As Integer = 0
            Dim tempdec As Decimal
            For Each tempNum In NumberGroup.Numbers
                ' An empty box stores 0.
                If editor.TextBoxArray(num).Text = String.Empty = False Then
                    tempdec = editor.TextBoxArray(num).Text
                    ' Currency is rounded to 2 places with midpoints away from zero, so 2.345
                    ' becomes 2.35.
                    If tempNum.Currency Then tempdec = Math.Round(tempdec, 2, MidpointRounding.AwayFromZero)
                    tempNum.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(tempdec)
                    If tempNum.Currency = True Then
                        If tempNum.DecimalPlaces = 1 Then
                            ' Currency is then scaled to two decimal digits before RemoveDecimals:
                            ' 3.5 becomes 35 and 4 becomes 400, both marked with 2 decimal places.
                            tempdec *= 10
                        End If
                        If tempNum.DecimalPlaces = 0 Then
                            tempdec *= 100
                        End If
                        tempNum.DecimalPlaces = 2
                    End If
                    tempNum.GeneratedValue = Utilities.RemoveDecimals(tempdec)
                Else
                    tempNum.GeneratedValue = 0
                End If
                tempNum.ModifiedValue = tempNum.GeneratedValue
                tempNum.SetDecimalFormatting()
                num += 1
            Next
            ' Recalculating may overwrite the dividend's modified value with quotient times
            ' divisor.
            CalculateSolution()
            'return true if user clicked ok
            Return True
        Else
            'return fasle if user did not click ok
            Return False
        End If
    End Function
#End Region
#Region "utilitiy"
    Public Overrides Function Clone() As Object
        ' The shallow copy is passed to the Clone overload that takes an object, and its result is
        ' returned.
        Dim o As AdvancedDivisionNoRemaindersExercise = MyBase.MemberwiseClone()
        o = Clone(o)
        Return o
    End Function
#End Region
End Class
