''' <summary>
''' Lays out and edits a one-line commutative-law exercise such as a + b = b + a, where one of the
''' four numbers is hidden as the answer. CreateStructure builds seven keyed labels and one answer
''' line. RefreshStructureFormat then fills their text from the shared value set and re-keys the
''' chosen answer label as "answer". CalculateDimensions and the SetLocation methods place
''' everything from those measured sizes. Every method that looks up Labels("answer") depends on
''' RefreshStructureFormat having run first with Answer1 in the range 0 to 3.
''' </summary>
Public Class CommutativePropertyExercise
    Inherits GeneralExercise

#Region " Private Variables "

    ''' <summary>
    ''' Holds the numbers, the operation and the answer position. Clone gives each copy its own
    ''' instance of it.
    ''' </summary>
    Private _valueSet As New CommutativePropertyValueSet

#End Region

#Region " Properties "

    Friend Property ValueSet() As CommutativePropertyValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As CommutativePropertyValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region " New "

    Public Sub New(myValueSet As CommutativePropertyValueSet)
        ValueSet = myValueSet
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub CreateStructure()
        Dim lbl As Components.XLabel

        ' Clearing first lets CreateStructure be called again without duplicating labels or the
        ' answer line.
        Labels.Clear()
        Lines.Clear()

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        ' Tag1 keeps the label's original key, so RefreshStructureFormat can restore it after the
        ' label has been re-keyed as "answer". The operand and equals labels get no Tag1 because
        ' they are never the answer.
        lbl.Tag1 = "value1"
        Labels.Add(lbl, "value1")

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        Labels.Add(lbl, "operand")

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        lbl.Tag1 = "value2"
        Labels.Add(lbl, "value2")

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        Labels.Add(lbl, "equals")

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        lbl.Tag1 = "value3"
        Labels.Add(lbl, "value3")

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        ' Both operator labels share the key "operand", and both receive the same symbol in
        ' RefreshStructureFormat.
        Labels.Add(lbl, "operand")

        lbl = New Components.XLabel
        lbl.Alignment = StringAlignment.Near
        lbl.Tag1 = "value4"
        Labels.Add(lbl, "value4")

        Dim ln As New Components.XLine
        Lines.Add(ln, "answerLine1")
    End Sub

    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        Dim operation As String
        ' Operation 0 selects addition, and any other value selects multiplication.
        If ValueSet.Operation = 0 Then
            operation = My.Resources.SymbolAddition
        Else
            operation = My.Resources.SymbolMultiplication
        End If

        ' Undoes the previous refresh's "answer" marking by restoring the key from Tag1, so the
        ' Select below fills that label's text again and Answer1 can pick a different label.
        For Each ctl As Components.XLabel In Labels
            If ctl.Key = "answer" Then
                ctl.Key = ctl.Tag1
                Exit For
            End If
        Next
        For Each ctl As Components.XLabel In Labels
            Select Case ctl.Key
                Case "value1"
                    ctl.Text = CStr(ValueSet.Value1)
                Case "value2"
                    ctl.Text = CStr(ValueSet.Value2)
                Case "value3"
                    ctl.Text = CStr(ValueSet.Value3)
                Case "value4"
                    ctl.Text = CStr(ValueSet.Value4)
                Case "operand"
                    ctl.Text = operation
                Case "equals"
                    ctl.Text = My.Resources.SymbolEquivalent
            End Select

            ctl.Font = font
            ctl.Color = color
            ctl.KeyColor = keyColor
            ' Each label is measured here, and CalculateDimensions later sums these widths and
            ' heights.
            ctl.CalculateDimensions()
        Next


        ' Answer1 picks the hidden number: 0 to 3 map to value1 through value4. The chosen label
        ' takes the key colour and the key "answer", which SetLocationLeft, ApplyKeyColorChange
        ' and AcquireAnswerLabelWidth look up.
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
            Case 3
                Labels("value4").Color = keyColor
                Labels("value4").Key = "answer"
        End Select

        For Each ctl As Components.XLine In Lines
            ctl.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim ctr As Integer
        Dim totWidth As Integer
        Dim ctlWidth As Integer
        ' Each label adds its width plus a 2-pixel gap, matching the spacing used in
        ' SetLocationLeft. For example, seven labels 20 wide give 154, so InnerWidth is 156.
        For ctr = 0 To Labels.Count - 1
            ctlWidth = Labels(ctr).Width
            totWidth += ctlWidth
            totWidth += 2
        Next
        InnerWidth = totWidth + 2
        OuterWidth = totWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim ctr As Integer
        Dim maxHeight As Integer
        For ctr = 0 To Labels.Count - 1
            If Labels(ctr).Height > maxHeight Then
                maxHeight = Labels(ctr).Height
            End If
        Next
        InnerHeight = maxHeight
    End Sub

    ''' <summary>
    ''' Places the labels left to right after the numbering area, each one 2 pixels past the
    ''' previous label's right edge. The answer line then spans exactly the answer label's width.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        Me.Left = left
        ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width
        Dim nextLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each ctl As Components.XLabel In Labels
            ctl.Left = nextLeft
            nextLeft += ctl.Width + 2
        Next

        Lines("answerLine1").X1 = Labels("answer").Left
        Lines("answerLine1").X2 = Labels("answer").Left + Labels("answer").Width
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        Dim lbl1 As Components.XLabel = Nothing
        ' All labels share one row at Me.Top.
        For Each lbl1 In Me.Labels
            lbl1.Top = Me.Top
        Next

        For Each ln As Components.XLine In Lines
            ' The lines sit at the bottom of the last label iterated. Because every label has the
            ' same Top, this uses that label's height rather than the tallest one.
            ln.Y1 = lbl1.Top + lbl1.Height
            ln.Y2 = ln.Y1
        Next
    End Sub

    Public Overrides Function AcquireStringSolution() As String
        ' Stays empty when Answer1 is outside 0 to 3.
        Dim strSolution = String.Empty

        Select Case ValueSet.Answer1
            Case 0
                strSolution = ValueSet.Value1.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 1
                strSolution = ValueSet.Value2.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 2
                strSolution = ValueSet.Value3.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 3
                strSolution = ValueSet.Value4.ToString(Globalization.CultureInfo.CurrentCulture)
        End Select

        Return strSolution
    End Function

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Labels("answer").Width
    End Function

    Public Overrides Function Edit() As Boolean

        Using dlg As New CommutativePropertyEditor
        dlg.GroupBox1.Text = ExerciseNumber.Text
        dlg.TextBox1.Text = CStr(ValueSet.Value1)
        dlg.TextBox2.Text = CStr(ValueSet.Value2)
        ' Only two numbers are entered. Value3 and Value4 mirror them in swapped order, so
        ' entering 3 and 5 yields 3 + 5 = 5 + 3.
        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.OK Then
            If Not dlg.TextBox1.Text = String.Empty Then
                ValueSet.Value1 = CInt(dlg.TextBox1.Text)
                ValueSet.Value2 = CInt(dlg.TextBox2.Text)
                ValueSet.Value3 = CInt(dlg.TextBox2.Text)
                ValueSet.Value4 = CInt(dlg.TextBox1.Text)
                Return True
            End If
        End If
        ' Returns False when the dialog is cancelled or the first box is empty, and the value set
        ' is then left unchanged.
        Return False
        End Using
    End Function

#Region " IO "

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        ' Returns the writer unchanged without writing any elements for this exercise.
        Return writer
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the value set reference, so it is cloned separately before the
        ' base Clone overload finishes the copy.
        Dim copy As CommutativePropertyExercise = CType(MemberwiseClone(), CommutativePropertyExercise)

        copy.ValueSet = CType(ValueSet.Clone, CommutativePropertyValueSet)
        copy = CType(Clone(copy), CommutativePropertyExercise)

        Return copy
    End Function


#End Region

#End Region

End Class
