' Lays out and draws one basic percent exercise as a row of five labels (percent, operator,
' number, equals sign and solution) filled from a PercentBasicValueSet. CreateStructure builds the
' labels, and RefreshStructureFormat sets their text, font and colors and measures them.
' CalculateDimensions then sums their widths, and the location methods place the labels left to
' right in the same order. When drawing, the label that matches the value set's HiddenValue goes
' through DrawHiddenValue, and the same choice picks the answer text for answer sheets. Edit lets
' the user change the percent and number through PercentBasicEditor and recomputes the solution.
Imports System.Drawing.Drawing2D
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.Components

''' <summary>
''' Represents exercise of the form: 5% of 100 = 5
''' </summary>
Public Class PercentBasicExercise
    Inherits Items.Exercise

#Region " Private Variables "
    ''' <summary>
    ''' Labels are looked up by key, and the order they are added in CreateStructure is their
    ''' left-to-right order on the page.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _valueSet As New PercentBasicValueSet
    ''' <summary>
    ''' Color last given to RefreshStructureFormat, reused as the line color when the hidden label
    ''' is drawn.
    ''' </summary>
    Private m_lineColor As System.Drawing.Color
#End Region    ' Private Variables

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal valueSet As PercentBasicValueSet)
        _valueSet = valueSet
    End Sub
#End Region    ' Constructors

    ''' <summary>
    ''' Creates exercise structure.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure run again without adding a second label under the
        ' same key. Every label is right-aligned, so its text sits at the right edge when the
        ' label is widened by the Set...LabelWidth methods.
        _labels.Clear()
        Dim newLabel As XLabel

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        _labels.Add(newLabel, "percent")

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        _labels.Add(newLabel, "operand")

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        _labels.Add(newLabel, "number")

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        _labels.Add(newLabel, "equals")

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        _labels.Add(newLabel, "solution")
    End Sub

    ''' <summary>
    ''' Refreshes exercise formatting.
    ''' </summary>
    ''' <param name="font"></param>
    ''' <param name="color"></param>
    ''' <remarks></remarks>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Must follow CreateStructure, since it only touches labels already in the collection.
        ' Each label's text is read from the value set here, so this also picks up values changed
        ' by Edit.
        m_lineColor = color
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "percent"
                    label.Text = _valueSet.FormattedPercent()
                Case "operand"
                    ' A blank or whitespace-only setting falls back to the built-in symbol;
                    ' otherwise the setting is used as typed, untrimmed.
                    If FormWorkspace.AppSettings.MultiplicationOfFormat.Trim = String.Empty Then
                        label.Text = My.Resources.SymbolOf
                    Else
                        label.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
                    End If
                Case "number"
                    label.Text = _valueSet.FormattedNumericValue()
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    label.Text = _valueSet.FormattedSolution()
            End Select
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            ' Runs after text and font are assigned so it works from the new values rather than
            ' the previous ones.
            label.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Returns the value to be hidden.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AcquireHiddenValue() As Integer
        ' Returns which part is hidden, as the code compared against PercentBasicHiddenValueType
        ' elsewhere, not the hidden number itself.
        Return _valueSet.HiddenValue 'Return the value of the hidden part
    End Function

    ''' <summary>
    ''' Calculates exercise dimensions.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    ''' <summary>
    ''' Calculates inner width for horizontal exercises.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim I As Integer = 0
        Dim w As Integer = 0
        ' Each label contributes its width plus a 2-unit gap, the same step SetLocationLeft uses.
        ' For example, widths 30, 10, 40, 10 and 30 give 120 + 5 * 2 = 130. The outer width then
        ' adds the numbering area in front.
        For I = 0 To _labels.Count - 1
            w += _labels(I).Width
            w += 2
        Next
        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Calculates inner height for horizontal exercises.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        ' Height is taken from the solution label alone, which relies on all labels sharing the
        ' font that RefreshStructureFormat gives them.
        InnerHeight = _labels("solution").Height
    End Sub
    ''' <summary>
    ''' Returns answer label(s) width.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function
    Public Function PercentLabelWidth() As Integer
        Return _labels("percent").Width
    End Function
    Public Function NumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function
    ''' <summary>
    ''' Sets answer label(s) width.
    ''' </summary>
    ''' <param name="width"></param>
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        ' These setters overwrite the width the label was measured at. Dimensions and positions
        ' computed earlier are not updated here.
        _labels("solution").Width = width
    End Sub
    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        _labels("percent").Width = width
    End Sub
    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        _labels("number").Width = width
    End Sub

