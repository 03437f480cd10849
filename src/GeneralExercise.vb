' Lays out an exercise made of keyed labels and lines that sit on top of the base exercise's own
' position. The answer width comes from the label keyed "answer", and answer-line styling reaches
' only the lines keyed answerLine, answerLine1 and answerLine2. Position shifts move every label
' and line together with the base. Drawing paints the exercise number, then the labels, then the
' visible lines. Cloning fills a caller-supplied instance.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Items

Public MustInherit Class GeneralExercise
    Inherits Exercise
    Public MustOverride Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)

    Public ReadOnly Property Lines As XLineCollection = New XLineCollection()
    Public ReadOnly Property Labels As XLabelCollection = New XLabelCollection()
    ''' <summary>
    ''' Reads the width from the label stored under the "answer" key.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Labels("answer").Width
    End Function
    ''' <summary>
    ''' Lines with any other key keep their own visibility, color, dash style and width.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        For Each line As XLine In Lines
            Select Case line.Key
                Case "answerLine", "answerLine1", "answerLine2"
                    line.Visible = answerLineOptions.MyAnswerLineVisibility
                    line.Color = answerLineOptions.MyAnswerLineColor
                    line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                    line.Width = answerLineOptions.MyAnswerLineWidth
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Both endpoints move by the same amount, so each line keeps its length. For example, an
    ''' adjustment of 5 turns X1=10, X2=40 into 15, 45.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label1 As XLabel In Labels
            label1.Left += leftAdjustment
        Next
        For Each line1 As XLine In Lines
            line1.X1 += leftAdjustment
            line1.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of AdjustLocationLeft, applied to Top and to both Y
    ''' endpoints.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label1 As XLabel In Labels
            label1.Top += topAdjustment
        Next
        For Each line1 As XLine In Lines
            line1.Y1 += topAdjustment
            line1.Y2 += topAdjustment
        Next
    End Sub
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each label1 As XLabel In Labels
            ' The answer label is drawn only when drawKey is set, so output without the key leaves
            ' the answer out.
            If label1.Key = "answer" Then
                If drawKey Then label1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        ' Lines hidden through SetAnswerLineOptions are skipped, and lines take no string format.
        For Each line1 As XLine In Lines
            If line1.Visible Then
                line1.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The caller passes the derived instance to fill. Its read-only collection properties are
    ''' replaced through their backing fields, and a null instance throws ArgumentNullException.
    ''' </summary>
    Public Overloads Function Clone(clonedExercise As GeneralExercise) As GeneralExercise
        If clonedExercise Is Nothing Then Throw New ArgumentNullException(NameOf(clonedExercise))
        clonedExercise._Labels = CType(_Labels.Clone, XLabelCollection)
        clonedExercise._Lines = CType(_Lines.Clone, XLineCollection)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return clonedExercise
    End Function
End Class
