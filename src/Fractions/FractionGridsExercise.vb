' Lays out and draws one exercise pairing a fraction with a grid. From the left it places the
' grid, an equivalence sign, the fraction label, and an answer line under the label running to the
' column edge. Calls must come in order: CreateStructure, RefreshStructureFormat,
' CalculateDimensions, the location methods, then Draw. Later steps look up the "equals" label and
' "answerLine" line that CreateStructure adds, and they read sizes that earlier steps set. The
' value set's Task decides which part takes the key colour and whether the fraction label appears
' only on the answer key.
Namespace Fractions
Public Class FractionGridsExercise
    Inherits Items.Exercise

#Region "Instance Fields"

    ''' <summary>
    ''' The constructor replaces this with the caller's own value set object, so a successful Edit
    ''' changes the fraction that the caller holds too.
    ''' </summary>
    Friend Property ValueSet As New FractionGridsValueSet

#End Region

#Region "Labels"

    Private m_labels As New Components.XLabelCollection
    Private m_lines As New Components.XLineCollection
    Private m_fractionLabel As New Components.XFractionLabel
    Private m_grid As New FractionGrid

#End Region

#Region "Constructor"

    ''' <summary>
    ''' This only loads the fraction into the label. CreateStructure must still run before any
    ''' formatting or layout, because those steps index the label and line collections by key.
    ''' </summary>
    Public Sub New(ByVal valueSet As FractionGridsValueSet)
        Me.ValueSet = valueSet
        UpdateValues(valueSet.Fraction)
    End Sub

#End Region

#Region "Build / Refresh / Calculate"

    Public Overrides Sub CreateStructure()

        ' Clearing first lets this run again without adding a second entry under the "equals" or
        ' "answerLine" key.
        m_lines.Clear()
        m_labels.Clear()

        Dim myLabel As New Components.XLabel
        Dim myLine As New Components.XLine

        m_labels.Add(myLabel, "equals")
        m_lines.Add(myLine, "answerLine")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal reducedFont As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color, ByVal shadingColor As Drawing.Color)

        ' Task is an Integer compared with the enum values. Any other value matches neither case,
        ' so the fraction label and grid keep their earlier format.
        Select Case ValueSet.Task

            Case FractionGridsTaskType.CreateSymbolicRepresentation

                ' In this task the fraction is the answer, so both of its colours are the key
                ' colour, and the grid is built with the shading colour.
                m_fractionLabel.Update(font, reducedFont, keyColor, keyColor)
                m_grid.Create(ValueSet.Fraction, False, shadingColor, keyColor, font.Size)

            Case FractionGridsTaskType.IdentifyFraction

                ' Here the fraction label is the given value and uses the normal colour, while the
                ' grid takes the key colour for both colour arguments. In both tasks the grid size
                ' follows font.Size.
                m_fractionLabel.Update(font, reducedFont, color, keyColor)
                m_grid.Create(ValueSet.Fraction, True, keyColor, keyColor, font.Size)

        End Select

        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Alignment = Drawing.StringAlignment.Center
        m_labels("equals").Color = color


        For Each myLine As Components.XLine In m_lines
            myLine.Color = color
        Next

    End Sub

#Region "Update Values"

    Public Sub UpdateValues(ByVal fraction As Fraction)

        If fraction Is Nothing Then Throw New ArgumentNullException("fraction")

        Dim n As Long = fraction.Numerator
        Dim d As Long = fraction.Denominator
        Dim z As Long = fraction.CardinalNumber

        m_fractionLabel.SetValues(n, d, z)
        m_fractionLabel.IsKey = True

    End Sub

#End Region

    Public Overrides Sub CalculateDimensions()

        ' Child sizes are measured before the sums below read them. The grid is not measured here;
        ' its size comes from m_grid.Create in RefreshStructureFormat.
        m_fractionLabel.CalculateDimensions()

        For Each myLabel As Components.XLabel In m_labels
            myLabel.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim i As Integer

        ' Each part is summed with a 2-unit gap before it. For example, a fraction label 20 wide,
        ' an equals label 10 wide and a grid 60 wide give 2+20+2+10+2+60 = 96, and OuterWidth adds
        ' the numbering area. The order differs from the placement order, but the total is the
        ' same.
        i += 2
        i += m_fractionLabel.Width
        i += 2
        i += m_labels("equals").Width
        i += 2
        i += m_grid.Width

        InnerWidth = i
        OuterWidth = i + ExerciseNumberingAreaWidth

    End Sub
    Private Sub CalculateInnerHeightHorizontal()

        ' The height is the taller of the fraction label and the grid. The equals label is centred
        ' on the fraction label, so it is not counted.
        If m_fractionLabel.Height > m_grid.Height Then
            InnerHeight = m_fractionLabel.Height
        Else
            InnerHeight = m_grid.Height
        End If

    End Sub

#End Region