#Region " Location "
    ''' <summary>
    ''' Sets exercise left.
    ''' </summary>
    ''' <param name="left"></param>
    ''' <param name="columnWidth"></param>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Labels start after the exercise-number area, and each next label starts its
        ' predecessor's width plus 2 further right, so a label's left depends on every width
        ' before it.
        left += ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = left
            left += label.Width + 2
        Next
    End Sub
    ''' <summary>
    ''' Sets exercise top.
    ''' </summary>
    ''' <param name="top"></param>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As XLabel In _labels
            ' Labels take Me.Top, which the base call has just set, so the base call has to come
            ' first.
            label.Top = Me.Top
        Next
    End Sub
#End Region    ' Location

    ''' <summary>
    ''' Applies a key color change.
    ''' </summary>
    ''' <param name="keyColor"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each label As XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

#Region " Answer Line "
    ''' <summary>
    ''' Sets answer line usage.
    ''' </summary>
    ''' <param name="answerLineOptions"></param>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each label As XLabel In _labels
            Select Case label.Key
                ' Only the three value labels, the ones that can be hidden, get answer-line
                ' options; the operator and equals labels are left unchanged.
                Case "solution", "percent", "number"
                    label.AnswerLineOptions = answerLineOptions
                Case Else
                    'do nothing
            End Select
        Next
    End Sub
#End Region    ' Answer Line

    ''' <summary>
    ''' Allows the exercise to be edited.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Edit() As Boolean
        ' Using disposes the dialog on every return path.
        Using myEditor As New PercentBasicEditor
        myEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        myEditor.TextBox1.Text = _valueSet.Percent
        myEditor.TextBox2.Text = _valueSet.NumericValue
        Dim result As DialogResult = myEditor.ShowDialog()
        If result = DialogResult.OK Then
            ' On OK the editor has already checked that both boxes parse as integers. The values
            ' are copied, Solution is recomputed, and True tells the caller something changed.
            ' Labels keep their old text until RefreshStructureFormat runs again.
            If myEditor.TextBox1.Text <> String.Empty Then
                _valueSet.Percent = myEditor.TextBox1.Text
                _valueSet.NumericValue = myEditor.TextBox2.Text
                _valueSet.CalculateSolution()
                Return True
            End If
        End If
        Return False
        End Using
    End Function
    ''' <summary>
    ''' Returns string representation of the solution.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Used when generating answer sheets.</remarks>
    Public Overrides Function AcquireStringSolution() As String
        ' Returns the formatted text of whichever part is hidden, matching what Draw hides; an
        ' unknown code gives an empty string.
        Select Case _valueSet.HiddenValue
            Case Enumerations.PercentBasicHiddenValueType.Percent
                Return _valueSet.FormattedPercent()
            Case Enumerations.PercentBasicHiddenValueType.Number
                Return _valueSet.FormattedNumericValue()
            Case Enumerations.PercentBasicHiddenValueType.Answer
                Return _valueSet.FormattedSolution()
            Case Else
                Return String.Empty
        End Select
    End Function

#Region " Adjust Location "
    ''' <summary>
    ''' Adjusts exercise left position.
    ''' </summary>
    ''' <param name="leftAdjustment"></param>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Shifts every label by the same amount as the exercise, keeping their spacing.
        For Each label In _labels
            label.Left += leftAdjustment
        Next
    End Sub
    ''' <summary>
    ''' Adjusts exercise top position.
    ''' </summary>
    ''' <param name="topAdjustment"></param>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label In _labels
            label.Top += topAdjustment
        Next
    End Sub
#End Region    ' Adjust Location

    ''' <summary>
    ''' Clones object.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the value set, label collection and exercise
        ' number are replaced with clones and the copy does not share these objects with the
        ' original.
        Dim newExercise As PercentBasicExercise = MemberwiseClone()
        newExercise._valueSet = _valueSet.Clone()
        newExercise._labels = _labels.Clone()
        newExercise.ExerciseNumber = ExerciseNumber.Clone
        Return newExercise
    End Function

#Region " Draw "
    ''' <summary>
    ''' Draws the exercise.
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="offsetLeft"></param>
    ''' <param name="offsetTop"></param>
    ''' <param name="drawKey"></param>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The number is drawn first, then each label. If HiddenValue matches no case, the key
        ' stays empty and every label is drawn normally.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Dim hiddenValue As String = String.Empty
        Select Case _valueSet.HiddenValue
            Case Enumerations.PercentBasicHiddenValueType.Percent
                hiddenValue = "percent"
            Case Enumerations.PercentBasicHiddenValueType.Number
                hiddenValue = "number"
            Case Enumerations.PercentBasicHiddenValueType.Answer
                hiddenValue = "solution"
        End Select
        For Each label In _labels
            If label.Key = hiddenValue Then
                ' The hidden label gets the value set's HiddenValueStyle and the color saved by
                ' RefreshStructureFormat.
                label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, _valueSet.HiddenValueStyle, drawKey, m_lineColor, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub
#End Region    ' Draw

#Region " Wrtie XML "
    ''' <summary>
    ''' Writes the object to XML.
    ''' </summary>
    ''' <param name="writer"></param>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function
#End Region    ' Write XML

End Class
