' Lays out, colors and draws one percent and decimal conversion exercise: a fraction display with
' a percent sign, an equals sign, and a decimal label. The decimal comes first when the direction
' is reversed. ValueSet holds the values and the PercentToDecimal flag, which decides which side
' is the question and which is the answer. The expected order is CreateStructure to build the
' keyed labels and line, then RefreshStructureFormat for text and fonts, CalculateDimensions to
' measure, SetLocationLeft and SetLocationTop to place, and the Adjust methods to shift
' everything. Edit sends the fraction through PercentDecimalsEditor and pushes the result back
' into the display.
Option Explicit On
Option Strict On
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common

''' <summary>
''' Represents a single exercise for percent/decimal conversion problems.
''' </summary>
Public Class PercentDecimalsExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels are looked up by the string keys given in CreateStructure, so every method here
    ''' depends on those exact keys.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Shows ValueSet.Percent as a whole number with a fraction. It is filled by UpdateValues, not
    ''' by RefreshStructureFormat.
    ''' </summary>
    Private m_fractionDisplay As New XFractionLabel

    ''' <summary>
    ''' The instance created here is replaced by the constructor's argument before any other member
    ''' uses it.
    ''' </summary>
    Friend Property ValueSet As New PercentDecimalsValueSet

    Public Sub New(ByVal valueSet As PercentDecimalsValueSet)
        Me.ValueSet = valueSet
        ' Filling the fraction display here gives it values before any formatting or measuring
        ' call.
        UpdateValues(valueSet.Percent)
    End Sub

    ''' <summary>
    ''' Clearing first means a second call rebuilds the keyed set rather than adding to the previous
    ''' one. The keys "decimal", "equals", "percent" and "answerLine" are read by every layout and
    ''' drawing method.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_lines.Clear()
        m_labels.Clear()

        Dim label As New XLabel
        m_labels.Add(label, "decimal")

        label = New XLabel
        m_labels.Add(label, "equals")

        label = New XLabel
        m_labels.Add(label, "percent")

        'Create lines
        Dim line As New XLine
        m_lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Redefine the visual structure labels and associated fonts.
    ''' </summary>
    ''' <param name="font">The font for the numerator and denominator.</param>
    ''' <param name="reducedFont">The font for the whole number.</param>
    ''' <param name="color">The text color.</param>
    ''' <param name="keyColor">The answer key text color.</param>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        ' The decimal text is recomputed from ValueSet on each refresh, so a solution recalculated
        ' by Edit shows only after this runs again.
        m_labels("decimal").Text = ValueSet.AcquireDecimalSolution()
        m_labels("decimal").Font = font
        m_labels("decimal").Alignment = StringAlignment.Near
        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Alignment = StringAlignment.Center
        m_labels("equals").Color = color
        m_labels("percent").Text = "%"
        m_labels("percent").Font = font
        m_labels("percent").Alignment = StringAlignment.Near

        ' Converting percent to decimal makes the fraction and percent sign the question in the
        ' normal color, with the decimal in the key color. The other direction swaps these roles.
        If ValueSet.PercentToDecimal Then
            m_fractionDisplay.Update(font, reducedFont, color, keyColor)
            m_labels("percent").Color = color
            m_labels("decimal").Color = keyColor
        Else
            m_fractionDisplay.Update(font, reducedFont, keyColor, keyColor)
            m_labels("percent").Color = keyColor
            m_labels("decimal").Color = color
        End If

        For Each line As XLine In m_lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Only the fraction display is updated; the decimal label keeps its text until
    ''' RefreshStructureFormat runs.
    ''' </summary>
    Public Sub UpdateValues(ByVal fraction As Fractions.Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException(NameOf(fraction))
        End If

        Dim numerator As Long = fraction.Numerator
        Dim denominator As Long = fraction.Denominator
        Dim cardinalNumber As Long = fraction.CardinalNumber

        m_fractionDisplay.SetValues(numerator, denominator, cardinalNumber)
    End Sub

    ''' <summary>
    ''' The children are measured first because the inner width and height sums read their Width and
    ''' Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_fractionDisplay.CalculateDimensions()

        For Each label As XLabel In m_labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Calculate the width of the inner portion of an exercise displayed horizontally.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerWidthHorizontal()
        ' The sum is 2 + fraction + 2 + percent + equals + 2 + decimal. For widths 40, 12, 10 and
        ' 30 that gives an InnerWidth of 98, and OuterWidth adds the numbering area to it.
        Dim width As Integer
        width += 2
        width += m_fractionDisplay.Width
        width += 2
        width += m_labels("percent").Width
        width += m_labels("equals").Width
        width += 2
        width += m_labels("decimal").Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Calculates the height of the inner portion of an exercise to be displayed horizontally.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the fraction alone; SetLocationTop centers the single-line labels
        ' inside it.
        InnerHeight = m_fractionDisplay.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Content starts past the exercise numbering area plus a 2-pixel gap.
        Dim incrementedLeft As Integer = left
        incrementedLeft += ExerciseNumberingAreaWidth
        incrementedLeft += 2

        If ValueSet.PercentToDecimal Then
            SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftFractionToDecimal(incrementedLeft As Integer, columnWidth As Integer)
        m_fractionDisplay.SetHorizontalLeft(incrementedLeft)
        ' Subtracting 2 tucks the percent sign against the right edge of the fraction.
        incrementedLeft += m_fractionDisplay.Width - 2
        m_labels("percent").Left = incrementedLeft
        incrementedLeft += m_labels("percent").Width + 2
        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2
        m_labels("decimal").Left = incrementedLeft
        ' The answer line starts under the decimal, which is the answer here. It runs to Me.Left
        ' plus columnWidth, the right edge of the column.
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Me.Left + columnWidth
    End Sub

    Private Sub SetLocationLeftDecimalToFraction(incrementedLeft As Integer, columnWidth As Integer)
        m_labels("decimal").Left = incrementedLeft
        incrementedLeft += m_labels("decimal").Width + 2
        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2
        ' Here the fraction and percent are the answer, so the answer line starts at the
        ' fraction's left edge.
        m_fractionDisplay.SetHorizontalLeft(incrementedLeft)
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Me.Left + columnWidth
        incrementedLeft += m_fractionDisplay.Width - 2
        m_labels("percent").Left = incrementedLeft
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        m_fractionDisplay.SetLocationTop(top)
        ' Labels are centered using the equals label's height for all three. For a fraction 40
        ' high and a label 14 high, labelTop = top + 20 - 7 = top + 13.
        Dim labelTop As Integer = top + (m_fractionDisplay.Height \ 2) - (m_labels("equals").Height \ 2)
        m_labels("equals").Top = labelTop
        m_labels("percent").Top = labelTop
        m_labels("decimal").Top = labelTop
        ' This reads the fraction's Top after SetLocationTop set it, so the line sits along the
        ' bottom of the fraction.
        Dim lineTop As Integer = m_fractionDisplay.Top + m_fractionDisplay.Height
        m_lines("answerLine").Y1 = lineTop
        m_lines("answerLine").Y2 = lineTop
    End Sub

    ''' <summary>
    ''' Every part moves by the same amount, so the layout set by SetLocationLeft keeps its spacing.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        m_fractionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Shifts vertically in the same way, keeping labels centered on the fraction and the line at
    ''' its bottom.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        m_fractionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Updates the appropriate XLine structure component.
    ''' </summary>
    ''' <param name="answerLineOptions">An AnswerLineProperties object, determining the properties of the line.</param>
    ''' <remarks>This subroutine is relevant to all exercise formats/types that use answer lines.</remarks>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Update text color for the answer key.
    ''' </summary>
    ''' <param name="keyColor">The color used in creating an answer key.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the answer side is recolored, matching the color roles chosen in
        ' RefreshStructureFormat.
        If ValueSet.PercentToDecimal Then
            m_labels("decimal").Color = keyColor
        Else
            m_fractionDisplay.SetColor(keyColor)
            m_labels("percent").Color = keyColor
        End If
    End Sub

    Public Overrides Sub Draw(graphics As Graphics,
                              offsetLeft As Integer, offsetTop As Integer,
                              zoom As Single,
                              myStringFormat As StringFormat,
                              drawKey As Boolean,
                              toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom,
                            myStringFormat, drawKey, toPrinter)

        ' The question side is always drawn. The answer side (the decimal, or the fraction with
        ' its percent sign) is drawn only when drawKey is set, which leaves a blank over the
        ' answer line on the worksheet.
        If ValueSet.PercentToDecimal Then
            m_fractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom,
                                   myStringFormat, drawKey, toPrinter)
            If drawKey Then
                m_labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom,
                                         myStringFormat, drawKey, toPrinter)
            End If
        Else
            m_labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom,
                                     myStringFormat, drawKey, toPrinter)
            If drawKey Then
                m_fractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom,
                                        myStringFormat, drawKey, toPrinter)
            End If
        End If

        ' The equals sign belongs to neither side and is drawn in every case.
        m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom,
                                myStringFormat, drawKey, toPrinter)

        ' The percent sign goes with the fraction, so it is hidden on worksheets when the fraction
        ' is the answer.
        If ValueSet.PercentToDecimal Then
            m_labels("percent").Draw(graphics, offsetLeft, offsetTop, zoom,
                                     myStringFormat, drawKey, toPrinter)
        Else
            If drawKey Then
                m_labels("percent").Draw(graphics, offsetLeft, offsetTop, zoom,
                                     myStringFormat, drawKey, toPrinter)
            End If
        End If

        ' Lines are drawn without checking drawKey, so the answer line shows on both worksheet and
        ' key.
        For Each line As XLine In m_lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Build a string solution for use in answer keys.
    ''' </summary>
    ''' <returns>A String containing the solution value.</returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquireStringSolution() As String
        Return ValueSet.AcquireFormattedSolution()
    End Function

    ''' <summary>
    ''' Returns True only when the user confirms. By then the editor's FormClosing check has already
    ''' rejected blank or non-numeric boxes.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New PercentDecimalsEditor
        ' Titles the editor's group box with this exercise's number.
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(ValueSet.Percent)

        Dim result As DialogResult = editor.ShowDialog

        If result = System.Windows.Forms.DialogResult.OK Then
            ' The new fraction replaces the value set's percent, and the solution is recalculated
            ' from it. The display is then refreshed so both the stored values and the fraction
            ' shown agree.
            ValueSet.Percent = editor.AcquireEditedValues()
            ValueSet.CalculateSolution()
            Me.UpdateValues(ValueSet.Percent)
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the visual parts are cloned to let the copy move
        ' on its own. ValueSet is cloned too, so an edit to the copy leaves the original's as it was.
        Dim exerciseClone As PercentDecimalsExercise = DirectCast(Me.MemberwiseClone(), PercentDecimalsExercise)
        exerciseClone.m_fractionDisplay = DirectCast(Me.m_fractionDisplay.Clone, XFractionLabel)
        exerciseClone.m_labels = DirectCast(Me.m_labels.Clone, XLabelCollection)
        exerciseClone.m_lines = DirectCast(Me.m_lines.Clone, XLineCollection)
        exerciseClone.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)
        exerciseClone.ValueSet = DirectCast(Me.ValueSet.Clone, PercentDecimalsValueSet)
        Return exerciseClone
    End Function

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return Nothing
    End Function
End Class
