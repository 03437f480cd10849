' Lays out and draws a single equation exercise. An "expression" label and an "answer" label sit
' side by side after the exercise number, and an answer line runs under the answer label.
' CreateStructure creates the empty parts, RefreshStructureFormat fills in text, fonts and colours
' and measures each label, CalculateDimensions sums those sizes, and SetLocationLeft and
' SetLocationTop position everything. The answer label is drawn only for the answer key.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region 'Option Statements

#Region " Imports Statements "

Imports System.Drawing.Drawing2D
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common

#End Region 'Imports Statements

Namespace Algebra

    Public Class PreAlgebraEquations1SideExercise
        Inherits Items.Exercise

#Region " Private Class Members "

        ''' <summary>
        ''' Labels are looked up by the keys "expression" and "answer", so CreateStructure must add
        ''' both before any sizing or placing call.
        ''' </summary>
        Private _labels As New XLabelCollection
        Private _lines As New XLineCollection
        ''' <summary>
        ''' Supplies the expression and answer text for the labels and for AcquireStringSolution.
        ''' </summary>
        Private _valueSet As New PreAlgebraEquations1SideValueSet

#End Region 'Private Class Members

#Region " Public Constructors "

        Public Sub New(ByVal valueSet As PreAlgebraEquations1SideValueSet)
            MyBase.New()

            ' Stores the value set that the parent's CreateExercises passes in; the parent sets
            ' ExerciseIndex afterwards.
            Me._valueSet = valueSet
        End Sub

#End Region 'Public Constructors

#Region " Public Overridden Methods "

        ''' <summary>
        ''' Clearing first means repeated calls, such as one after opening and one after generating,
        ''' do not add duplicate keys. The expression label is added before the answer label, which
        ''' fixes their left-to-right order.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            'Clear the XItemCollections
            Me._labels.Clear()
            Me._lines.Clear()

            'Add the labels
            Dim label As New XLabel With {
                .Alignment = StringAlignment.Center
            }
            Me._labels.Add(label, "expression")

            label = New XLabel With {
                .Alignment = StringAlignment.Center
            }
            Me._labels.Add(label, "answer")

            'Add the lines
            Dim line As New XLine

            Me._lines.Add(line, "answer")
        End Sub

        ''' <summary>
        ''' The answer label takes keyColor instead of the normal colour. Each label measures itself
        ''' once its text and font are set, so CalculateDimensions can rely on the widths.
        ''' </summary>
        Public Shadows Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            'Labels
            For Each label As XLabel In Me._labels
                label.Font = font
                label.Color = color

                Select Case label.Key
                    Case "expression"
                        label.Text = Me._valueSet.Expression

                    Case "answer"
                        label.Text = Me._valueSet.Answer
                        label.Color = keyColor

                    Case Else

                End Select

                label.CalculateDimensions()
            Next

            'Lines
            For Each line As XLine In Me._lines
                line.Color = color
            Next
        End Sub

        Public Overrides Sub CalculateDimensions()
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' For example, an expression 80 wide and an answer 30 wide give InnerWidth 110; OuterWidth
        ''' adds the numbering area.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim index As Integer = 0
            Dim labelsWidth As Integer = 0

            For index = 0 To Me._labels.Count - 1
                labelsWidth += Me._labels(index).Width
            Next

            Me.InnerWidth = labelsWidth
            Me.OuterWidth = labelsWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' The height comes from the expression label alone; both labels use the same font.
            Me.InnerHeight = Me._labels("expression").Height
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Me._labels("answer").Width
        End Function

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            ' For example, with left 100, numbering width 20 and expression width 80, the
            ' expression starts at 120 and the answer at 200.
            Dim labelLeft As Integer = left + Me.ExerciseNumberingAreaWidth

            For Each label As XLabel In Me._labels
                label.Left = labelLeft
                labelLeft += label.Width
            Next

            'Locate the answer line
            Me._lines("answer").X1 = Me._labels("answer").Left
            ' The answer line runs from the answer label's left edge to the right edge of the
            ' column.
            Me._lines("answer").X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            For Each label As XLabel In Me._labels
                label.Top = Me.Top
            Next

            'Locate the answer line
            Me._lines("answer").Y1 = Me._labels("answer").Top + Me._labels("answer").Height
            ' Y1 and Y2 are equal, so the line is horizontal along the bottom of the answer label.
            Me._lines("answer").Y2 = Me._labels("answer").Top + Me._labels("answer").Height
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            Me._labels("answer").Color = keyColor
        End Sub

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            For Each line As XLine In Me._lines
                ' Only the line keyed "answer" takes these settings; CreateStructure creates no
                ' other line.
                If line.Key = "answer" Then
                    line.Visible = answerLineOptions.MyAnswerLineVisibility
                    line.Color = answerLineOptions.MyAnswerLineColor
                    line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                    line.Width = answerLineOptions.MyAnswerLineWidth
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shows the no-editor message and returns False, so the set's EditItem leaves the answer
        ''' bank unchanged.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireStringSolution() As String
            'THIS IS ONLY FOR THE ANSWER KEY
            Return Me._valueSet.Answer
        End Function

        ''' <summary>
        ''' Labels and both ends of every line move by the same amount, so their positions relative
        ''' to each other stay the same.
        ''' </summary>
        Public Overloads Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each label As XLabel In Me._labels
                label.Left += leftAdjustment
            Next

            For Each line As XLine In Me._lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub

        Public Overloads Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each label As XLabel In Me._labels
                label.Top += topAdjustment
            Next

            For Each line As XLine In Me._lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        Public Overrides Function Clone() As Object
            Dim newExercise As PreAlgebraEquations1SideExercise = CType(Me.MemberwiseClone(), PreAlgebraEquations1SideExercise)
            ' Replaces the memberwise-copied references with clones of the value set, both
            ' collections and the number label.
            newExercise._valueSet = CType(Me._valueSet.Clone(), PreAlgebraEquations1SideValueSet)
            newExercise._labels = CType(Me._labels.Clone(), XLabelCollection)
            newExercise._lines = CType(Me._lines.Clone(), XLineCollection)

            newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

            Return newExercise
        End Function

        Public Overrides Sub Draw(ByVal graphics As Graphics,
                                  ByVal offsetLeft As Integer,
                                  ByVal offsetTop As Integer,
                                  ByVal zoom As Single,
                                  ByVal myStringFormat As StringFormat,
                                  ByVal drawKey As Boolean,
                                  ByVal toPrinter As Boolean)
            'Draw the exercise number
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'Draw the labels
            For Each label As XLabel In Me._labels
                ' The answer label is drawn only when drawKey is set, so student copies show an
                ' empty answer line.
                If label.Key = "answer" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            'Draw the lines
            For Each line As XLine In Me._lines
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub

        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function

#End Region 'Public Overridden Methods

    End Class

End Namespace
