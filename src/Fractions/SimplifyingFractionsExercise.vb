' An exercise that shows a fraction, an equals sign and that fraction in simplified form on one
' row, with an answer line under the simplified form. The input Fraction is copied into
' FractionDisplay, and CalculateSolution puts a normalized copy of it into Solution.
' CreateStructure builds the "equals" label and the "answerLine" line, which formatting, layout
' and drawing then look up by those keys. For layout, CalculateDimensions runs first, then
' SetLocationLeft and SetLocationTop use the sizes it stored, and the Adjust methods shift what is
' already placed. Edit replaces the fraction through a dialog and recomputes both fraction labels.
Imports System.Xml
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace Fractions

#Region " Class SimplifyingFractionsExercise "
    Public Class SimplifyingFractionsExercise

        Inherits Exercise

#Region " Private Variables "
        ''' <summary>
        ''' deprecated 2014-06-30 use Components collection instead accomodates old serialization
        ''' </summary>
        Private _labels As New XLabelCollection

        ''' <summary>
        ''' deprecated 2014-06-30 use Components collection instead accomodates old serialization
        ''' </summary>
        Private _lines As New XLineCollection

#End Region
        ''' <summary>
        ''' Shows the fraction as given, and is filled by UpdateValues.
        ''' </summary>
        Public Property FractionDisplay As New XFractionLabel

        ''' <summary>
        ''' Shows the simplified fraction; it is filled only by CalculateSolution and drawn only
        ''' when the key is drawn.
        ''' </summary>
        Public Property Solution As New XFractionLabel

        ''' <summary>
        ''' The source value that Edit replaces and WriteXml saves.
        ''' </summary>
        Public Property Fraction() As Fraction

