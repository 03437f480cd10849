' Lays out, draws, edits and saves one exercise of the form first addend plus a blank addend
' equals a given sum; the blank addend is the answer. The caller builds labels and lines with
' CreateStructure, sets their text with RefreshStructureFormat, measures with CalculateDimensions,
' then places them with SetLocationLeft and SetLocationTop, because each step reads what the one
' before set. Everything is reached through keyed collections, so every key a method uses must
' exist in the current orientation's structure. Edit and CalculateSolution rewrite the
' NumberGroup, and WriteXml saves its numbers.
Imports System.Xml
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Common

Public Class MakeSumExercise
    Inherits Exercise

    ''' <summary>
    ''' Numbers(0) is the shown first addend, Numbers(1) is the hidden addend the answer asks for,
    ''' and Solution is the shown sum. RefreshStructureFormat and the Acquire methods depend on this
    ''' order.
    ''' </summary>
    Private _numberGroup As NumberGroup
    ''' <summary>
    ''' Both collections are cleared and refilled by CreateStructure, so their keys match only the
    ''' orientation most recently applied.
    ''' </summary>
    Private _lines As New XLineCollection
    Private _labels As New XLabelCollection

    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

    Public Sub New(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Adds the two decimal values into Solution, takes the currency from the first number, and
    ''' counts decimal places from the sum itself. For example, 2.5 + 3.25 gives 5.75 with the place
    ''' count of 5.75. Padding is switched on only for vertical groups. Currency, places and padding
    ''' are all assigned before SetFormatting is called.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim x As Number = NumberGroup.Numbers(0)
        Dim y As Number = NumberGroup.Numbers(1)
        NumberGroup.Solution.DecimalValue = x.DecimalValue + y.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        If NumberGroup.VerticalOrientation = True Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' The orientation is stored first because later measuring and placing branch on it. Both
    ''' collections are then cleared so that a second call leaves no keys from the other layout
    ''' behind.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Stacks the first addend above the answer, with the operand beside the answer and the sum
    ''' under a divider. The number labels use far alignment so their digits share a right edge.
    ''' This layout has no equals label and no answerLine.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim xLabel1 As New XLabel()
        xLabel1.Alignment = StringAlignment.Far
        Me.Labels.Add(xLabel1, "value1")

        Dim xLabel2 As New XLabel()
        xLabel2.Alignment = StringAlignment.Far
        Me.Labels.Add(xLabel2, "value2")

        Dim xLabel3 As New XLabel()
        xLabel3.Alignment = StringAlignment.Far
        Me.Labels.Add(xLabel3, "answer")

        Dim xLabel4 As New XLabel()
        Me.Labels.Add(xLabel4, "operand")

        Dim xline1 As New XLine()
        Me.Lines.Add(xline1, "divider")
    End Sub

    ''' <summary>
    ''' The row reads first addend, plus sign, answer, equals sign, sum. Labels are added in a
    ''' different order, but positions come from SetLocationLeftHorizontal rather than from that
    ''' order.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim xLabel1 As New XLabel()
        xLabel1.Alignment = StringAlignment.Near
        Me.Labels.Add(xLabel1, "value1")

        Dim xLabel2 As New XLabel()
        xLabel2.Alignment = StringAlignment.Near
        Me.Labels.Add(xLabel2, "operand")

        Dim xLabel5 As New XLabel()
        xLabel5.Alignment = StringAlignment.Near
        Me.Labels.Add(xLabel5, "value2")

        Dim xLabel4 As New XLabel()
        xLabel4.Alignment = StringAlignment.Near
        Me.Labels.Add(xLabel4, "equals")

        Dim xLabel3 As New XLabel()
        xLabel3.Alignment = StringAlignment.Near
        Me.Labels.Add(xLabel3, "answer")

        Dim xline1 As New XLine()
        Me.Lines.Add(xline1, "answerLine")
    End Sub

    ''' <summary>
    ''' Applies one font and colour to every label and line, then fills in text by key. value1 shows
    ''' the first addend, value2 shows the sum, and answer shows the second addend in keyColor. Each
    ''' label is measured right after its text is set, so CalculateDimensions must run after this
    ''' call to use the new widths.
    ''' </summary>
    Public Overridable Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each label As XLabel In Me.Labels
            label.Font = font
            label.Color = color
            Select Case label.Key
                Case "value1"
                    label.Text = NumberGroup.Numbers(0).FormattedValue
                Case "value2"
                    label.Text = NumberGroup.Solution.FormattedValue
                Case "operand"
                    label.Text = My.Resources.SymbolAddition
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = NumberGroup.Numbers(1).FormattedValue
                    label.Color = keyColor
                Case Else
            End Select
            label.CalculateDimensions()
        Next
        For Each line As XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels.Item("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Inner width is the wider of the first addend and the sum, plus the operand width. For
    ''' example, widths 20 and 24 with an operand of 8 give 32. A narrower answer label is widened
    ''' to 32, which puts its left edge level with the operand's.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim innerWidth As Integer = 0
        If Me.Labels.Item("value1").Width > Me.Labels.Item("value2").Width Then
            innerWidth = Me.Labels.Item("value1").Width
        Else
            innerWidth = Me.Labels.Item("value2").Width
        End If

        innerWidth += Me.Labels.Item("operand").Width
        If Me.Labels.Item("answer").Width < innerWidth Then
            Me.Labels.Item("answer").Width = innerWidth
        End If
        MyBase.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + MyBase.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim x, looseInnerWidth, addend As Integer
        ' Every label but the answer adds its width plus a gap of 2. This matches the +2 steps in
        ' SetLocationLeftHorizontal; the answer and its gap are added after.
        For x = 0 To Me.Labels.Count - 1
            If Me.Labels.Item(x).Key = "answer" Then Continue For
            addend = Me.Labels.Item(x).Width
            looseInnerWidth += addend
            looseInnerWidth += 2
        Next x
        ' For example, with value1 10, operand 6, value2 12, equals 6 and answer 14,
        ' looseInnerWidth is 42 and InnerWidth is 58.
        Me.InnerWidthSansAnswer = looseInnerWidth
        MyBase.InnerWidth = looseInnerWidth + 2 + Me.Labels.Item("answer").Width
        Me.OuterWidth = MyBase.InnerWidth + MyBase.ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Three rows (first addend, answer row and sum) plus the 2-unit gap that
    ''' SetLocationTopVertical leaves for the divider.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0
        height = Me.Labels.Item("value1").Height + Me.Labels.Item("value2").Height
        height += Me.Labels.Item("answer").Height + 2
        MyBase.InnerHeight = height
    End Sub

    ''' <summary>
    ''' All horizontal labels share one top, and the answer label's height alone is taken as the row
    ''' height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0
        height = Me.Labels.Item("answer").Height
        MyBase.InnerHeight = height
    End Sub

    ''' <summary>
    ''' The base call runs first with the same arguments; the branch then uses the InnerWidth that
    ''' CalculateDimensions left.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' The operand sits at the left of the inner area, and each number is right-justified against
    ''' left + numbering width + InnerWidth. For example, left 100, numbering 30 and InnerWidth 32
    ''' put a 20-wide first addend at 142.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Me.Labels.Item("operand").Left = left + MyBase.ExerciseNumberingAreaWidth

        Me.Labels.Item("answer").Left = left + MyBase.ExerciseNumberingAreaWidth + MyBase.InnerWidth - Me.Labels.Item("answer").Width
        Me.Labels.Item("value1").Left = left + MyBase.ExerciseNumberingAreaWidth + MyBase.InnerWidth - Me.Labels.Item("value1").Width
        Me.Labels.Item("value2").Left = left + MyBase.ExerciseNumberingAreaWidth + MyBase.InnerWidth - Me.Labels.Item("value2").Width

        Me.Lines.Item("divider").X1 = left + MyBase.ExerciseNumberingAreaWidth
        Me.Lines.Item("divider").X2 = left + MyBase.ExerciseNumberingAreaWidth + MyBase.InnerWidth
    End Sub

    ''' <summary>
    ''' Moves xPos across the row in reading order, leaving a 2-unit gap after each label. The
    ''' answerLine reaches one unit past each side of the answer.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim xPos As Integer = left + MyBase.ExerciseNumberingAreaWidth
        Me.Labels.Item("value1").Left = xPos
        xPos += Me.Labels.Item("value1").Width + 2

        Me.Labels.Item("operand").Left = xPos
        xPos += Me.Labels.Item("operand").Width + 2

        Me.Labels.Item("answer").Left = xPos
        xPos += Me.Labels.Item("answer").Width + 2

        Me.Lines.Item("answerLine").X1 = Me.Labels.Item("answer").Left - 1
        Me.Lines.Item("answerLine").X2 = Me.Labels.Item("answer").Left + Me.Labels.Item("answer").Width + 1

        Me.Labels.Item("equals").Left = xPos
        xPos += Me.Labels.Item("equals").Width + 2

        Me.Labels.Item("value2").Left = xPos
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Me.Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' For example, top 50 with label heights of 15 puts the answer and operand at 65 and the sum
    ''' at 82. The divider sits at 81, inside the gap.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)

        Dim my_top As Integer = top
        Me.Labels.Item("value1").Top = my_top
        my_top += Me.Labels.Item("value1").Height
        Me.Labels.Item("answer").Top = my_top
        Me.Labels.Item("operand").Top = my_top
        my_top += Me.Labels.Item("answer").Height + 2
        Me.Labels.Item("value2").Top = my_top

        Me.Lines.Item("divider").Y1 = Me.Labels.Item("value2").Top - 1
        Me.Lines.Item("divider").Y2 = Me.Labels.Item("value2").Top - 1

    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        For Each label As XLabel In Me.Labels
            label.Top = top
        Next
        Me.Lines.Item("answerLine").Y1 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
        Me.Lines.Item("answerLine").Y2 = Me.Labels.Item("answer").Top + Me.Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' Returns the largest label width, or 0 when there are no labels or no width is positive.
    ''' </summary>
    Public Function WidestLabel() As Integer
        Dim intTempWidth As Integer
        For Each labelToCheck As XLabel In _labels
            If labelToCheck.Width > intTempWidth Then intTempWidth = labelToCheck.Width
        Next
        Return intTempWidth
    End Function

    ''' <summary>
    ''' Only the horizontal structure adds an answerLine, so these options are never applied to the
    ''' vertical divider.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        If Not Me.Lines.Item("answerLine") Is Nothing Then
            Me.Lines.Item("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            Me.Lines.Item("answerLine").Color = answerLineOptions.MyAnswerLineColor
            Me.Lines.Item("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            Me.Lines.Item("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End If

    End Sub

    ''' <summary>
    ''' Labels whose HiddenValue is Blank also carry HiddenValueX1 and HiddenValueX2, which move by
    ''' the same amount. Other labels leave those values untouched.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In Me.Labels
            label.Left += leftAdjustment
            If label.HiddenValue = DisplayEnumeration.Blank Then
                label.HiddenValueX1 += leftAdjustment
                label.HiddenValueX2 += leftAdjustment
            End If
        Next
        For Each line As XLine In Me.Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In Me.Labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In Me.Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The answer is the second addend, not the sum, matching the label that is drawn in the key
    ''' colour.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Return NumberGroup.Numbers(1).FormattedValue
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return NumberGroup.Numbers(1).DecimalValue
    End Function

    ''' <summary>
    ''' Fills one text box per number in collection order and reads them back in the same order on
    ''' OK, so the editor needs at least that many boxes. An empty box gives 0. Other text goes
    ''' through CDec, which raises an exception for text it cannot convert. Each value is split into
    ''' a decimal-place count and a GeneratedValue, and ModifiedValue is reset to match. Only OK
    ''' recomputes the sum and returns True.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim myEditor As MakeSumEditor = New MakeSumEditor()

        myEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        Dim num As Number
        Dim count As Integer
        Dim value As Decimal
        For Each num In Me.NumberGroup.Numbers
            myEditor.TextBoxArray(count).Text = CStr(num.DecimalValue)
            myEditor.TextBoxArray(count).Enabled = True
            count += 1
        Next
        Dim MyResult As System.Windows.Forms.DialogResult = myEditor.ShowDialog
        If MyResult = Windows.Forms.DialogResult.OK Then
            count = 0
            For Each num In Me.NumberGroup.Numbers
                If myEditor.TextBoxArray(count).Text <> String.Empty Then
                    value = CDec(myEditor.TextBoxArray(count).Text)
                    num.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(value)
                    num.GeneratedValue = Utilities.RemoveDecimals(value)
                Else
                    num.GeneratedValue = 0
                End If
                num.ModifiedValue = num.GeneratedValue
                num.SetDecimalFormatting()
                count += 1
            Next
            Me.CalculateSolution()
            myEditor.Dispose()
            Return True
        Else
            myEditor.Dispose()
            Return False
        End If
    End Function

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set; without it, only the first addend, the
    ''' signs and the sum appear. Lines that are not visible are skipped.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        'draw each label
        For Each label As XLabel In Me._labels
            If label.Key = "answer" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        For Each line As XLine In Me.Lines
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Writes one number element per number, using the invariant culture for the value and the
    ''' decimal places. The solution is not written. A writer that is Nothing is returned unchanged,
    ''' with nothing written.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("exercise")
            Dim x As Integer
            For x = 0 To Me.NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.NumberGroup.Numbers(x).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(x).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))

                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' MemberwiseClone copies references. The labels, lines, number group and exercise number are
    ''' then replaced with what their own Clone methods return, rather than the references the
    ''' shallow copy carried over.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myMakeSumExercise As MakeSumExercise = CType(Me.MemberwiseClone(), MakeSumExercise)

        myMakeSumExercise._labels = CType(_labels.Clone, XLabelCollection)
        myMakeSumExercise._lines = CType(_lines.Clone, XLineCollection)
        myMakeSumExercise._numberGroup = CType(Me.NumberGroup.Clone, NumberGroup)
        myMakeSumExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return myMakeSumExercise

    End Function
End Class
