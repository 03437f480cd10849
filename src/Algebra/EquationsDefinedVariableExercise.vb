' Wraps one EquationsDefinedVariableExpression as a worksheet exercise and hands almost every
' layout, formatting, drawing, answer and XML step to that expression. Sizing and placement add a
' numbering area and a fixed offset around the expression. Each location setter updates the base
' item first and then moves the expression by the same amount, so the number label and the
' expression stay aligned.
Imports System.Xml

Namespace Algebra
Public Class EquationsDefinedVariableExercise
    Inherits MathResourceStudio7.Items.Exercise

    Public Property Expression As EquationsDefinedVariableExpression

    Public Sub New(expression As EquationsDefinedVariableExpression)

        Me.Expression = expression

    End Sub

    Public Overrides Sub CreateStructure()

    End Sub

#Region "Answer Lines"
    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return (Expression.AcquireAnswerWidth)

    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)

        Expression.SetAnswerLineOptions(answerLineOptions)

    End Sub

#End Region 'Answer Lines

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)

        Expression.Refresh(font, color, keyColor)

    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)

        Expression.RefreshKeyColor(keyColor)

    End Sub

    Public Overrides Sub CalculateDimensions()

        ' Adds 4 + 4 to the expression's width; for example, an expression 100 wide gives
        ' InnerWidth 108, and a numbering area of 30 then gives OuterWidth 138.
        InnerWidth = Expression.CalculateWidth() + 4 + 4
        OuterWidth = InnerWidth + Me.ExerciseNumberingAreaWidth
        InnerHeight = Expression.CalculateHeight

    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)
        ' The expression starts after the numbering area and is shifted by the same 4 that
        ' CalculateDimensions adds, which keeps the drawing inside the computed width.
        Expression.SetLocationLeft(left, Me.ExerciseNumberingAreaWidth, 4, columnWidth)

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        Expression.SetLocationTop(top)

    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Expression.AdjustLocationLeft(leftAdjustment)

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Expression.AdjustLocationTop(topAdjustment)

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter

        ' A null writer is returned as is, and nothing is written.
        If (writer IsNot Nothing) Then

            writer.WriteStartElement("Exercise")
            ' The expression writes its own content inside the Exercise element, and the writer it
            ' returns is the one used to close that element.
            writer = Expression.WriteXml(writer)

            writer.WriteEndElement()

        End If

        Return (writer)

    End Function

#Region "Answer Bank"
    Public Overrides Function AcquireStringSolution() As String

        Dim solution = String.Empty

        ' An empty Answer is listed in the answer bank as "None"; otherwise the bank shows
        ' Solution rather than Answer.
        If (Expression.Answer = String.Empty) Then
            solution = "None"
        Else
            solution = Expression.Solution
        End If

        Return (solution)

    End Function

#End Region

    Public Overrides Function Edit() As Boolean

        Utilities.ShowNoEditorMessage()
        ' Returning False tells the caller that nothing was edited.
        Return False

    End Function

    Public Overrides Function Clone() As Object

        Dim miClone As EquationsDefinedVariableExercise
        ' MemberwiseClone copies only references, so the next two lines replace the expression and
        ' the number label; without them, moving the clone would also move the original.
        miClone = DirectCast(MemberwiseClone(), EquationsDefinedVariableExercise)

        miClone.Expression = DirectCast(Expression.Clone(), EquationsDefinedVariableExpression)
        miClone.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)

        Return (miClone)

    End Function

End Class
End Namespace
