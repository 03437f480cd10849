' Models one worksheet exercise that shows two fractions side by side, with a centred answer label
' (">", "<" or "=") between them and an underline beneath that label. Values come from a
' FractionGroup: the constructor or Edit copies its first two fractions into Fraction1 and
' Fraction2 through UpdateValues, and CalculateSolution compares the same two fractions to set
' Solution. CreateStructure must run before the formatting, layout and drawing methods, because
' they look up the "answer" label and "answerLine" line by key. Layout then goes
' RefreshStructureFormat, CalculateDimensions, and SetLocationLeft/SetLocationTop, and the Adjust
' methods shift everything already placed by a delta. Draw hides the answer unless drawKey is set,
' while WriteXml and Clone carry the group and the visual parts.
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace Fractions

    Public Class ComparingFractionsExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' CreateStructure fills these keyed collections with one entry each, "answer" and
        ''' "answerLine", and every later method reaches them by those keys.
        ''' </summary>
        Private _labels As New Components.XLabelCollection
        Private _lines As New Components.XLineCollection
        Private _fraction1 As New Components.XFractionLabel
        Private _fraction2 As New Components.XFractionLabel
        ''' <summary>
        ''' Stays empty until CalculateSolution runs, so an exercise that has never been solved
        ''' shows a blank answer label.
        ''' </summary>
        Private _solution As String = String.Empty

        ''' <summary>
        ''' This group is the source of the values, while Fraction1 and Fraction2 are display copies
        ''' refreshed only through UpdateValues, so assigning this property alone does not change
        ''' what is drawn.
        ''' </summary>
        Private _fractionValueGroup As FractionGroup

        Public Overloads Property Fraction1() As Components.XFractionLabel
            Get
                Return _fraction1
            End Get
            Set(ByVal Value As Components.XFractionLabel)
                _fraction1 = Value
            End Set
        End Property

        Public Overloads Property Fraction2() As Components.XFractionLabel
            Get
                Return _fraction2
            End Get
            Set(ByVal Value As Components.XFractionLabel)
                _fraction2 = Value
            End Set
        End Property

        Public Overloads Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal Value As String)
                _solution = Value
            End Set
        End Property

        Public Overloads Property FractionValueGroup() As FractionGroup
            Get
                Return _fractionValueGroup
            End Get
            Set(ByVal value As FractionGroup)
                _fractionValueGroup = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves FractionValueGroup as Nothing, so a group must be assigned before
        ''' CalculateSolution, UpdateValues, WriteXml or Clone are called.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Fills the display fractions but does not compute Solution, so CalculateSolution has to
        ''' be called separately.
        ''' </summary>
        Sub New(fractionValueGroup As FractionGroup)
            Me.FractionValueGroup = fractionValueGroup
            Me.UpdateValues(fractionValueGroup)
        End Sub

        ''' <summary>
        ''' Clearing first means repeated calls rebuild the two keyed entries instead of adding
        ''' further ones.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            _labels.Clear()
            _lines.Clear()

            Dim solutionLabel = New Components.XLabel
            _labels.Add(solutionLabel, "answer")

            Dim solutionLine = New Components.XLine
            _lines.Add(solutionLine, "answerLine")
        End Sub

        ''' <summary>
        ''' The Solution text is copied here, so after CalculateSolution this must run again for the
        ''' label to show the new symbol. The answer uses keyColor, as in ApplyKeyColorChange, while
        ''' lines get the ordinary colour and so override any colour set earlier by
        ''' SetAnswerLineOptions.
        ''' </summary>
        Public Overloads Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
            Fraction1.Update(font, reducedFont, color, keyColor)
            Fraction2.Update(font, reducedFont, color, keyColor)

            _labels("answer").Text = Solution
            _labels("answer").Font = font
            _labels("answer").Color = keyColor
            _labels("answer").Alignment = StringAlignment.Center

            For Each line As Components.XLine In _lines
                line.Color = color
            Next
        End Sub

        ''' <summary>
        ''' Only Fractions(0) and Fractions(1) are compared, using the group's fraction comparison
        ''' operators; when neither is greater nor smaller than the other, the result is "=".
        ''' </summary>
        Public Overrides Sub CalculateSolution()
            Dim leftFraction = FractionValueGroup.Fractions(0)
            Dim rightFraction = FractionValueGroup.Fractions(1)

            If leftFraction > rightFraction Then
                Solution = ">"
            ElseIf leftFraction < rightFraction Then
                Solution = "<"
            Else
                Solution = "="
            End If
        End Sub

        ''' <summary>
        ''' Copies numerator, denominator and cardinal number from group positions 0 and 1, so the
        ''' group needs at least two fractions.
        ''' </summary>
        Public Sub UpdateValues(fractionValueGroup As FractionGroup)
            Dim myDoubleNumerator As Int64 = fractionValueGroup.Fractions(0).Numerator
            Dim myDoubleDenominator As Int64 = fractionValueGroup.Fractions(0).Denominator
            Dim myDoubleCardinal As Int64 = fractionValueGroup.Fractions(0).CardinalNumber
            Me.Fraction1.SetValues(myDoubleNumerator, myDoubleDenominator, myDoubleCardinal)

            myDoubleNumerator = fractionValueGroup.Fractions(1).Numerator
            myDoubleDenominator = fractionValueGroup.Fractions(1).Denominator
            myDoubleCardinal = fractionValueGroup.Fractions(1).CardinalNumber
            Me.Fraction2.SetValues(myDoubleNumerator, myDoubleDenominator, myDoubleCardinal)
        End Sub

#Region "Positioning"

        ''' <summary>
        ''' The components are measured first because the inner width and height below are summed
        ''' from their widths and heights.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            Fraction1.CalculateDimensions()
            Fraction2.CalculateDimensions()

            For Each stringVariable In _labels
                stringVariable.CalculateDimensions()
            Next

            'The Label Width must be set before the label is drawn or the
            'size will not register.
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Widths are laid out left to right with 4-unit gaps, e.g. Fraction1 30, answer 10,
        ''' Fraction2 40 gives 30+4+10+4+40 = 88, and OuterWidth adds the numbering area width.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim myTotalWidth As Integer

            myTotalWidth += Fraction1.Width
            myTotalWidth += 4
            myTotalWidth += _labels("answer").Width
            myTotalWidth += 4
            myTotalWidth += Fraction2.Width

            InnerWidth = myTotalWidth
            OuterWidth = myTotalWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' The height comes from Fraction1 alone; Fraction2's height is not considered.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            InnerHeight = Fraction1.Height
        End Sub

        ''' <summary>
        ''' Repeats the walk used by CalculateInnerWidthHorizontal, starting after the numbering
        ''' area, so positions match the measured width; the line spans exactly the answer label's
        ''' width.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim currentLeft As Integer = left
            currentLeft += ExerciseNumberingAreaWidth
            Fraction1.SetHorizontalLeft(currentLeft)
            currentLeft += Fraction1.Width + 4
            _labels("answer").Left = currentLeft
            currentLeft += _labels("answer").Width + 4
            Fraction2.SetHorizontalLeft(currentLeft)

            _lines("answerLine").X1 = _labels("answer").Left
            _lines("answerLine").X2 = _labels("answer").Left + _labels("answer").Width
        End Sub

        ''' <summary>
        ''' Centres the answer label on Fraction1 with integer division, e.g. top 100, fraction
        ''' height 40, label height 16 gives 100+20-8 = 112, and the line then sits at the label's
        ''' bottom edge, 128.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            Fraction1.SetLocationTop(top)
            Fraction2.SetLocationTop(top)

            Dim currentTop As Integer = top + Fraction1.Height \ 2 - _labels("answer").Height \ 2
            _labels("answer").Top = currentTop
            _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
            _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
        End Sub

        ''' <summary>
        ''' Shifts every part by the same delta instead of recomputing the layout, so the relative
        ''' spacing from SetLocationLeft is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            Fraction1.AdjustLocationLeft(leftAdjustment)
            Fraction2.AdjustLocationLeft(leftAdjustment)

            For Each stringVariable In _labels
                stringVariable.Left += leftAdjustment
            Next

            For Each arrowLine In _lines
                arrowLine.X1 += leftAdjustment
                arrowLine.X2 += leftAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft; the line's Y1 and Y2 move together, so it
        ''' stays horizontal.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            Fraction1.AdjustLocationTop(topAdjustment)
            Fraction2.AdjustLocationTop(topAdjustment)

            For Each stringVariable In _labels
                stringVariable.Top += topAdjustment
            Next

            For Each arrowLine In _lines
                arrowLine.Y1 += topAdjustment
                arrowLine.Y2 += topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Returns the wider of the two whole-number parts; on a tie the equal value from Fraction2
        ''' is returned.
        ''' </summary>
        Public Function AcquireMaxWholeNumberWidth() As Integer
            Dim whole1Width As Integer = Fraction1.CardinalNumber.Width
            Dim whole2Width As Integer = Fraction2.CardinalNumber.Width
            If whole1Width > whole2Width Then
                Return whole1Width
            Else
                Return whole2Width
            End If
        End Function

        ''' <summary>
        ''' Same maximum logic applied to the fraction-part widths reported by each label.
        ''' </summary>
        Public Function AcquireMaxFractionWidth() As Integer
            Dim fraction1MaxWidth As Integer = Fraction1.MaxFractionWidth()
            Dim fraction2MaxWidth As Integer = Fraction2.MaxFractionWidth()
            If fraction1MaxWidth < fraction2MaxWidth Then
                Return fraction2MaxWidth
            Else
                Return fraction1MaxWidth
            End If
        End Function

        ''' <summary>
        ''' The answer label's width is already counted inside InnerWidth by
        ''' CalculateInnerWidthHorizontal.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' These options touch only the answer line; a later RefreshStructureFormat resets its
        ''' colour, so the call order decides which colour wins.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
            _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End Sub

