' Lays out and draws a two-operand arithmetic exercise (two values, an operator symbol and an
' answer), either stacked in a column over a divider line or written in one row with an equals
' sign, with one of the three numbers drawn as a hidden blank chosen by HiddenValue. The pieces
' live in keyed label and line collections ("value1", "value2", "operand", "equals", "answer",
' "divider") that every later step looks up by key. Calls must come in order: CreateStructure
' builds the keyed pieces for the orientation, RefreshStructureFormat fills in text and colours
' and measures each label, CalculateDimensions turns those measurements into inner and outer
' sizes, SetLocationLeft and SetLocationTop place each piece, and Draw paints them.
' AdjustLocationLeft and AdjustLocationTop shift pieces already placed, WriteXml saves the
' generated numbers, and Clone copies the collections into a caller-supplied instance.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components


Public MustInherit Class BasicOperationsExercise
    Inherits Items.Exercise
    ''' <summary>
    ''' Holds the text colour from the last RefreshStructureFormat call and is passed to
    ''' DrawHiddenValue; it stays unset until that method runs.
    ''' </summary>
    Private m_lineColor As Color

#Region " Properties "
    ''' <summary>
    ''' Selects the blank: 0 hides value1, 1 hides value2, 2 hides the answer; any other value hides
    ''' nothing when drawing.
    ''' </summary>
    Public Property HiddenValue As Integer

    ''' <summary>
    ''' Passed straight to DrawHiddenValue, except that a vertical layout with style 0 is redrawn as
    ''' style 2 for a hidden value2 (non-division) or a hidden answer (division); style 0 also
    ''' triggers the answer widening in CalculateInnerWidthVertical.
    ''' </summary>
    Public Property HiddenValueStyle As Integer

    ''' <summary>
    ''' Only used in horizontal layout with a hidden answer: True stretches the blank to the right
    ''' edge of the column, False makes it just the answer width plus a 2-unit gap.
    ''' </summary>
    Public Property HiddenValueIsAnswerOnly As Boolean


    ''' <summary>
    ''' Members are 0 to 3 and are compared against the Integer Operation property.
    ''' </summary>
    Public Enum PossibleOperations
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Holds the mathematical operation that will be performed on the operands.
    ''' </summary>
    Public Property Operation As Integer
    Public ReadOnly Property NumberGroup As NumberGroup
    Public ReadOnly Property Lines As XLineCollection
    Public ReadOnly Property Labels As XLabelCollection
#End Region

    ''' <summary>
    ''' Leaves NumberGroup unset; AddNumberGroup must supply it before RefreshStructureFormat, which
    ''' reads its numbers and solution.
    ''' </summary>
    Protected Sub New()
        _Lines = New XLineCollection()
        _Labels = New XLabelCollection()
    End Sub

    Protected Sub New(numberGroup As NumberGroup)
        _Lines = New XLineCollection()
        _Labels = New XLabelCollection()
        _NumberGroup = numberGroup
    End Sub

    Public Sub AddNumberGroup(numberGroup As NumberGroup)
        _NumberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Clearing first means calling again, for example after an orientation change, rebuilds the
    ''' keyed pieces instead of adding a second set under the same keys.
    ''' </summary>
    Public Overrides Sub CreateStructure(orientation As Enumerations.OrientationEnumeration)
        MyBase.Orientation = orientation
        Labels.Clear()
        Lines.Clear()
        If MyBase.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Values and answer are right-aligned (Far) so their digits line up in the column; no "equals"
    ''' label is made, so only horizontal code may look up that key.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim label As XLabel
        Dim line As XLine

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "value1")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "value2")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        label = New XLabel
        Labels.Add(label, "operand")

        line = New XLine
        Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' No lines are added here, which is why RefreshStructureFormat checks Lines.Count before
    ''' touching "divider" and only vertical code looks that key up.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim label As XLabel

        label = New XLabel
        ' The hidden value1 or value2 is centred in its slot, while every shown value stays
        ' left-aligned.
        If HiddenValue = 0 Then
            label.Alignment = StringAlignment.Center
        Else
            label.Alignment = StringAlignment.Near
        End If
        Labels.Add(label, "value1")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "operand")

        label = New XLabel
        If HiddenValue = 1 Then
            label.Alignment = StringAlignment.Center
        Else
            label.Alignment = StringAlignment.Near
        End If
        Labels.Add(label, "value2")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        ' The label-level HiddenValue of 2 marks this label so that AdjustLocationLeft also shifts
        ' its hidden-blank extents.
        label.HiddenValue = 2
        Labels.Add(label, "answer")
    End Sub

    ''' <summary>
    ''' Needs at least two numbers in NumberGroup; each label gets its text before
    ''' label.CalculateDimensions, so label widths match the new text and CalculateDimensions on the
    ''' exercise must run afterwards.
    ''' </summary>
    Public Overridable Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        For Each label As XLabel In Labels
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            m_lineColor = color ' line color was previously always black
            Select Case label.Key
                Case "value1" : label.Text = NumberGroup.Numbers(0).FormattedValue
                Case "value2" : label.Text = NumberGroup.Numbers(1).FormattedValue
                Case "operand"
                    Select Case Operation
                        Case PossibleOperations.Addition : label.Text = My.Resources.SymbolAddition
                        Case PossibleOperations.Subtraction : label.Text = My.Resources.SymbolSubtraction
                        Case PossibleOperations.Multiplication : label.Text = My.Resources.SymbolMultiplication
                        ' An Operation outside 0 to 3 matches no case and leaves the operand
                        ' label's text as it was.
                        Case PossibleOperations.Division : label.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
                    End Select
                Case "equals" : label.Text = My.Resources.SymbolEquivalent
                Case "answer" : label.Text = NumberGroup.Solution.FormattedValue
            End Select
            label.CalculateDimensions()
        Next
        ' line color was previously always black
        If Lines.Count > 0 Then
            Lines("divider").Color = color
        End If
    End Sub

    ''' <summary>
    ''' The operand and equals labels are skipped, so only number slots get answer-line options.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "value1", "value2", "answer"
                    label.AnswerLineOptions = answerLineOptions
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Changes only the key colour, leaving font, text and measurements alone, so no re-layout is
    ''' needed.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each label As XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The column is as wide as the wider value plus the operand, since the operand sits left of
    ''' value2 on the same row; widths 30 and 24 with an operand of 8 give 38.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        ' LEFT TO RIGHT:
        ' value, operand, blank, divider
        ' answer

        ' operand column width
        Dim operandColumnWidth As Integer
        If Labels("value1").Width > Labels("value2").Width Then
            operandColumnWidth = Labels("value1").Width
        Else
            operandColumnWidth = Labels("value2").Width
        End If
        operandColumnWidth += Labels("operand").Width

        ' make sure the 'answer' label fits exactly underneath the divider
        If Operation <> PossibleOperations.Division Then
            ' A hidden answer in style 0 is widened to the full column so the blank spans the
            ' divider; an answer of 20 in a 38 column becomes 38. Division is left out, and there
            ' DrawDivision draws a vertical hidden answer in style 2 instead.
            If HiddenValue = 2 Then
                If HiddenValueStyle = 0 Then
                    If Labels("answer").Width < operandColumnWidth Then
                        Labels("answer").Width = operandColumnWidth
                    End If
                End If
            End If
        End If

        ' inner width
        InnerWidth = operandColumnWidth

        ' outer width
        OuterWidth = operandColumnWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' LEFT TO RIGHT: 
        ' value, operand, value, equals, answer

        Dim i, totalWidth, width As Integer
        ' Every label but the answer adds its width plus a 2-unit gap, matching the spacing in
        ' SetLocationLeftHorizontal; the answer and its gap are added after, so widths 20, 10,
        ' 20, 10 and 30 give 100.
        For i = 0 To Labels.Count - 1
            If Labels(i).Key = "answer" Then Continue For
            width = Labels(i).Width
            totalWidth += width
            totalWidth += 2
        Next
        ' The row width before the answer is kept separately, so the answer slot can be told apart
        ' from the rest of the row.
        InnerWidthSansAnswer = totalWidth
        ' inner width
        InnerWidth = totalWidth + 2 + Labels("answer").Width
        ' outer width
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The extra 2 is the gap between value2 and the answer that SetLocationTopVertical leaves for
    ''' the divider; heights of 12 each give 38. The operand shares value2's row, so its height is
    ''' not added.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        ' TOP TO BOTTOM:
        ' value1
        ' value2
        ' divider/answer
        Dim height As Integer = Labels("value1").Height + Labels("value2").Height
        height += Labels("answer").Height + 2
        InnerHeight = height
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' TOP TO BOTTOM:
        ' line height/answer 
        Dim lineHeight As Integer = 0

        ' Every horizontal label shares one top, so the row is as tall as the answer label alone.
        lineHeight = Labels("answer").Height

        InnerHeight = lineHeight
    End Sub

    ''' <summary>
    ''' Uses InnerWidth, so CalculateDimensions must run first; the base call positions the shared
    ''' parts before this class places its own labels.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left, columnWidth)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(left As Integer, columnWidth As Integer)
        ' The operand sits at the left edge of the column while values and answer are
        ' right-aligned to its right edge; with left 100, numbering width 20, InnerWidth 38 and
        ' value2 width 24, value2.Left is 134.
        Labels("operand").Left = left + ExerciseNumberingAreaWidth

        Labels("value1").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("value1").Width
        Labels("value2").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("value2").Width

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

    End Sub

    Private Sub SetLocationLeftHorizontal(left As Integer, columnWidth As Integer)
        ' The NEXT label left = the last label left + last label width

        Dim nextLeft As Integer = left + ExerciseNumberingAreaWidth

        Labels("value1").Left = nextLeft
        nextLeft += Labels("value1").Width + 2

        Labels("operand").Left = nextLeft
        nextLeft += Labels("operand").Width + 2

        Labels("value2").Left = nextLeft
        nextLeft += Labels("value2").Width + 2

        Labels("equals").Left = nextLeft
        nextLeft += Labels("equals").Width + 2

        ' For a hidden answer the blank's extent is set as well as the label; HiddenValueX1 equals
        ' Left in both choices.
        If HiddenValue = 2 Then
            Labels("answer").Left = nextLeft
            Labels("answer").HiddenValueX1 = nextLeft
            If HiddenValueIsAnswerOnly Then
                Labels("answer").HiddenValueX2 = left + columnWidth
            Else
                Labels("answer").HiddenValueX2 = nextLeft + Labels("answer").Width + 2
            End If
        Else
            Labels("answer").Left = nextLeft
        End If
    End Sub


    Public Overrides Sub SetLocationTop(top As Integer)

        MyBase.SetLocationTop(top)
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' With top 50 and heights of 12: value1 at 50, value2 and operand at 62, answer at 76, and the
    ''' divider at 75, inside the 2-unit gap just above the answer.
    ''' </summary>
    Private Sub SetLocationTopVertical(top As Integer)
        ' The NEXT label Top = the last label Top + last label height
        Dim nextTop As Integer = top

        Labels("value1").Top = nextTop
        nextTop += Labels("value1").Height
        Labels("value2").Top = nextTop
        Labels("operand").Top = nextTop
        nextTop += Labels("value2").Height + 2

        Labels("answer").Top = nextTop
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
    End Sub

    Private Sub SetLocationTopHorizontal(top As Integer)
        For Each label As XLabel In Labels
            label.Top = top
        Next
    End Sub

    Public Function AcquireHiddenValue() As Integer
        Return HiddenValue
    End Function

    ''' <summary>
    ''' Returns 0 when there are no labels, since the running maximum starts at 0.
    ''' </summary>
    Public Function WidestLabel() As Integer
        Dim widest As Integer
        For Each label As XLabel In Labels
            If label.Width > widest Then
                widest = label.Width
            End If
        Next
        Return widest
    End Function

    ''' <summary>
    ''' Width setters override measured widths, for example to line up several exercises; they must
    ''' be called before CalculateDimensions for InnerWidth to reflect them.
    ''' </summary>
    Public Overridable Sub SetAnswerLabelWidth(width As Integer)
        Labels("answer").Width = width
    End Sub

    Public Sub SetValue1LabelWidth(width As Integer)
        _labels("value1").Width = width
    End Sub

    Public Sub SetValue2LabelWidth(width As Integer)
        _labels("value2").Width = width
    End Sub

    ''' <summary>
    ''' Hidden-blank extents are shifted only for labels marked with HiddenValue 2, the horizontal
    ''' answer; lines move on X only.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In Labels
            label.Left += leftAdjustment
            If label.HiddenValue = 2 Then
                label.HiddenValueX1 += leftAdjustment
                label.HiddenValueX2 += leftAdjustment
            End If
        Next

        For Each line As XLine In Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Moves every label and both ends of every line by the same amount, keeping the vertical
    ''' spacing worked out in SetLocationTopVertical.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In Labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The exercise number is drawn first, then the labels, then the visible lines, so the divider
    ''' is painted over the labels. An Operation outside 0 to 3 draws no labels but still draws the
    ''' lines.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Select Case Operation
            Case PossibleOperations.Addition, PossibleOperations.Subtraction, PossibleOperations.Multiplication
                DrawNonDivision(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Case PossibleOperations.Division
                DrawDivision(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Select


        ' Made lines properly visible
        ' Changed to for each loop to simplify code
        For Each line As XLine In Lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' If HiddenValue is outside 0 to 2 the key stays empty, no label matches, and every label is
    ''' drawn normally.
    ''' </summary>
    Private Sub DrawNonDivision(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Dim key As String = String.Empty
        Select Case HiddenValue
            Case 0 : key = "value1"
            Case 1 : key = "value2"
            Case 2 : key = "answer"
        End Select
        For Each label As XLabel In _labels
            If label.Key = key Then
                If Orientation = Enumerations.OrientationEnumeration.Vertical And key = "value2" And HiddenValueStyle = 0 Then
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, m_lineColor, toPrinter)
                Else
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, HiddenValueStyle, drawKey, m_lineColor, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as DrawNonDivision, except the style-2 substitution applies to a hidden answer rather
    ''' than to a hidden value2.
    ''' </summary>
    Private Sub DrawDivision(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Dim key As String = String.Empty
        Select Case HiddenValue
            Case 0 : key = "value1"
            Case 1 : key = "value2"
            Case 2 : key = "answer"
        End Select
        For Each Label As XLabel In _labels
            If Label.Key = key Then
                If Orientation = Enumerations.OrientationEnumeration.Vertical And key = "answer" And HiddenValueStyle = 0 Then
                    Label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, 2, drawKey, m_lineColor, toPrinter)
                Else
                    Label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, HiddenValueStyle, drawKey, m_lineColor, toPrinter)
                End If
            Else
                Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the text of whichever number is hidden; any HiddenValue outside 0 to 2 falls back to
    ''' the solution.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Select Case HiddenValue
            Case 0 : Return NumberGroup.Numbers(0).FormattedValue
            Case 1 : Return NumberGroup.Numbers(1).FormattedValue
            Case 2 : Return NumberGroup.Solution.FormattedValue
            Case Else : Return NumberGroup.Solution.FormattedValue
        End Select
    End Function


    ''' <summary>
    ''' Writes one "exercise" element with a "number" child per number. Values and decimal places
    ''' use the invariant culture so the text does not depend on the machine's locale, and the
    ''' group's operation is repeated on each child. A Nothing writer writes nothing and is returned
    ''' unchanged.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")
            For i As Integer = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("operation", CStr(NumberGroup.Operation))
                writer.WriteAttributeString("numberType", CStr(NumberGroup.Numbers(i).NumberType))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The caller supplies the target, since this class is abstract and cannot create one itself.
    ''' Only the labels, lines, number group and exercise number are copied; properties such as
    ''' HiddenValue, Operation and HiddenValueStyle stay as the target already has them.
    ''' </summary>
    Public Overloads Function Clone(clonedExercise As BasicOperationsExercise) As BasicOperationsExercise
        If clonedExercise Is Nothing Then Throw New ArgumentNullException("clonedExercise")

        clonedExercise._labels = DirectCast(_labels.Clone, XLabelCollection)
        clonedExercise._Lines = DirectCast(_Lines.Clone(), XLineCollection)
        clonedExercise._numberGroup = DirectCast(NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return clonedExercise
    End Function

End Class