#Region "Position"

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        ' Placement starts after the numbering area plus a 2-unit gap, which matches the first gap
        ' counted in CalculateInnerWidthHorizontal. For example, left 100 with a numbering width
        ' of 30 puts the grid at 132.
        Dim incrementedLeft As Integer = left

        incrementedLeft += ExerciseNumberingAreaWidth

        incrementedLeft += 2

        SetLocationLeftIdentifyFraction(incrementedLeft, columnWidth)

    End Sub

    Private Sub SetLocationLeftIdentifyFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)

        m_grid.SetLocationLeft(incrementedLeft)
        ' Continuing the example, a grid 60 wide puts the equals label at 194, and an equals label
        ' 10 wide then puts the fraction label at 206.
        incrementedLeft += (m_grid.Width + 2)

        m_labels("equals").Left = incrementedLeft

        incrementedLeft += (m_labels("equals").Width + 2)

        m_fractionLabel.SetHorizontalLeft(incrementedLeft)

        m_lines("answerLine").X1 = incrementedLeft
        ' The line ends at the exercise's Left plus columnWidth, read after the base call, so it
        ' fills the rest of the column whatever the label widths.
        m_lines("answerLine").X2 = Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        m_fractionLabel.SetLocationTop(top)

        ' This centres the equals label on the fraction label using integer division. For example,
        ' top 50, a label height of 40 and an equals height of 16 give 50 + 20 - 8 = 62.
        Dim labelsTop As Integer = top + (m_fractionLabel.Height \ 2) - (m_labels("equals").Height \ 2)
        m_labels("equals").Top = labelsTop

        m_grid.SetLocationTop(top)

        ' Both ends share one Y value, so the answer line is horizontal along the bottom edge of
        ' the fraction label.
        m_lines("answerLine").Y1 = m_fractionLabel.Top + m_fractionLabel.Height
        m_lines("answerLine").Y2 = m_fractionLabel.Top + m_fractionLabel.Height

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' Every part shifts by the same amount, line endpoints included, so the layout moves
        ' without being recomputed.
        MyBase.AdjustLocationLeft(leftAdjustment)

        m_grid.AdjustLocationLeft(leftAdjustment)
        m_fractionLabel.AdjustLocationLeft(leftAdjustment)

        For Each label In m_labels
            label.Left += leftAdjustment
        Next

        For Each line In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        m_grid.AdjustLocationTop(topAdjustment)
        m_fractionLabel.AdjustLocationTop(topAdjustment)

        For Each label In m_labels
            label.Top += topAdjustment
        Next

        For Each line In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

#End Region

#Region "Options"

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

        ' These settings overwrite the line colour set in RefreshStructureFormat, so whichever of
        ' the two runs last decides the colour.
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        ' Only the fraction label and the grid use the key colour; the equals label and answer
        ' line keep theirs.
        m_fractionLabel.KeyColor = keyColor
        m_grid.SetKeyColor(keyColor)
    End Sub

#End Region

#Region "Draw"

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Select Case ValueSet.Task
            Case FractionGridsTaskType.CreateSymbolicRepresentation
                ' Here the fraction is the answer, so it is drawn only on the key and in key mode.
                ' In IdentifyFraction it is drawn on every copy with key mode off.
                If drawKey Then m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, True, toPrinter)
            Case FractionGridsTaskType.IdentifyFraction
                m_fractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
        End Select

        m_grid.Draw(graphics, offsetLeft, offsetTop, zoom, drawKey, toPrinter)

        For Each myLine As Components.XLine In m_lines
            myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        m_labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

#End Region

#Region "Acquire"

    Public Overrides Function AcquireStringSolution() As String
        Return ValueSet.AcquireFormattedSolution
    End Function

#End Region

#Region "Edit"

    Public Overrides Function Edit() As Boolean

        Using editor As New FractionGridsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text

        editor.Setup(ValueSet.Fraction)

        Dim r As DialogResult = editor.ShowDialog

        If r = DialogResult.OK Then
            ' On OK the edited fraction replaces the value set's fraction and the label is
            ' reloaded. Sizes and positions are not recalculated here.
            ValueSet.Fraction = editor.AcquireEditedValues
            UpdateValues(ValueSet.Fraction)
            Return True
        Else : Return False
        End If
        End Using

    End Function

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object

        Dim c As FractionGridsExercise
        ' MemberwiseClone leaves ValueSet shared with the original. It and the drawing parts below
        ' get their own copies so each clone can be placed and edited on its own.
        c = DirectCast(MyBase.MemberwiseClone, FractionGridsExercise)

        c.m_grid = CType(m_grid.Clone, FractionGrid)
        c.m_fractionLabel = CType(m_fractionLabel.Clone, Components.XFractionLabel)
        c.m_labels = CType(m_labels.Clone, Components.XLabelCollection)
        c.m_lines = CType(m_lines.Clone, Components.XLineCollection)
        c.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        c.ValueSet = CType(ValueSet.Clone, FractionGridsValueSet)

        Return c

    End Function

#End Region

#Region "Xml"

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        Return Nothing

    End Function

#End Region

End Class

End Namespace
