' Lays out and draws one "percent of number equals solution" exercise as five right-aligned labels
' whose text comes from a PercentAdvancedValueSet. CreateStructure must run first to build the
' labels, and RefreshStructureFormat then fills in their text and format and measures them.
' CalculateDimensions and the SetLocation methods then size the labels and place them left to
' right after the numbering area. Draw renders the label chosen by the value set's HiddenValue
' through DrawHiddenValue, in the color saved by RefreshStructureFormat. Edit changes the inputs
' through PercentAdvancedEditor and recomputes the solution.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml

Public Class PercentAdvancedExercise
    Inherits Exercise

    Private _labels As XLabelCollection = New XLabelCollection
    ''' <summary>
    ''' Replaced by the constructor's argument, so the exercise reads and changes the caller's value
    ''' set object rather than a copy.
    ''' </summary>
    Private _valueSet As PercentAdvancedValueSet = New PercentAdvancedValueSet
    Private m_lineColor As Color                  ' color to print the unknown line with ("hidden value")

    Public Sub New(ByVal valueSet As PercentAdvancedValueSet)

        ' default set
        _valueSet = valueSet

    End Sub

    Public Function AcquireHiddenValue() As Integer

        Return _valueSet.HiddenValue

    End Function

    Public Overrides Sub CreateStructure()

        ' clear out the structure
        _labels.Clear()

        ' create the new structure
        Dim xl As XLabel

        ' The keys given here must match the literal keys used by RefreshStructureFormat,
        ' SetAnswerLineOptions, Draw and the width accessors.
        xl = New XLabel
        xl.Alignment = StringAlignment.Far
        _labels.Add(xl, "percent")

        xl = New XLabel
        xl.Alignment = StringAlignment.Far
        _labels.Add(xl, "operand")

        xl = New XLabel
        xl.Alignment = StringAlignment.Far
        _labels.Add(xl, "number")

        xl = New XLabel
        xl.Alignment = StringAlignment.Far
        _labels.Add(xl, "equals")

        xl = New XLabel
        xl.Alignment = StringAlignment.Far
        _labels.Add(xl, "solution")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' Saved for Draw, which passes it to DrawHiddenValue for the hidden label.
        m_lineColor = color

        For Each xl As XLabel In _labels

            Select Case xl.Key
                Case "percent"
                    xl.Text = _valueSet.AcquireFormattedPercent()
                Case "operand"

                    ' get multiplication symbol (assume of)
                    If FormWorkspace.AppSettings.MultiplicationOfFormat.Trim <> String.Empty Then
                        xl.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
                    Else
                        xl.Text = My.Resources.SymbolOf
                    End If

                Case "number"
                    xl.Text = _valueSet.AcquireFormattedNumericValue()
                Case "equals"
                    xl.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    xl.Text = _valueSet.AcquireFormattedSolution()
                Case Else

            End Select

            ' update the format
            xl.Font = font
            xl.Color = color
            xl.KeyColor = keyColor

            ' recalculate all the widths
            xl.CalculateDimensions()

        Next

    End Sub

    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim i As Integer = 0

        Dim iMaxWidth As Integer = 0

        ' Sums the label widths plus a 2-pixel gap after each, matching SetLocationLeft's spacing;
        ' e.g. widths 30, 10, 40, 10 and 50 give 140 + 5 × 2 = 150, and OuterWidth then adds the
        ' numbering area.
        For i = 0 To _labels.Count - 1
            iMaxWidth += _labels(i).Width
            iMaxWidth += 2
        Next

        InnerWidth = iMaxWidth
        OuterWidth = iMaxWidth + ExerciseNumberingAreaWidth

    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Only the solution label's height is used; RefreshStructureFormat gives every label the
        ' same font.
        InnerHeight = _labels("solution").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function AcquirePercentLabelWidth() As Integer
        Return _labels("percent").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function

    ''' <summary>
    ''' The width setters override measured widths; new widths affect positions on the next
    ''' SetLocationLeft and InnerWidth on the next CalculateDimensions.
    ''' </summary>
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        _labels("solution").Width = width
    End Sub

    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        _labels("percent").Width = width
    End Sub

    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        _labels("number").Width = width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels start past the exercise numbering area, and each is placed 2 pixels after the
        ' previous label's right edge.
        Dim runningLeft As Integer = left + ExerciseNumberingAreaWidth

        For Each xl As XLabel In _labels
            xl.Left = runningLeft
            runningLeft += xl.Width + 2
        Next

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        For Each xl As XLabel In _labels
            ' Every label takes the exercise's Top as read after the base call, so the whole row
            ' shares one top edge.
            xl.Top = Me.Top
        Next

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        For Each xl As XLabel In _labels
            xl.KeyColor = keyColor
        Next

    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

        For Each xl As XLabel In _labels

            Select Case xl.Key
                ' Answer line options go only to the three labels Draw can hide; the operand and
                ' equals labels never receive them.
                Case "solution", "percent", "number"
                    xl.AnswerLineOptions = answerLineOptions
                Case Else
            End Select

        Next

    End Sub

    Public Overrides Function Edit() As Boolean

        Using myEditor As New PercentAdvancedEditor

        myEditor.GroupBox1.Text = ExerciseNumber.Text
        ' CStr here and CDec below both use the current culture, as does the editor's
        ' Decimal.TryParse check, so the values round-trip through the dialog.
        myEditor.TextBox1.Text = CStr(_valueSet.Percent)
        myEditor.TextBox2.Text = CStr(_valueSet.Number)

        Dim myResult As DialogResult = myEditor.ShowDialog()

        If myResult = DialogResult.OK Then
            ' On OK the editor's closing check has already parsed both boxes; the solution is then
            ' recomputed from the new inputs, and True reports a change.
            If myEditor.TextBox1.Text <> String.Empty Then
                _valueSet.Percent = CDec(myEditor.TextBox1.Text)
                _valueSet.Number = CDec(myEditor.TextBox2.Text)
                _valueSet.CalculateSolution()
                Return True
            Else
                Return False
            End If
        End If

        Return False
        End Using
    End Function

    Public Overrides Function AcquireStringSolution() As String
        ' Returns the formatted text of whichever value is hidden; an unknown code gives an empty
        ' string.
        Select Case _valueSet.HiddenValue
            Case Enumerations.PercentAdvancedHiddenValueType.Percent
                Return _valueSet.AcquireFormattedPercent
            Case Enumerations.PercentAdvancedHiddenValueType.Number
                Return _valueSet.AcquireFormattedNumericValue
            Case Enumerations.PercentAdvancedHiddenValueType.Answer
                Return _valueSet.AcquireFormattedSolution
            Case Else
                Return String.Empty
        End Select
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each xl As XLabel In _labels
            ' Shifts every label by the same amount, so the spacing set by SetLocationLeft is
            ' kept.
            xl.Left = xl.Left + leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each xl As XLabel In _labels
            xl.Top = xl.Top + topAdjustment
        Next

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone alone would leave the copy sharing the value set, the label collection
        ' and the exercise number label, so each of these is cloned in turn; m_lineColor is a
        ' Color value and is copied directly.
        Dim myDeepCopy As PercentAdvancedExercise = CType(Me.MemberwiseClone, PercentAdvancedExercise)

        'value set
        myDeepCopy._valueSet = CType(_valueSet.Clone(), PercentAdvancedValueSet)

        'labels
        myDeepCopy._labels = CType(_labels.Clone(), Components.XLabelCollection)

        'exercise number
        myDeepCopy.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), Components.XLabel)

        Return myDeepCopy
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' draw the exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Dim hiddenEntity As String = String.Empty

        ' An unknown HiddenValue leaves hiddenEntity empty, which matches none of the five keys,
        ' so every label is drawn normally.
        Select Case _valueSet.HiddenValue
            Case Enumerations.PercentAdvancedHiddenValueType.Percent
                hiddenEntity = "percent"
            Case Enumerations.PercentAdvancedHiddenValueType.Number
                hiddenEntity = "number"
            Case Enumerations.PercentAdvancedHiddenValueType.Answer
                hiddenEntity = "solution"
        End Select

        For Each xl As XLabel In _labels
            If xl.Key = hiddenEntity Then
                xl.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, _valueSet.HiddenValueStyle, drawKey, Me.m_lineColor, toPrinter)
            Else
                xl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

End Class
