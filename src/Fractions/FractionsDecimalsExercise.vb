' Lays out and draws one fraction–decimal equivalence: a fraction display, an equivalence symbol
' and a decimal label in a row, with an answer line under the answer side.
' ValueSet.FractionToDecimal chooses the direction. It sets the left-to-right order, which side
' gets the key colour and which side is drawn only when the key is shown. The usual call order is
' CreateStructure, RefreshStructureFormat, CalculateDimensions, then SetLocationLeft and
' SetLocationTop, with the Adjust methods shifting placed parts afterwards. Edit replaces the
' fraction through a modal editor and reloads the display.
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties
Namespace Fractions
Public Class FractionsDecimalsExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels and the line are found by key ("decimal", "equals", "answerLine"), so every lookup
    ''' elsewhere depends on CreateStructure having added them.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection

    Friend Property ValueSet As New FractionsDecimalsValueSet

    ''' <summary>
    ''' Only loads the fraction into the display; the collections stay empty until CreateStructure
    ''' runs.
    ''' </summary>
    Public Sub New(valueSet As FractionsDecimalsValueSet)
        Me.ValueSet = valueSet
        UpdateValues(valueSet.Fraction)
    End Sub

#Region "DisplayItems"
    ''' <summary>
    ''' Kept outside the collections, so each layout, adjust and draw method must handle it
    ''' separately.
    ''' </summary>
    Private FractionDisplay As New XFractionLabel

#End Region

    Public Overrides Sub CreateStructure()

        ' Clearing first lets this run again without adding duplicate keys.
        _lines.Clear()
        _labels.Clear()

        Dim label As New XLabel
        _labels.Add(label, "decimal")
        label = New XLabel
        _labels.Add(label, "equals")

        Dim line As New XLine()
        _lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' In fraction-to-decimal mode the fraction gets color and the decimal label gets keyColor. In
    ''' the other mode the fraction gets keyColor for both colour arguments and the decimal gets
    ''' color, so the answer side carries the key colour.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)

        If ValueSet.FractionToDecimal Then
            FractionDisplay.Update(font, reducedFont, color, keyColor)
        Else
            FractionDisplay.Update(font, reducedFont, keyColor, keyColor)
        End If

        _labels("decimal").Text = ValueSet.AcquireFormattedDecimal()
        _labels("decimal").Font = font
        _labels("decimal").Alignment = StringAlignment.Near
        If ValueSet.FractionToDecimal Then
            _labels("decimal").Color = keyColor
        Else
            _labels("decimal").Color = color
        End If
        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        ' Lines get the plain colour here; SetAnswerLineOptions sets the answer line's own colour
        ' when it runs.
        For Each line In _lines
            line.Color = color
        Next

    End Sub

    Public Sub UpdateValues(fraction As Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException(NameOf(fraction))
        End If
        ' Fraction parts are widened to Long before they are passed to the display.
        Dim ni As Long = fraction.Numerator
        Dim di As Long = fraction.Denominator
        Dim wi As Long = fraction.CardinalNumber
        FractionDisplay.SetValues(ni, di, wi)
    End Sub

    ''' <summary>
    ''' Each part is measured before the totals, because the width and height sums read those sizes.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        FractionDisplay.CalculateDimensions()
        For Each label In _labels
            label.CalculateDimensions()
        Next
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer
        ' Adds a 2-unit gap before each of the three parts. For example, fraction 30 + equals 10 +
        ' decimal 40 gives 2+30+2+10+2+40 = 86, and the outer width adds the numbering area.
        totalWidth += 2
        totalWidth += FractionDisplay.Width
        totalWidth += 2
        totalWidth += _labels("equals").Width
        totalWidth += 2
        totalWidth += _labels("decimal").Width
        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub


    Private Sub CalculateInnerHeightHorizontal()
        ' Only the fraction sets the height; the labels are centred inside it by SetLocationTop.
        InnerHeight = FractionDisplay.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim incrementedLeft As Integer = left
        ' Skips the numbering area and the first 2-unit gap, matching the leading gap counted in
        ' the width sum.
        incrementedLeft += ExerciseNumberingAreaWidth
        incrementedLeft += 2
        If ValueSet.FractionToDecimal Then
            SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Places fraction, then equals, then decimal. The answer line starts under the decimal and
    ''' runs to the column's right edge, Left + columnWidth.
    ''' </summary>
    Private Sub SetLocationLeftFractionToDecimal(incrementedLeft As Integer, columnWidth As Integer)

        FractionDisplay.SetHorizontalLeft(incrementedLeft)
        incrementedLeft += FractionDisplay.Width + 2
        _labels("equals").Left = incrementedLeft
        incrementedLeft += _labels("equals").Width + 2
        _labels("decimal").Left = incrementedLeft
        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth

    End Sub

    ''' <summary>
    ''' Reverses the order to decimal, equals, fraction, so the answer line starts under the
    ''' fraction instead.
    ''' </summary>
    Private Sub SetLocationLeftDecimalToFraction(incrementedLeft As Integer, columnWidth As Integer)

        _labels("decimal").Left = incrementedLeft
        incrementedLeft += _labels("decimal").Width + 2
        _labels("equals").Left = incrementedLeft
        incrementedLeft += _labels("equals").Width + 2
        FractionDisplay.SetHorizontalLeft(incrementedLeft)
        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        FractionDisplay.SetLocationTop(top)
        ' Centres both labels on the fraction using the equals label's height. For example, top
        ' 100, fraction height 40 and label height 16 give y = 100 + 20 − 8 = 112.
        Dim y As Integer = top + (FractionDisplay.Height \ 2) - (_labels("equals").Height \ 2)
        _labels("equals").Top = y
        _labels("decimal").Top = y
        ' The answer line is horizontal at the fraction's bottom edge in both modes.
        _lines("answerLine").Y1 = FractionDisplay.Top + FractionDisplay.Height
        _lines("answerLine").Y2 = FractionDisplay.Top + FractionDisplay.Height
    End Sub

    ''' <summary>
    ''' Moves every part by the same amount, keeping relative positions without repeating the
    ''' layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        FractionDisplay.AdjustLocationLeft(leftAdjustment)
        For Each label In _labels
            label.Left += leftAdjustment
        Next
        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        FractionDisplay.AdjustLocationTop(topAdjustment)
        For Each label In _labels
            label.Top += topAdjustment
        Next
        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the answer side takes the new key colour, matching the split made in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        If ValueSet.FractionToDecimal Then
            _labels("decimal").Color = keyColor
        Else
            FractionDisplay.SetColor(keyColor)
        End If
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The question side is always drawn; the answer side is drawn only when drawKey is set.
        ' The equivalence symbol and lines are drawn in every case.
        If ValueSet.FractionToDecimal Then
            FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Else
            _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each line In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function AcquireStringSolution() As String
        Return ValueSet.AcquireFormattedSolution()
    End Function

    Public Overrides Function Edit() As Boolean

        ' The Using block disposes the editor once the dialog has returned.
        Using editor As New FractionsDecimalsEditor()
        editor.GroupBox1.Text = ExerciseNumber.Text
        ' Setup throws if ValueSet.Fraction is Nothing.
        editor.Setup(ValueSet.Fraction)
        Dim dr As DialogResult = editor.ShowDialog()

        ' On OK, the editor's closing check has already rejected a blank or zero numerator or
        ' denominator.
        If dr = DialogResult.OK Then
            ' A blank whole-number box comes back as 0. The solution is then recalculated from the
            ' new fraction before the display reloads it, and True is returned only in this case.
            ValueSet.Fraction = editor.AcquireEditedValues()
            ValueSet.CalculateSolution()
            UpdateValues(ValueSet.Fraction)
            Return True
        Else
            Return False
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object

        ' The display parts are cloned so that the copy lays out on its own. ValueSet is cloned
        ' too, so an edit to the copy leaves the original's as it was.
        Dim newExercise = CType(Me.MemberwiseClone(), FractionsDecimalsExercise)
        newExercise.FractionDisplay = CType(Me.FractionDisplay.Clone(), XFractionLabel)
        newExercise._labels = CType(Me._labels.Clone(), XLabelCollection)
        newExercise._lines = CType(Me._lines.Clone(), XLineCollection)
        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        newExercise.ValueSet = CType(Me.ValueSet.Clone(), FractionsDecimalsValueSet)
        Return newExercise

    End Function

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

End Class
End Namespace
