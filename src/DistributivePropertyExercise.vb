' Lays out one distributive property exercise, such as "3 × (4 + 5) = 3 × 4 + 3 × 5", as a single
' row of labels in which two value labels are answers, drawn in the key color and underlined.
' CreateStructure builds the labels in display order. RefreshStructureFormat fills their text from
' the DistributivePropertyValueSet and re-keys the two answer labels as "answer".
' CalculateDimensions, SetLocationLeft and SetLocationTop then size and place them. Answer1 (0–2)
' picks the answer on the left side and Answer2 (3–6) the one on the right; AcquireStringSolution
' reports both.
Imports ZallaLor.MathResourceStudio7.Components
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math

Public Class DistributivePropertyExercise
    Inherits GeneralExercise

    ''' <summary>
    ''' The constructor stores the caller's value set itself, so edits made through Edit reach that
    ''' same object.
    ''' </summary>
    Friend Property ValueSet As DistributivePropertyValueSet = New DistributivePropertyValueSet

#Region "Constructors"

    Public Sub New(myValueSet As DistributivePropertyValueSet)
        MyBase.New()
        Me.ValueSet = myValueSet
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' SetLocationLeft places labels in collection order, so the order of these Adds is the
    ''' left-to-right order on screen. MultiplicationFirst chooses "a × (b + c)" or "(b + c) × a"
    ''' for the left side; the right side is always "a × b + a × c".
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Me.Labels.Clear()
        Me.Lines.Clear()

        Dim label As XLabel
        If Me.ValueSet.MultiplicationFirst Then
            label = New XLabel
            label.Alignment = StringAlignment.Near
            ' Tag1 repeats the key only on labels that can become answers, so
            ' RefreshStructureFormat can give back the key after it has been replaced by "answer".
            label.Tag1 = "multiplier1"
            Me.Labels.Add(label, "multiplier1")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "multiplication")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "paren1left")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            label.Tag1 = "firstAddend1"
            Me.Labels.Add(label, "firstAddend1")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "addition")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            label.Tag1 = "secondAddend1"
            Me.Labels.Add(label, "secondAddend1")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "paren1right")
        Else
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "paren1left")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            label.Tag1 = "firstAddend1"
            Me.Labels.Add(label, "firstAddend1")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "addition")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            label.Tag1 = "secondAddend1"
            Me.Labels.Add(label, "secondAddend1")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "paren1right")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            Me.Labels.Add(label, "multiplication")
            label = New XLabel
            label.Alignment = StringAlignment.Near
            label.Tag1 = "multiplier1"
            Me.Labels.Add(label, "multiplier1")
        End If
        ' Every label from here on belongs to the right side, so every left-side label comes
        ' before "equals" in both layouts.
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "equals")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        label.Tag1 = "multiplier2"
        Me.Labels.Add(label, "multiplier2")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "multiplication")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        label.Tag1 = "firstAddend2"
        Me.Labels.Add(label, "firstAddend2")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "addition")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        label.Tag1 = "multiplier3"
        Me.Labels.Add(label, "multiplier3")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "multiplication")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        label.Tag1 = "secondAddend2"
        Me.Labels.Add(label, "secondAddend2")

        ' Two lines, one for each answer label; SetLocationLeft sets their X and SetLocationTop
        ' their Y.
        Dim line As XLine = New XLine()
        Me.Lines.Add(line, "answerLine1")
        line = New XLine()
        Me.Lines.Add(line, "answerLine2")
    End Sub


    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        'The answer labels need to be returned to their original tag values before being re-formatted.
        For Each label As XLabel In Me.Labels
            ' This must run before the Select Case below, because a label still keyed "answer"
            ' would match no case and keep its old text.
            If label.Key = "answer" Then
                label.Key = label.Tag1
            End If
        Next

        ' Text is set before CalculateDimensions so each label's size matches its new text and
        ' font before CalculateInnerWidthHorizontal adds the sizes up.
        For Each label As XLabel In Me.Labels
            Select Case label.Key
                Case "multiplier1", "multiplier2", "multiplier3"
                    label.Text = Me.ValueSet.Multiplier
                Case "firstAddend1", "firstAddend2"
                    label.Text = Me.ValueSet.FirstAddend
                Case "secondAddend1", "secondAddend2"
                    label.Text = Me.ValueSet.SecondAddend
                Case "addition"
                    label.Text = My.Resources.SymbolAddition
                Case "multiplication"
                    label.Text = My.Resources.SymbolMultiplication
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "paren1left"
                    label.Text = "("
                Case "paren1right"
                    label.Text = ")"
            End Select
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            label.CalculateDimensions()
        Next

        ' Answers are marked after the format loop because that loop sets every label's Color to
        ' the plain color. An Answer1 outside 0–2 marks no left-side label.
        Select Case Me.ValueSet.Answer1
            Case 0
                Me.Labels("multiplier1").Color = keyColor
                Me.Labels("multiplier1").Key = "answer"
            Case 1
                Me.Labels("firstAddend1").Color = keyColor
                Me.Labels("firstAddend1").Key = "answer"
            Case 2
                Me.Labels("secondAddend1").Color = keyColor
                Me.Labels("secondAddend1").Key = "answer"
        End Select

        ' Example: with Answer2 = 5 the second multiplier on the right, "multiplier3", becomes the
        ' answer.
        Select Case Me.ValueSet.Answer2
            Case 3
                Me.Labels("multiplier2").Color = keyColor
                Me.Labels("multiplier2").Key = "answer"
            Case 4
                Me.Labels("firstAddend2").Color = keyColor
                Me.Labels("firstAddend2").Key = "answer"
            Case 5
                Me.Labels("multiplier3").Color = keyColor
                Me.Labels("multiplier3").Key = "answer"
            Case 6
                Me.Labels("secondAddend2").Color = keyColor
                Me.Labels("secondAddend2").Key = "answer"
        End Select

        For Each line As XLine In Me.Lines
            line.Color = color
        Next


    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Both passes read label sizes, so RefreshStructureFormat must have run first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        Dim w As Integer
        ' Each label adds its width plus a 2-pixel gap. Example: labels 10 and 20 wide give 34, an
        ' InnerWidth of 36, and an OuterWidth of 34 plus the numbering area.
        For index As Integer = 0 To Me.Labels.Count - 1
            w = Me.Labels.Item(index).Width
            width += w
            width += 2
        Next
        Me.InnerWidth = width + 2
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer

        ' The row's height is that of its tallest label.
        For index As Integer = 0 To Me.Labels.Count - 1
            If Me.Labels.Item(index).Height > height Then
                height = Me.Labels.Item(index).Height
            End If
        Next
        Me.InnerHeight = height

    End Sub

