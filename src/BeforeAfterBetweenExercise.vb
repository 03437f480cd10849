' Builds and lays out a counting exercise that shows up to three consecutive integers as labels,
' some marked as answer slots with a line under each. CreateStructure picks which labels are
' values and which are answers from the value set's activity type. RefreshStructureFormat fills in
' text, fonts and colours. CalculateDimensions, then SetLocationLeft and SetLocationTop, size and
' place labels and lines in that order. The value set is shared state read by every step: Edit
' rewrites it from a dialog, and AcquireStringSolution reports the answer-slot numbers.
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components

Public Class BeforeAfterBetweenExercise

    Inherits GeneralExercise

    ''' <summary>
    ''' Holds the numbers and activity type; the constructor replaces it, and Clone gives each copy
    ''' its own instance so copies don't share it.
    ''' </summary>
    Friend Property ValueSet() As BeforeAfterBetweenValueSet = New BeforeAfterBetweenValueSet()

#Region "  ** Methods  "

    Sub New(ByVal valueSet As BeforeAfterBetweenValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Rebuilds labels and lines from scratch; the second AddLabel argument is the key that later
    ''' marks a label as a value or an answer, while Tag1 records which of the three numbers it
    ''' shows. Each answer slot gets one line, so beforeAfter has two and the others one; an
    ''' unrecognised activity type leaves both collections empty.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        Me.Labels.Clear()
        Me.Lines.Clear()

        Select Case Me.ValueSet.ActivityType
            Case "before"
                Me.AddLabel("value1", "answer")
                Me.AddLabel("value2", "value")
                Dim line1 As XLine = New XLine()
                Me.Lines.Add(line1, "answerLine1")

            Case "after"
                Me.AddLabel("value1", "value")
                Me.AddLabel("value2", "answer")
                Dim line1 As XLine = New XLine()
                Me.Lines.Add(line1, "answerLine1")

            Case "beforeAfter"
                Me.AddLabel("value1", "answer")
                Me.AddLabel("value2", "value")
                Me.AddLabel("value3", "answer")
                Dim line1 As XLine = New XLine()
                Me.Lines.Add(line1, "answerLine1")
                Dim line2 As XLine = New XLine()
                Me.Lines.Add(line2, "answerLine2")


            Case "between"
                Me.AddLabel("value1", "value")
                Me.AddLabel("value2", "answer")
                Me.AddLabel("value3", "value")
                Dim line1 As XLine = New XLine()
                Me.Lines.Add(line1, "answerLine1")

        End Select

    End Sub

    Private Sub AddLabel(ByVal tag As String, ByVal key As String)

        Dim label As XLabel = New XLabel()
        label.Alignment = StringAlignment.Center
        label.Tag1 = tag
        Me.Labels.Add(label, key)

    End Sub

    ''' <summary>
    ''' Every label, answers included, gets its number as text before the second loop sets its font
    ''' and calls its CalculateDimensions.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        For Each label As XLabel In Me.Labels
            Select Case label.Tag1

                Case "value1"
                    label.Text = Me.ValueSet.Value1.ToString("n0", CultureInfo.CurrentCulture)

                Case "value2"
                    label.Text = Me.ValueSet.Value2.ToString("n0", CultureInfo.CurrentCulture)

                Case "value3"
                    label.Text = Me.ValueSet.Value3.ToString("n0", CultureInfo.CurrentCulture)
            End Select
            
        Next

        ' Set label colors and fonts.
        For Each label As XLabel In Me.Labels
            label.Font = font
            label.CalculateDimensions()
            Select Case label.Key
                Case "value"
                    label.Color = color

                Case "answer"
                    ' Answer labels are widened after measuring, so a measured width of 40 becomes
                    ' 64.
                    label.Width = CInt(label.Width * 1.6)
                    label.Color = keyColor

            End Select
        Next

        For Each line As XLine In Me.Lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Must run after RefreshStructureFormat, since it sums the label widths that step produces.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim i As Integer = 0
        Dim labelWidth As Integer = 0

        ' Each label adds its width plus a 2-unit gap, the last one included: widths 30, 64 and 30
        ' give 30+2+64+2+30+2 = 130. SetLocationLeft steps by the same gap, so the two must change
        ' together.
        For i = 0 To Me.Labels.Count - 1
            labelWidth += Me.Labels(i).Width + 2
        Next

        Me.InnerWidth = labelWidth
        Me.OuterWidth = labelWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        Dim height As Integer

        ' Height comes from the first label only, so at least one label must exist, which needs
        ' CreateStructure to have run with a known activity type.
        height = Me.Labels(0).Height

        Me.InnerHeight = height

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Set the left location for each label.
        Dim label As XLabel
        ' Labels start after the numbering area and run left to right in the order CreateStructure
        ' added them.
        Dim currentLabelXPos As Integer = left + Me.ExerciseNumberingAreaWidth

        For Each label In Me.Labels
            label.Left = currentLabelXPos
            currentLabelXPos += label.Width + 2
        Next

        ' Each answer line is stretched across exactly the answer label it belongs to, matched by
        ' Tag1; beforeAfter scans every label because it has two answers to place.
        Select Case Me.ValueSet.ActivityType
            Case "before"
                For Each label In Me.Labels
                    If label.Tag1 = "value1" Then
                        Me.Lines("answerLine1").X1 = label.Left
                        Me.Lines("answerLine1").X2 = label.Left + label.Width
                        Exit For
                    End If
                Next


            Case "after"
                For Each label In Me.Labels
                    If label.Tag1 = "value2" Then
                        Me.Lines("answerLine1").X1 = label.Left
                        Me.Lines("answerLine1").X2 = label.Left + label.Width
                        Exit For
                    End If
                Next

            Case "between"
                For Each label In Me.Labels
                    If label.Tag1 = "value2" Then
                        Me.Lines("answerLine1").X1 = label.Left
                        Me.Lines("answerLine1").X2 = label.Left + label.Width
                        Exit For
                    End If
                Next

            Case "beforeAfter"
                For Each xLabel As XLabel In Me.Labels
                    If xLabel.Tag1 = "value1" Then
                        Me.Lines("answerLine1").X1 = xLabel.Left
                        Me.Lines("answerLine1").X2 = xLabel.Left + xLabel.Width
                    End If
                    If xLabel.Tag1 = "value3" Then
                        Me.Lines("answerLine2").X1 = xLabel.Left
                        Me.Lines("answerLine2").X2 = xLabel.Left + xLabel.Width
                    End If
                Next

        End Select

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' Set the label location.
        Dim label As XLabel = Nothing
        For Each label In Me.Labels
            label.Top = Me.Top
        Next

        ' Set the line locations.
        For Each line As XLine In Me.Lines
            ' label is the last one the loop visited; since all labels share the same top, each
            ' line sits at the labels' bottom edge, and it is horizontal because Y2 equals Y1.
            line.Y1 = label.Top + label.Height
            line.Y2 = line.Y1
        Next

    End Sub

    ''' <summary>
    ''' Recolours only the answer labels, the same ones RefreshStructureFormat gave keyColor.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each label As XLabel In Me.Labels
            If label.Key = "answer" Then
                label.Color = keyColor
            End If
        Next

    End Sub

    Public Overrides Function Edit() As Boolean

        Using editor As BeforeAfterBetweenEditor = New BeforeAfterBetweenEditor()
        Dim result As DialogResult = Nothing
        ' create the exercise data
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = Me.ValueSet.Value1
        result = editor.ShowDialog()

        If result = DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ' Only the first number comes from the dialog; the other two follow it, so
                ' entering 7 gives 7, 8 and 9.
                Me.ValueSet.Value1 = CInt(editor.TextBox1.Text)
                Me.ValueSet.Value2 = Me.ValueSet.Value1 + 1
                Me.ValueSet.Value3 = Me.ValueSet.Value1 + 2
                Return True
            End If
        End If
        End Using
        ' Reached when the dialog is cancelled or its text is empty.
        Return False

    End Function

    ''' <summary>
    ''' With values 7, 8 and 9, before returns 7, after and between return 8, and beforeAfter
    ''' returns "7  9" with two spaces; an unknown type yields an empty string.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Select Case Me.ValueSet.ActivityType
            Case "before"
                Return Me.ValueSet.Value1.ToString(CultureInfo.CurrentCulture)

            Case "after", "between"
                Return Me.ValueSet.Value2.ToString(CultureInfo.CurrentCulture)

            Case "beforeAfter"
                Return Me.ValueSet.Value1.ToString(CultureInfo.CurrentCulture) & "  " & Me.ValueSet.Value3.ToString(CultureInfo.CurrentCulture)

        End Select
        Return String.Empty
    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies the ValueSet reference, so the copy gets the set's own clone
        ' before going through the base class Clone overload, whose result is returned.
        Dim exercise As BeforeAfterBetweenExercise = CType(Me.MemberwiseClone(), BeforeAfterBetweenExercise)
        ' Clone the ValueSet object
        exercise.ValueSet = CType(Me.ValueSet.Clone(), BeforeAfterBetweenValueSet)
        exercise = CType(MyBase.Clone(exercise), BeforeAfterBetweenExercise)
        Return exercise

    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        Return Nothing

    End Function

#End Region

End Class
