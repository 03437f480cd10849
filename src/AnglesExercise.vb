' An exercise item that shows one angle figure with an answer label and an answer line below it;
' the label is drawn only when the answer key is drawn. CreateStructure must run first, because it
' builds the Angle and the components keyed "answer" and "answerLine". RefreshStructureFormat then
' sizes and styles them, and CalculateDimensions derives the inner and outer size. SetLocationLeft
' and SetLocationTop place the parts, and the AdjustLocation methods shift all of them together.
' Edit changes the sweep in the shared ValueSet, recomputes its solution and updates the figure.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio7.Components

Public Class AnglesExercise
    Inherits Items.Exercise

    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' Stays Nothing until CreateStructure runs, so every method that reads Me.Angle needs that
    ''' call first.
    ''' </summary>
    Private Angle As Angle
    ''' <summary>
    ''' The parameterless constructor keeps this empty value set; the other constructor replaces it.
    ''' </summary>
    Private ValueSet As New AnglesValueSet
#Region "Constructors"

    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As AnglesValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

    ''' <summary>
    ''' Clearing first means each call starts the keyed collections from empty.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'refresh collections
        _labels.Clear()
        _lines.Clear()

        'create angle object
        Me.Angle = New Angle(ValueSet.AngleBase, ValueSet.AngleSweep)

        'create each answer component
        Dim labelAnswer As XLabel = New XLabel()
        labelAnswer.Alignment = StringAlignment.Near
        _labels.Add(labelAnswer, "answer")

        Dim lineAnswer As XLine = New XLine()
        _lines.Add(lineAnswer, "answerLine")
    End Sub

    ''' <summary>
    ''' The same size goes to Width and Height, so the box is square and Angle.Draw's Width-based
    ''' centre lands in the middle of the box.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal angleSize As Integer)
        Me.Angle.Height = angleSize
        Me.Angle.Width = angleSize

        'set the labels and lines properties now
        _labels.Item("answer").Text = Me.ValueSet.Solution
        _labels.Item("answer").Font = font
        _labels.Item("answer").Color = keyColor
        _labels.Item("answer").CalculateDimensions()
        Me.Angle.Color = color
        _lines.Item("answerLine").Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

#Region "Calculate Dimensions"
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        width += Me.Angle.Width
        Me.InnerWidth = width

        'account for the exercise number on the left side
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Example: angle 160, 2-unit gap, label height 20 and line width 1 give 183; the line's
        ' pen width counts toward the height.
        Me.InnerHeight = Me.Angle.Height + 2 + _labels.Item("answer").Height + _lines.Item("answerLine").Width

    End Sub
#End Region

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels.Item("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Me.Angle.Left = left + Me.ExerciseNumberingAreaWidth
        _labels.Item("answer").Left = left + Me.ExerciseNumberingAreaWidth
        ' The answer line starts at the label's left edge and runs the width of the angle.
        _lines.Item("answerLine").X1 = _labels.Item("answer").Left
        _lines.Item("answerLine").X2 = _labels.Item("answer").Left + Me.Angle.Width

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        Me.Angle.Top = top

        ' The 2-unit gap below the angle matches the 2 added in CalculateInnerHeightHorizontal.
        _labels.Item("answer").Top = top + Me.Angle.Height + 2
        ' Both ends use the label's bottom edge, so the line is horizontal and sits under the
        ' answer text.
        _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
        _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _labels.Item("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As AnglesEditor = New AnglesEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.AngleSweep)

        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ' Empty text leaves the value set and figure untouched and reports no change.
            If editor.TextBox1.Text <> String.Empty Then
                Me.ValueSet.AngleSweep = CInt(editor.TextBox1.Text)
                Me.ValueSet.CalculateSolution()

                ' This runs after CalculateSolution, so the figure and the key text show the same
                ' sweep; the base angle is not changed.
                Me.Angle.Update(Me.ValueSet.AngleSweep)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return Me.ValueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        _lines.Item("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines.Item("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines.Item("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines.Item("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

        Me.Angle.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

        Me.Angle.Top += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references only, so the value set, angle, both collections and
        ' the number label are cloned separately; this keeps edits to the copy away from the
        ' original.
        Dim result As AnglesExercise = CType(MemberwiseClone(), AnglesExercise)
        result.ValueSet = CType(Me.ValueSet.Clone, AnglesValueSet)
        result.Angle = CType(Me.Angle.Clone, Angle)
        result._labels = CType(_labels.Clone, XLabelCollection)
        result._lines = CType(_lines.Clone, XLineCollection)
        result.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return result
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'draw the exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw angle
        Me.Angle.Draw(graphics, zoom, offsetLeft, offsetTop)

        'Draw the labels 2nd so they are visible on top of the angle
        For Each label As XLabel In _labels
            ' The answer label is found by its key and drawn only when the key is requested; any
            ' other label is always drawn.
            If label.Key = "answer" Then
                'for the answer only draw if draw answer key is checked
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                'draw all others
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        'draw the lines
        For Each line As XLine In _lines
            ' Visibility comes from SetAnswerLineOptions.
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return Nothing
    End Function

End Class