#End Region

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        Me.Left = left

        ' The exercise number is right-aligned inside the numbering width.
        Me.ExerciseNumber.Left = left + Me.ExerciseNumberingWidth - Me.ExerciseNumber.Width

        Dim newLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        Dim answerLineIndex As Integer
        For Each label As XLabel In Me.Labels
            label.Left = newLeft
            ' The 2-pixel gap matches the one counted in CalculateInnerWidthHorizontal.
            newLeft += label.Width + 2
        Next

        ' The first answer label found from left to right gets answerLine1. Since left-side labels
        ' come first, that is the Answer1 label. If only one label is keyed "answer", answerLine2
        ' keeps its old X.
        For Each label As XLabel In Me.Labels
            If label.Key = "answer" Then
                If answerLineIndex = 0 Then
                    'Set Line 1
                    Me.Lines("answerLine1").X1 = label.Left
                    Me.Lines("answerLine1").X2 = label.Left + label.Width
                    answerLineIndex += 1
                Else
                    'Set Line 2
                    Me.Lines("answerLine2").X1 = label.Left
                    Me.Lines("answerLine2").X2 = label.Left + label.Width
                    Exit For
                End If
            End If
        Next
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        Dim label As XLabel = Nothing
        ' After the base call, every label is aligned to Me.Top.
        For Each label In Me.Labels
            label.Top = Me.Top
        Next

        Dim line As XLine
        For Each line In Me.Lines
            ' After the loop, label is the last label in the collection. All labels share one top,
            ' so the lines sit at the bottom edge of that label.
            line.Y1 = label.Top + label.Height
            line.Y2 = line.Y1
        Next
    End Sub

    ''' <summary>
    ''' Example: Multiplier 3, FirstAddend 4, SecondAddend 5, Answer1 = 1 and Answer2 = 5 give "4,
    ''' 3". An index outside its range leaves that part empty, as in ", 3".
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Dim solution As String = String.Empty
        Select Case Me.ValueSet.Answer1
            Case 0
                solution = Me.ValueSet.Multiplier.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 1
                solution = Me.ValueSet.FirstAddend.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 2
                solution = Me.ValueSet.SecondAddend.ToString(Globalization.CultureInfo.CurrentCulture)
        End Select
        solution += ", "
        Select Case Me.ValueSet.Answer2
            Case 3
                solution += Me.ValueSet.Multiplier.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 4
                solution += Me.ValueSet.FirstAddend.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 5
                solution += Me.ValueSet.Multiplier.ToString(Globalization.CultureInfo.CurrentCulture)
            Case 6
                solution += Me.ValueSet.SecondAddend.ToString(Globalization.CultureInfo.CurrentCulture)
        End Select

        Return solution
    End Function

    ''' <summary>
    ''' Recolors only the labels currently keyed "answer", without running the format pass again.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each label As XLabel In Me.Labels
            If label.Key = "answer" Then
                label.Color = keyColor
            End If
        Next
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Shows the editor with the current values. It returns True only when the dialog ends with OK
    ''' and TextBox1 is not empty; TextBox2 and TextBox3 are not checked. CInt throws
    ''' InvalidCastException on text that is not numeric.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim editor As DistributivePropertyEditor = New DistributivePropertyEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        If Me.ValueSet.MultiplicationFirst Then
            editor.TextBox1.Text = Me.ValueSet.Multiplier
            editor.TextBox2.Text = Me.ValueSet.FirstAddend
            editor.TextBox3.Text = Me.ValueSet.SecondAddend
        Else
            editor.TextBox2.Text = Me.ValueSet.FirstAddend
            editor.TextBox3.Text = Me.ValueSet.SecondAddend
            editor.TextBox1.Text = Me.ValueSet.Multiplier
        End If

        Dim result As DialogResult
        result = editor.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                If Me.ValueSet.MultiplicationFirst Then
                    Me.ValueSet.Multiplier = CInt(editor.TextBox1.Text)
                    Me.ValueSet.FirstAddend = CInt(editor.TextBox2.Text)
                    Me.ValueSet.SecondAddend = CInt(editor.TextBox3.Text)
                Else
                    Me.ValueSet.FirstAddend = CInt(editor.TextBox2.Text)
                    Me.ValueSet.SecondAddend = CInt(editor.TextBox3.Text)
                    Me.ValueSet.Multiplier = CInt(editor.TextBox1.Text)
                End If
                Return True
            End If
        End If

        Return False
    End Function

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return writer
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the ValueSet reference, so ValueSet is cloned on its own and
        ' editing the copy leaves the original unchanged. The copy is then passed to the base
        ' Clone overload, and its result is returned.
        Dim copy As DistributivePropertyExercise = CType(MemberwiseClone(), DistributivePropertyExercise)
        If Me.ValueSet IsNot Nothing Then
            copy.ValueSet = CType(Me.ValueSet.Clone(), DistributivePropertyValueSet)
        End If
        copy = CType(MyBase.Clone(copy), DistributivePropertyExercise)
        Return copy
    End Function

#End Region


End Class
''' <summary>
''' Holds the exercise's numbers, the two answer positions used by DistributivePropertyExercise, and
''' the layout flag.
''' </summary>
Public Class DistributivePropertyValueSet
    Implements ICloneable

    Private _multiplier As Integer
    Private _firstAddend As Integer
    Private _secondAddend As Integer
    Private _value4 As Integer
    Private _value5 As Integer
    Private _value6 As Integer
    Private _answer1 As Integer
    Private _answer2 As Integer
    Private _multiplicationFirst As Boolean

    Public Property Multiplier() As Integer
        Get
            Return Me._multiplier
        End Get
        Set(ByVal value As Integer)
            Me._multiplier = value
        End Set
    End Property

    Public Property FirstAddend() As Integer
        Get
            Return Me._firstAddend
        End Get
        Set(ByVal value As Integer)
            Me._firstAddend = value
        End Set
    End Property

    Public Property SecondAddend() As Integer
        Get
            Return Me._secondAddend
        End Get
        Set(ByVal value As Integer)
            Me._secondAddend = value
        End Set
    End Property

    Public Property Value4() As Integer
        Get
            Return Me._value4
        End Get
        Set(ByVal value As Integer)
            Me._value4 = value
        End Set
    End Property

    Public Property Value5() As Integer
        Get
            Return Me._value5
        End Get
        Set(ByVal value As Integer)
            Me._value5 = value
        End Set
    End Property

    Public Property Value6() As Integer
        Get
            Return Me._value6
        End Get
        Set(ByVal value As Integer)
            Me._value6 = value
        End Set
    End Property

    Public Property Answer1() As Integer

        Get
            Return Me._answer1
        End Get
        Set(ByVal value As Integer)
            Me._answer1 = value
        End Set
    End Property


    Public Property Answer2() As Integer

        Get
            Return Me._answer2
        End Get
        Set(ByVal value As Integer)
            Me._answer2 = value
        End Set
    End Property

    Public Property MultiplicationFirst() As Boolean
        Get
            Return Me._multiplicationFirst
        End Get
        Set(ByVal value As Boolean)
            Me._multiplicationFirst = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer IsNot Nothing Then
            ' Numbers are written with the invariant culture so the file reads back the same under
            ' any locale. CStr on a Boolean gives "True" or "False", which CBool in ReadXml
            ' parses.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("multiplier", Me.Multiplier.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("firstAddend", Me.FirstAddend.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("secondAddend", Me.SecondAddend.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("answer1", Me.Answer1.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("answer2", Me.Answer2.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("multiplicationFirst", CStr(Me.MultiplicationFirst))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so they must appear in the order WriteXml writes
    ''' them: multiplier, firstAddend, secondAddend, answer1, answer2, multiplicationFirst.
    ''' iterator.Current must be positioned on the valueSet element.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Multiplier = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.FirstAddend = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.SecondAddend = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Answer1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Answer2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.MultiplicationFirst = CBool(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy is a full copy here because every field is an Integer or Boolean.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class
