' Lays out one associative-property exercise as a single row of labels, such as (a + b) + c = a +
' (b + c), with two of the six numbers marked as answers and underlined. The
' AssociativePropertyValueSet given to the constructor holds the numbers, the operation, the
' parenthesis positions and the answer choices, and every method reads it. CreateStructure must
' run first to build the labels and lines. RefreshStructureFormat then fills in text, fonts and
' answer keys, CalculateDimensions measures the row, and SetLocationLeft and SetLocationTop
' position it. Edit changes the numbers through a dialog, and Clone gives the copy its own value
' set.
Imports ZallaLor.MathResourceStudio7.Components
Imports System.Globalization

Public Class AssociativePropertyExercise
    Inherits GeneralExercise
#Region "Fields"
    ''' <summary>
    ''' Starts as a new value set, but the constructor replaces it with the caller's object, so the
    ''' exercise and the caller refer to the same value set until Clone separates them.
    ''' </summary>
    Private _valueSet As New AssociativePropertyValueSet
#End Region

#Region "Properties"

    Friend Property ValueSet() As AssociativePropertyValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As AssociativePropertyValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

    Public Sub New(ByVal myValueSet As AssociativePropertyValueSet)
        ValueSet = myValueSet
    End Sub


    ''' <summary>
    ''' Rebuilds the label list in left-to-right display order, and later layout code walks Labels
    ''' in the order added here. Parens1Visible and Parens2Visible place each pair of parentheses: 0
    ''' puts the opening one before the first value and the closing one after the second value, 1
    ''' puts the opening one after the first operator and the closing one after the third value, and
    ''' any other number adds none. Tag1 records each value label's own key so it can be restored
    ''' once the key becomes "answer".
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Labels.Clear()
        Lines.Clear()
        'value 1
        If ValueSet.Parens1Visible = 0 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren1left")
        End If
        Dim label1 As New XLabel
        label1.Alignment = StringAlignment.Near
        label1.Tag1 = "value1"
        Labels.Add(label1, "value1")
        'operand
        Dim label100 As New XLabel
        label100.Alignment = StringAlignment.Near
        Labels.Add(label100, "operand")
        If ValueSet.Parens1Visible = 1 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren1left")
        End If
        'value 2
        Dim label2 As New XLabel
        label2.Alignment = StringAlignment.Near
        label2.Tag1 = "value2"
        Labels.Add(label2, "value2")
        If ValueSet.Parens1Visible = 0 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren1right")
        End If
        'operand
        Dim label101 As New XLabel
        label101.Alignment = StringAlignment.Near
        Labels.Add(label101, "operand")
        'value 3
        Dim label3 As New XLabel
        label3.Alignment = StringAlignment.Near
        label3.Tag1 = "value3"
        Labels.Add(label3, "value3")
        If ValueSet.Parens1Visible = 1 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren1right")
        End If
        'equals sign
        Dim label102 As New XLabel
        label102.Alignment = StringAlignment.Near
        Labels.Add(label102, "equals")
        'value 4
        If ValueSet.Parens2Visible = 0 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren2left")
        End If
        Dim label4 As New XLabel
        label4.Alignment = StringAlignment.Near
        label4.Tag1 = "value4"
        Labels.Add(label4, "value4")
        'operand
        Dim label103 As New XLabel
        label103.Alignment = StringAlignment.Near
        Labels.Add(label103, "operand")
        If ValueSet.Parens2Visible = 1 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren2left")
        End If
        'value 5
        Dim label5 As New XLabel
        label5.Alignment = StringAlignment.Near
        label5.Tag1 = "value5"
        Labels.Add(label5, "value5")
        If ValueSet.Parens2Visible = 0 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren2right")
        End If
        'operand
        Dim label104 As New XLabel
        label104.Alignment = StringAlignment.Near
        Labels.Add(label104, "operand")
        'value 6
        Dim label6 As New XLabel
        label6.Alignment = StringAlignment.Near
        label6.Tag1 = "value6"
        Labels.Add(label6, "value6")
        If ValueSet.Parens2Visible = 1 Then
            Dim label0 As New XLabel
            label0.Alignment = StringAlignment.Near
            Labels.Add(label0, "paren2right")
        End If
        'two answer lines
        Dim line1 As New XLine
        Lines.Add(line1, "answerLine1")
        Dim line2 As New XLine
        Lines.Add(line2, "answerLine2")
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim label As XLabel
        Dim oper As String
        ' Operation 0 gives the addition symbol and every other number gives multiplication; the
        ' same symbol fills all three operator labels.
        If ValueSet.Operation = 0 Then
            oper = My.Resources.SymbolAddition
        Else
            oper = My.Resources.SymbolMultiplication
        End If
        'convert existing answer keys back to their value keys.
        For Each label In Labels
            ' Labels marked as answers by an earlier call lost their value key, so restoring it
            ' from Tag1 lets the Select below set their text again and lets the answer choice move
            ' to another value.
            If label.Key = "answer" Then label.Key = label.Tag1
        Next
        'adjust labels
        For Each label In Labels
            Select Case label.Key
                Case "value1"
                    label.Text = CStr(ValueSet.Value1)
                Case "value2"
                    label.Text = CStr(ValueSet.Value2)
                Case "value3"
                    label.Text = CStr(ValueSet.Value3)
                Case "value4"
                    label.Text = CStr(ValueSet.Value4)
                Case "value5"
                    label.Text = CStr(ValueSet.Value5)
                Case "value6"
                    label.Text = CStr(ValueSet.Value6)
                Case "operand"
                    label.Text = oper
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "paren1left", "paren2left"
                    label.Text = "("
                Case "paren1right", "paren2right"
                    label.Text = ")"
            End Select
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            label.CalculateDimensions()
        Next
        'adjust key
        Select Case ValueSet.Answer1
            Case 0
                Labels("value1").Color = keyColor
                Labels("value1").Key = "answer"
            Case 1
                Labels("value2").Color = keyColor
                Labels("value2").Key = "answer"
            Case 2
                Labels("value3").Color = keyColor
                Labels("value3").Key = "answer"
        End Select
        Select Case ValueSet.Answer2
            Case 3
                Labels("value4").Color = keyColor
                Labels("value4").Key = "answer"
            Case 4
                Labels("value5").Color = keyColor
                Labels("value5").Key = "answer"
            Case 5
                Labels("value6").Color = keyColor
                Labels("value6").Key = "answer"
        End Select
        'set color of line
        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i, width, subWidth As Integer
        ' Each label adds its width plus a 2-pixel gap, matching the spacing in SetLocationLeft.
        ' For example, three labels 10 wide give 36, an InnerWidth of 38 and an OuterWidth of 36
        ' plus the numbering area.
        For i = 0 To Labels.Count - 1
            subWidth = Labels(i).Width
            width += subWidth
            width += 2
        Next
        InnerWidth = width + 2
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim i, maxHeight As Integer
        For i = 0 To Labels.Count - 1
            ' All labels share one top edge, so the row's height is that of the tallest label;
            ' with no labels it stays 0.
            If Labels(i).Height > maxHeight Then maxHeight = Labels(i).Height
        Next
        InnerHeight = maxHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
        'exercise number position (to right of exercise number numbering area)
        ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width

        'preset coordinates
        Dim columnLeft As Integer = left + ExerciseNumberingAreaWidth
        ' Counts the answer labels found so far, so the first one goes to answerLine1 and the
        ' second to answerLine2.
        Dim answerLineCount As Integer

        'labels and line
        Dim label As XLabel
        ' Places labels left to right, starting after the numbering area, with the same 2-pixel
        ' gap the width calculation assumes.
        For Each label In Labels
            label.Left = columnLeft
            columnLeft += label.Width + 2
        Next

        For Each label In Labels
            ' Left-side values come before right-side ones in Labels, so when both answers are
            ' set, answerLine1 lands under the Answer1 label and answerLine2 under the Answer2
            ' label.
            If label.Key = "answer" Then
                If answerLineCount = 0 Then
                    'set coordinates of lines relative to two answers
                    Lines("answerLine1").X1 = label.Left
                    Lines("answerLine1").X2 = label.Left + label.Width
                    answerLineCount += 1
                Else
                    Lines("answerLine2").X1 = label.Left
                    Lines("answerLine2").X2 = label.Left + label.Width
                    Exit For
                End If
            End If
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' After the first loop this variable still holds the last label in the row, and that
        ' label's bottom sets the height of both answer lines.
        Dim label As XLabel = Nothing

        For Each label In Labels
            label.Top = Me.Top
        Next
        ' Both lines are drawn flat at the bottom edge of the last label, which has the same top
        ' as every answer label.
        For Each xline As XLine In Lines
            xline.Y1 = label.Top + label.Height
            xline.Y2 = xline.Y1
        Next
    End Sub

    Public Overrides Function AcquireStringSolution() As String
        Dim result As String = String.Empty
        ' Builds the answer text from the same Answer1 and Answer2 choices as the keyed labels,
        ' formatted for the current culture. For example, Answer1 = 1 with Value2 = 3 and Answer2
        ' = 4 with Value5 = 7 gives "3, 7". An out-of-range choice leaves its part empty, but the
        ' separator is still added.
        Select Case ValueSet.Answer1
            Case 0
                result = ValueSet.Value1.ToString(CultureInfo.CurrentCulture)
            Case 1
                result = ValueSet.Value2.ToString(CultureInfo.CurrentCulture)
            Case 2
                result = ValueSet.Value3.ToString(CultureInfo.CurrentCulture)
        End Select
        result &= ", "
        Select Case ValueSet.Answer2
            Case 3
                result &= ValueSet.Value4.ToString(CultureInfo.CurrentCulture)
            Case 4
                result &= ValueSet.Value5.ToString(CultureInfo.CurrentCulture)
            Case 5
                result &= ValueSet.Value6.ToString(CultureInfo.CurrentCulture)
        End Select
        Return result
    End Function

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Dim label As XLabel
        For Each label In Labels
            ' Only labels currently keyed as answers change colour, so RefreshStructureFormat must
            ' have run before any label is affected.
            If label.Key = "answer" Then label.Color = keyColor
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editDialog As New AssociativePropertyEditor

        'Copy existing values to display control
        editDialog.GroupBox1.Text = ExerciseNumber.Text
        ' Only the three left-side values can be edited; the right side is rebuilt from them after
        ' OK.
        editDialog.TextBox1.Text = CStr(ValueSet.Value1)
        editDialog.TextBox2.Text = CStr(ValueSet.Value2)
        editDialog.TextBox3.Text = CStr(ValueSet.Value3)
        'display and handle result
        Dim displayResult As DialogResult = editDialog.ShowDialog

        'return result based on user choice in display control
        If displayResult = Windows.Forms.DialogResult.OK Then
            ' Only the first box is checked for an empty entry, and an empty first box is handled
            ' like Cancel, returning False.
            If Not editDialog.TextBox1.Text = String.Empty Then
                'Assign the new values.
                ValueSet.Value1 = CInt(editDialog.TextBox1.Text)
                ValueSet.Value2 = CInt(editDialog.TextBox2.Text)
                ValueSet.Value3 = CInt(editDialog.TextBox3.Text)
                'assign answers in accordance with the answer choice
                If ValueSet.Answer1 = 0 Then
                    ValueSet.Value4 = CInt(editDialog.TextBox2.Text)
                    ValueSet.Value5 = CInt(editDialog.TextBox3.Text)
                    ValueSet.Value6 = CInt(editDialog.TextBox1.Text)
                Else
                    ValueSet.Value4 = CInt(editDialog.TextBox3.Text)
                    ValueSet.Value5 = CInt(editDialog.TextBox2.Text)
                    ValueSet.Value6 = CInt(editDialog.TextBox1.Text)
                End If
                'finally return
                Return True
            End If
        End If
        ' Reached on Cancel or on an empty first box, with the value set unchanged; returning from
        ' inside Using still disposes the dialog.
        Return False
        End Using
    End Function

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return writer
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the _valueSet reference, so the clone is given its own value set.
        Dim newObj As AssociativePropertyExercise = DirectCast(MyBase.MemberwiseClone(), AssociativePropertyExercise)
        newObj.ValueSet = DirectCast(ValueSet.Clone, AssociativePropertyValueSet)
        newObj = DirectCast(MyBase.Clone(newObj), AssociativePropertyExercise)
        Return newObj
    End Function

End Class
