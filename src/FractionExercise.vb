Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations

''' <summary>
''' Base of the exercises that work two fractions of a group into a solution. Horizontally they read
''' "fraction1 operand fraction2 = solution" over an answer line; vertically the second fraction sits
''' under the first with the operand at its left, a divider below, and the solution under it. The
''' solution shows only on the answer key.
''' </summary>
Public MustInherit Class FractionExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' WriteXml writes this group and Clone copies it. While it is Nothing, WriteXml writes no
    ''' element at all.
    ''' </summary>
    Public Property FractionValueGroup As Fractions.FractionGroup
    Public Property Fraction1 As New XFractionLabel
    Public Property Fraction2 As New XFractionLabel
    Public Property Solution As New XFractionLabel
    ''' <summary>
    ''' CreateStructure fills Labels with the keys "operand" and "equals", and Lines with "divider"
    ''' and "answerLine". Every layout and draw method below indexes by those keys, so the structure
    ''' must exist before any of them runs.
    ''' </summary>
    Public Property Labels As New XLabelCollection
    Public Property Lines As New XLineCollection
    Public Property AnswerInLowestTerms As Boolean = True
    Public Property AnswerAsMixedNumber As Boolean = True

    Protected Sub New()
        MyBase.New()
        ' The constructor builds the horizontal structure at once, so the keyed labels and lines
        ' exist before any layout call.
        CreateStructure(OrientationEnumeration.Horizontal)
    End Sub

    ''' <summary>
    ''' Derived exercises set the fonts and colours of the parts here. ApplyKeyColorChange, by
    ''' contrast, recolours only Solution.
    ''' </summary>
    Public MustOverride Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)

    Public Sub UpdateValues(fractionValueGroup As Fractions.FractionGroup)
        ' Only the two operand labels change, from Fractions(0) and Fractions(1), so the group
        ' needs at least two fractions. Solution and FractionValueGroup are left as they are.
        If fractionValueGroup Is Nothing Then Throw New ArgumentNullException(NameOf(fractionValueGroup))
        Fraction1.SetValues(fractionValueGroup.Fractions(0))
        Fraction2.SetValues(fractionValueGroup.Fractions(1))
    End Sub

    Public Overrides Sub CreateStructure(orientation As OrientationEnumeration)
        Me.Orientation = orientation
        ' Clearing and re-adding resets every label and line, so positions and answer-line options
        ' set earlier are lost. The "equals" label is made in both orientations, but Draw skips it
        ' when the exercise is vertical.
        Labels.Clear()
        Lines.Clear()
        Labels.Add(New XLabel, "operand")
        Labels.Add(New XLabel, "equals")
        Lines.Add(New XLine, "divider")
        Lines.Add(New XLine, "answerLine")
        Lines("divider").Visible = (orientation = OrientationEnumeration.Vertical)
    End Sub

    Public Overrides Sub CalculateDimensions()
        Fraction1.CalculateDimensions()
        Fraction2.CalculateDimensions()
        Solution.CalculateDimensions()
        For Each label As XLabel In Labels
            label.CalculateDimensions()
        Next
        If Orientation = OrientationEnumeration.Vertical Then
            ' The vertical width is the widest of three rows: Fraction1, operand plus a 2-unit gap
            ' plus Fraction2, and Solution. With widths 20, 8, 18 and 22 it is Max(20, 28, 22) =
            ' 28. The 4 in the height is the 2-unit gap above the divider plus the 2-unit gap
            ' below it in SetLocationTop.
            InnerWidth = Math.Max(Math.Max(Fraction1.Width, Labels("operand").Width + 2 + Fraction2.Width), Solution.Width)
            InnerHeight = Fraction1.Height + Fraction2.Height + 4 + Solution.Height
        Else
            ' The same parts and 2-unit gaps as SetLocationLeft.
            InnerWidth = 2 + Fraction1.Width + 2 + Labels("operand").Width + 2 + Fraction2.Width + Labels("equals").Width + Solution.Width
            ' The horizontal height counts only the two operand fractions; Solution's height is
            ' not included. With widths 20, 8, 18, 8 and 22 the width above is 2+20+2+8+2+18+8+22
            ' = 82.
            InnerHeight = Math.Max(Fraction1.Height, Fraction2.Height)
        End If
        ' SetLocationLeft skips the numbering area before placing any part, so it is added back on
        ' top of InnerWidth here.
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Solution.Width
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return Solution.ToString()
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        ' The widths and InnerWidth used here come from CalculateDimensions, which must run first.
        MyBase.SetLocationLeft(left, columnWidth)
        Dim x As Integer = left + ExerciseNumberingAreaWidth
        If Orientation = OrientationEnumeration.Vertical Then
            ' Every part is right-aligned on the column's right edge.
            Dim right As Integer = x + InnerWidth
            Fraction1.SetHorizontalLeft(right - Fraction1.Width)
            Fraction2.SetHorizontalLeft(right - Fraction2.Width)
            ' The operand sits at the left edge. With x = 100 and the widths above, right = 128,
            ' Fraction2 starts at 110, and the operand (width 8) ends at 108, leaving the 2-unit
            ' gap.
            Labels("operand").Left = x
            Solution.SetHorizontalLeft(right - Solution.Width)
            Lines("divider").X1 = x
            Lines("divider").X2 = right
            Lines("answerLine").X1 = x
            Lines("answerLine").X2 = right
        Else
            ' Trace with left 0, a numbering width of 10 and the widths above: Fraction1 at 12,
            ' operand at 34, Fraction2 at 44, equals at 62 and Solution at 70.
            x += 2
            Fraction1.SetHorizontalLeft(x)
            x += Fraction1.Width + 2
            Labels("operand").Left = x
            x += Labels("operand").Width + 2
            Fraction2.SetHorizontalLeft(x)
            x += Fraction2.Width
            Labels("equals").Left = x
            x += Labels("equals").Width
            Solution.SetHorizontalLeft(x)
            ' The answer line runs from the solution to the right edge of the column.
            Lines("answerLine").X1 = x
            Lines("answerLine").X2 = left + columnWidth
        End If
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            ' Trace with top 0, fraction heights 30 and an operand height of 10: Fraction2 is at
            ' 30, the operand at 30+15-5 = 40, the divider at 62 and Solution at 64.
            Fraction1.SetLocationTop(top)
            Dim y As Integer = top + Fraction1.Height
            Fraction2.SetLocationTop(y)
            Labels("operand").Top = y + Fraction2.Height \ 2 - Labels("operand").Height \ 2
            y += Fraction2.Height + 2
            Lines("divider").Y1 = y
            Lines("divider").Y2 = y
            Solution.SetLocationTop(y + 2)
        Else
            Fraction1.SetLocationTop(top)
            Fraction2.SetLocationTop(top)
            Solution.SetLocationTop(top)
            ' The symbols are centred on the first fraction's height.
            Dim y As Integer = top + Fraction1.Height \ 2 - Labels("equals").Height \ 2
            Labels("operand").Top = y
            Labels("equals").Top = y
        End If
        ' In both orientations the answer line runs along the bottom edge of Solution.
        Lines("answerLine").Y1 = Solution.Top + Solution.Height
        Lines("answerLine").Y2 = Solution.Top + Solution.Height
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        ' Every part moves by the same amount, so the relative layout from SetLocationLeft is
        ' kept. AdjustLocationTop does the same vertically.
        MyBase.AdjustLocationLeft(leftAdjustment)
        Fraction1.AdjustLocationLeft(leftAdjustment)
        Fraction2.AdjustLocationLeft(leftAdjustment)
        Solution.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In Labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In Lines
            line.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Fraction1.AdjustLocationTop(topAdjustment)
        Fraction2.AdjustLocationTop(topAdjustment)
        Solution.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In Labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In Lines
            line.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        ' Only the answer line takes these options; the divider keeps the settings it got in
        ' CreateStructure.
        With Lines("answerLine")
            .Visible = answerLineOptions.MyAnswerLineVisibility
            .Color = answerLineOptions.MyAnswerLineColor
            .DashStyle = answerLineOptions.MyAnswerLineDashStyle
            .Width = answerLineOptions.MyAnswerLineWidth
        End With
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Solution.SetColor(keyColor)
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Solution is drawn only for the answer key. Every line in Lines is passed to Draw, with
        ' the Visible flags set in CreateStructure and SetAnswerLineOptions.
        If drawKey Then Solution.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If Orientation = OrientationEnumeration.Horizontal Then
            Labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
        For Each line As XLine In Lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        ' With no writer or no group, the method writes nothing and returns the writer it was
        ' given. Otherwise it returns the writer that the group's WriteXml hands back.
        If writer IsNot Nothing AndAlso FractionValueGroup IsNot Nothing Then
            writer.WriteStartElement("exercise")
            writer = FractionValueGroup.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary> Gives the copy its own values, labels, lines and exercise number. </summary>
    Public Overloads Function Clone(copy As FractionExercise) As FractionExercise
        If copy Is Nothing Then Throw New ArgumentNullException(NameOf(copy))
        ' The group is cloned only when it is set; otherwise the copy keeps its own group. Members
        ' not assigned here, such as Orientation and the answer options, stay as the copy had
        ' them.
        If FractionValueGroup IsNot Nothing Then copy.FractionValueGroup = DirectCast(FractionValueGroup.Clone, Fractions.FractionGroup)
        copy.Fraction1 = DirectCast(Fraction1.Clone, XFractionLabel)
        copy.Fraction2 = DirectCast(Fraction2.Clone, XFractionLabel)
        copy.Solution = DirectCast(Solution.Clone, XFractionLabel)
        copy.Labels = DirectCast(Labels.Clone, XLabelCollection)
        copy.Lines = DirectCast(Lines.Clone, XLineCollection)
        copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return copy
    End Function

End Class
