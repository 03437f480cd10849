' Presents an equation exercise by wrapping an EquationsExpression and forwarding sizing,
' positioning, colouring, drawing, XML output and answer text to it. The Exercise base keeps the
' exercise number label and the outer geometry. Layout starts in CalculateDimensions, which
' derives the widths and height from the expression. The SetLocation and AdjustLocation overrides
' then move the base first and the expression second by the same values, so the number area and
' the equation stay aligned. Draw paints the number label and then the expression.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace Algebra
    Public Class EquationsIExercise
        Inherits Exercise

#Region "Properties"
        ''' <summary>
        ''' Holds the equation content and its answer. Almost every method here delegates to it, so
        ''' it has to be set before they run; the constructor sets it.
        ''' </summary>
        Public Property Expression As EquationsExpression

#End Region 'Properties	

#Region "Constructors"
        Public Sub New(expression As EquationsExpression)
            MyBase.New
            Me.Expression = expression
        End Sub
#End Region 'Constructors	

#Region "Public Methods"
        Public Overrides Sub CreateStructure()
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return Me.Expression.AcquireAnswerWidth
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
            Me.Expression.SetAnswerLineOptions(answerLineOptions)
        End Sub

        Public Sub RefreshStructureFormat(font As Font,
                                      color As Color,
                                      keyColor As Color)
            Me.Expression.Refresh(font, color, keyColor)
        End Sub 'RefreshStructureFormat

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            Me.Expression.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Sub CalculateDimensions()
            ' Adds 4 units of padding on each side of the expression. For an expression 100 wide
            ' and a numbering area 30 wide, InnerWidth is 108 and OuterWidth is 138.
            MyBase.InnerWidth = Me.Expression.CalculateWidth() + 4 + 4
            MyBase.OuterWidth = MyBase.InnerWidth + MyBase.ExerciseNumberingAreaWidth
            MyBase.InnerHeight = Me.Expression.CalculateHeight()
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' The 4 passed here equals the left padding added in CalculateDimensions, so the
            ' expression is placed inside the padded area, after the numbering column.
            Me.Expression.SetLocationLeft(left, MyBase.ExerciseNumberingAreaWidth, 4, columnWidth)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            Me.Expression.SetLocationTop(top)
        End Sub

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            Me.Expression.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            Me.Expression.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub Draw(graphics As Graphics,
                         offsetLeft As Integer,
                         offsetTop As Integer,
                         zoom As Single,
                         myStringFormat As StringFormat,
                         drawKey As Boolean,
                         toPrinter As Boolean)
            MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Me.Expression.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            ' With no writer, nothing is written and Nothing is returned. Otherwise the
            ' expression's XML is nested inside an Exercise element, and the writer returned by
            ' the expression is the one that closes the element and is passed back.
            If writer IsNot Nothing Then
                writer.WriteStartElement("Exercise")
                writer = Me.Expression.WriteXml(writer)
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Dim solution As String = String.Empty
            ' An empty answer is reported as the text None rather than as an empty string.
            If Me.Expression.Answer = String.Empty Then
                solution = "None"
            Else
                solution = Me.Expression.Answer
            End If
            Return solution
        End Function

        Public Overrides Function Edit() As Boolean
            ' No editor exists for this exercise type, so the user is told so and False is
            ' returned.
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies only field references, so the expression and the number label
            ' are replaced with their own clones. Without this, the copy and the original would
            ' share them, and positioning or recolouring one would change the other.
            Dim iExercise As EquationsIExercise = DirectCast(Me.MemberwiseClone(), EquationsIExercise)
            iExercise.Expression = DirectCast(Me.Expression.Clone, EquationsExpression)
            iExercise.ExerciseNumber = DirectCast(MyBase.ExerciseNumber.Clone, XLabel)
            Return iExercise
        End Function
#End Region 'Public Methods	
    End Class
End Namespace