#Region " Class Constructors "

        Public Sub New()
        End Sub


        ''' <summary>
        ''' Fills only FractionDisplay; Solution stays empty until CalculateSolution is called.
        ''' </summary>
        Public Sub New(ByVal fraction As Fraction)
            Me.Fraction = fraction
            UpdateValues(fraction)
        End Sub

#End Region

#Region " Functions "


        ''' <summary>
        ''' Clearing first makes a repeated call rebuild the two elements instead of adding to the
        ''' earlier set.
        ''' </summary>
        Public Overrides Sub CreateStructure()

            _lines.Clear()
            _labels.Clear()

            Dim myEqualsLabel As New XLabel
            _labels.Add(myEqualsLabel, "equals")

            Dim myAnswerLine As New XLine
            _lines.Add(myAnswerLine, "answerLine")

        End Sub

        ''' <summary>
        ''' Solution gets keyColor for both of its colors, so the whole answer is drawn in the key
        ''' color, while the equals label and every line get the plain color; SetAnswerLineOptions
        ''' also sets the line color, so whichever runs later wins.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font,
                                          ByVal color As Color, ByVal keyColor As Color)
            FractionDisplay.Update(font, reducedFont, color, keyColor)

            Solution.Update(font, reducedFont, keyColor, keyColor)

            _labels("equals").Text = My.Resources.SymbolEquivalent
            _labels("equals").Font = font
            _labels("equals").Color = color
            _labels("equals").Alignment = StringAlignment.Center

            For Each myLine As XLine In _lines
                myLine.Color = color
            Next
        End Sub

        Public Overrides Sub CalculateSolution()
            ' Normalizing a clone leaves Fraction as entered, because it is still displayed and
            ' saved.
            Dim myClone As Fraction = CType(Fraction.Clone(), Fraction)
            myClone.Normalize(True)
            Solution.SetValues(myClone.Numerator, myClone.Denominator, myClone.CardinalNumber)
        End Sub

        Public Sub UpdateValues(fraction As Fraction)
            ' Only FractionDisplay is refreshed here; Solution keeps its old value until
            ' CalculateSolution runs.
            If fraction Is Nothing Then Throw New ArgumentNullException("fraction")
            Dim Numerator As Long = fraction.Numerator
            Dim Denominator As Long = fraction.Denominator
            Dim CardinalNumber As Long = fraction.CardinalNumber

            FractionDisplay.SetValues(Numerator, Denominator, CardinalNumber)
        End Sub

        ''' <summary>
        ''' The parts are measured first because the width and height sums below read their sizes.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            FractionDisplay.CalculateDimensions()

            Solution.CalculateDimensions()

            For Each label As XLabel In _labels
                label.CalculateDimensions()
            Next

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' The 2-unit gaps must match those in SetLocationLeft; for example, widths 30, 10 and 20
        ''' give 30+2+10+2+20 = 64, and OuterWidth adds the numbering area to that.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()

            Dim width As Integer

            width += FractionDisplay.Width
            width += 2
            width += _labels("equals").Width
            width += 2
            width += Solution.Width

            InnerWidth = width
            OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' The height comes from FractionDisplay alone, so a taller Solution is not counted.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()

            InnerHeight = FractionDisplay.Height

        End Sub

        ''' <summary>
        ''' Example: with left 100, a numbering width of 20, a display width of 30 and an equals
        ''' width of 10, the display starts at 120, equals at 152 and Solution at 164.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)

            Dim myLeft As Integer = left

            myLeft += ExerciseNumberingAreaWidth

            FractionDisplay.SetHorizontalLeft(myLeft)

            myLeft += FractionDisplay.Width + 2

            _labels("equals").Left = myLeft

            ' don't "simplify" to compound expression!
            myLeft = myLeft + _labels("equals").Width + 2

            Solution.SetHorizontalLeft(myLeft)

            _lines("answerLine").X1 = myLeft
            ' The answer line runs from Solution's left edge to the right edge of the column.
            _lines("answerLine").X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            MyBase.SetLocationTop(top)

            FractionDisplay.SetLocationTop(top)

            Solution.SetLocationTop(top)

            Dim myTop As Integer = top

            ' Centers the equals sign on the display using integer division; a display height of
            ' 40 and a label height of 14 give top + 20 - 7 = top + 13.
            myTop = myTop + FractionDisplay.Height \ 2 - _labels("equals").Height \ 2

            _labels("equals").Top = myTop

            ' Sits one unit below Solution's bottom, so this must come after
            ' Solution.SetLocationTop.
            _lines("answerLine").Y1 = Solution.Top + Solution.Height + 1
            _lines("answerLine").Y2 = Solution.Top + Solution.Height + 1
        End Sub

        ''' <summary>
        ''' Every element moves by the same amount, and each line moves at both ends, so the
        ''' relative layout is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            FractionDisplay.AdjustLocationLeft(leftAdjustment)

            Solution.AdjustLocationLeft(leftAdjustment)


            For Each label As XLabel In _labels
                With label
                    .Left = .Left + leftAdjustment
                End With
            Next

            For Each line As XLine In _lines
                With line
                    .X1 = .X1 + leftAdjustment
                    .X2 = .X2 + leftAdjustment
                End With
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            FractionDisplay.AdjustLocationTop(topAdjustment)

            Solution.AdjustLocationTop(topAdjustment)

            For Each label As XLabel In _labels
                With label
                    .Top = .Top + topAdjustment
                End With
            Next

            For Each line As XLine In _lines
                With line
                    .Y1 = .Y1 + topAdjustment
                    .Y2 = .Y2 + topAdjustment
                End With
            Next
        End Sub

        ''' <summary>
        ''' Returns the wider of the two whole-number parts, and the solution's width on a tie.
        ''' </summary>
        Public Function AcquireMaxWholeNumberWidth() As Integer
            Dim intFirstValue As Integer = FractionDisplay.CardinalNumber.Width
            Dim intSecondValue As Integer = Solution.CardinalNumber.Width

            If intFirstValue > intSecondValue Then
                Return intFirstValue
            Else
                Return intSecondValue
            End If
        End Function

        ''' <summary>
        ''' Returns the wider fraction part, and the display's width on a tie.
        ''' </summary>
        Public Function AcquireMaxFractionWidth() As Integer
            Dim intFirstValue As Integer = FractionDisplay.MaxFractionWidth()
            Dim intSecondValue As Integer = Solution.MaxFractionWidth()

            If intFirstValue < intSecondValue Then
                Return intSecondValue
            Else
                Return intFirstValue
            End If
        End Function

        ''' <summary>
        ''' No answer label adds width to this exercise.
        ''' </summary>
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Only the answer line takes these options.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
            _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Only Solution is recolored, because it is the only key-colored element.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            Solution.SetColor(keyColor)
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' The labels and the answer line below are drawn either way, so the line still shows
            ' when the key is hidden.
            If drawKey Then
                Solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            For Each myLabel As XLabel In _labels
                myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            For Each myLine As XLine In _lines
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

        End Sub

        ''' <summary>
        ''' The solution text comes straight from the Solution label.
        ''' </summary>
        Public Overrides Function AcquireStringSolution() As String

            Return Solution.ToString

        End Function

        ''' <summary>
        ''' When writer is Nothing, nothing is written and Nothing is returned; otherwise only the
        ''' fraction is written inside an "exercise" element, and the labels and lines are not
        ''' saved.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
            Else
                writer.WriteStartElement("exercise")
                writer = Fraction.WriteXml(writer)
                writer.WriteEndElement()
            End If

            Return writer
        End Function

#Region " Methods for Adding Values to Sub-sets of Values "

        ''' <summary>
        ''' Returns True only when the dialog closes with OK, after replacing the fraction and
        ''' recomputing both labels; dimensions and locations are not recalculated here.
        ''' </summary>
        Public Overrides Function Edit() As Boolean

            Using myEditor As New SimplifyingFractionsEditor

            myEditor.GroupBox1.Text = ExerciseNumber.Text
            myEditor.Setup(Fraction)

            Dim result As System.Windows.Forms.DialogResult = myEditor.ShowDialog()

            If result = System.Windows.Forms.DialogResult.OK Then

                Fraction = myEditor.AcquireEditedValues()

                UpdateValues(Fraction)

                CalculateSolution()

                Return True
            Else
                Return False
            End If
            End Using
        End Function

#End Region

#End Region

        ''' <summary>
        ''' MemberwiseClone copies references, so each reference-type member is replaced by its own
        ''' clone, so that the copy shares none of them with the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim exercise As SimplifyingFractionsExercise = CType(Me.MemberwiseClone(), SimplifyingFractionsExercise)

            exercise.Fraction = CType(Me.Fraction.Clone(), Fraction)
            exercise.FractionDisplay = CType(Me.FractionDisplay.Clone(), XFractionLabel)
            exercise.Solution = CType(Me.Solution.Clone(), XFractionLabel)

            exercise._labels = CType(Me._labels.Clone(), XLabelCollection)
            exercise._lines = CType(Me._lines.Clone(), XLineCollection)

            exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

            Return exercise
        End Function

    End Class
#End Region

End Namespace