#End Region

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            _labels("answer").Color = keyColor
        End Sub

        ''' <summary>
        ''' The answer label is drawn only when drawKey is set, but the line is always drawn, so
        ''' without the key an empty underline appears between the fractions.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            For Each Label As Components.XLabel In _labels
                If Label.Key = "answer" Then
                    If drawKey Then
                        Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            For Each myLine As Components.XLine In _lines
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

        Public Overrides Function AcquireStringSolution() As String
            Return Solution
        End Function

        ''' <summary>
        ''' Writes one "exercise" element wrapping each fraction's own XML in group order; a Nothing
        ''' writer is returned unchanged and nothing is written.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("exercise")
                For i = 0 To Me.FractionValueGroup.Fractions.Count - 1
                    writer = Me.FractionValueGroup.Fractions(i).WriteXml(writer)
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Only on OK are the values replaced and Solution recomputed, and the return value reports
        ''' that change; the answer label text still needs RefreshStructureFormat to update.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using dialog = New ComparingFractionsEditor
            dialog.GroupBox1.Text = ExerciseNumber.Text
            dialog.Setup(FractionValueGroup)

            Dim result As DialogResult = dialog.ShowDialog
            If result = DialogResult.OK Then
                FractionValueGroup = dialog.AcquireEditedValues()
                UpdateValues(FractionValueGroup)
                CalculateSolution()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        ''' <summary>
        ''' MemberwiseClone copies references, so each mutable member is replaced with its own clone
        ''' to keep the copy from sharing components with the original; Solution is carried over by
        ''' the memberwise copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy = CType(MemberwiseClone(), ComparingFractionsExercise)
            copy.FractionValueGroup = CType(Me.FractionValueGroup.Clone, FractionGroup)
            copy.Fraction1 = CType(Me.Fraction1.Clone, Components.XFractionLabel)
            copy.Fraction2 = CType(Me.Fraction2.Clone, Components.XFractionLabel)
            copy._labels = CType(Me._labels.Clone, Components.XLabelCollection)
            copy._lines = CType(Me._lines.Clone, Components.XLineCollection)
            copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
            Return copy
        End Function

    End Class
End Namespace
