' Presents one simplify-expression exercise on a worksheet by wrapping a SimplifyExpression and
' passing most layout, formatting and drawing work to it. Each location setter or adjuster first
' updates the base exercise and then moves the expression by the same amount. Drawing puts the
' exercise number first and then the expression. XML output nests the expression's XML inside an
' Exercise element. Cloning makes separate copies of the expression and the number label.
Imports System.Drawing.Drawing2D
Imports System.Xml
Namespace Algebra
Public Class SimplifyExpressionsExercise : Inherits Items.Exercise
    Public Property Expression As SimplifyExpression

    Public Sub New(expression As SimplifyExpression)
        Me.Expression = expression
    End Sub

    ''' <summary>
    ''' Does nothing here, because the structure comes from the expression passed to the
    ''' constructor.
    ''' </summary>
    Public Overrides Sub CreateStructure()
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Expression.AcquireAnswerWidth()
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        Expression.SetAnswerLineOptions(answerLineOptions)
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        Expression.Refresh(font, color, keyColor)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Expression.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Adds 4 units of padding on each side of the expression. For example, an expression width
        ' of 100 gives InnerWidth 108, and OuterWidth adds the numbering area to that.
        InnerWidth = Expression.CalculateWidth() + 4 + 4
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
        InnerHeight = Expression.CalculateHeight()
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The 4 passed here matches the left padding added in CalculateDimensions, so the
        ' expression starts after the numbering area plus that padding.
        Expression.SetLocationLeft(left, ExerciseNumberingAreaWidth, 4, columnWidth)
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

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                              myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' Draw exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

#Region "Xml Functions"
    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        ' With a null writer nothing is written and Nothing is returned.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")
            ' The expression writes its own content inside the open Exercise element, and the
            ' writer it returns is the one that gets closed and passed back.
            writer = Expression.WriteXml(writer)
            writer.WriteEndElement() ' Ends Exercise element
        End If
        Return writer
    End Function
#End Region

    Public Overrides Function AcquireStringSolution() As String
        Dim solution = String.Empty
        ' An empty answer is reported as "None". Otherwise only the value of the first
        ' non-fractional component of the answer group is returned.
        If Expression.Answer = String.Empty Then
            solution = "None"
        Else
            solution = Expression.AnswerGroup.NonFractionalComponents(0).Value

        End If
        Return solution
    End Function

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        ' Returning False tells the caller that nothing was edited.
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim newItem As SimplifyExpressionsExercise
        ' MemberwiseClone copies references, so the expression and the exercise number are
        ' replaced with their own clones to keep edits to the copy away from the original.
        newItem = MyBase.MemberwiseClone()
        newItem.Expression = CType(Expression.Clone(), SimplifyExpression)
        newItem.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
        Return newItem
    End Function

End Class
End Namespace
