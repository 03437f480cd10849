' Provides a preview dialog for checking a multiple-operations problem pattern. CheckTemplate
' validates TemplateText and either shows a not-valid message or builds one sample expression and
' draws it, solution included, into PictureBox1. The sample draws random denominators from the two
' fraction property sets and numbers within RangeLow to RangeHigh, which default to 1 and 9.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel

Namespace Fractions
Public Class MultipleOperationsTemplateChecker
    Inherits AdvancedOps.ProblemPatternChecker

    Private _fractionProperties1 As New MultipleOpsFraction
    Public Property FractionProperties1 As MultipleOpsFraction
        Get
            Return _fractionProperties1
        End Get
        Set(value As MultipleOpsFraction)
            _fractionProperties1 = value
        End Set
    End Property

    Private _fractionProperties2 As New MultipleOpsFraction
    Public Property FractionProperties2 As MultipleOpsFraction
        Get
            Return _fractionProperties2
        End Get
        Set(value As MultipleOpsFraction)
            _fractionProperties2 = value
        End Set
    End Property

    Private _rangeHigh As Integer = 9
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    Public Sub New()
        'This call is required by the designer
        InitializeComponent()
        Me.Text = "Pattern Check and Preview"
    End Sub

    Public Overrides Sub CheckTemplate()
        Preview(TemplateText)
    End Sub

    Private Sub Preview(pattern As String)
        If FractionUtilities.IsValidPattern(pattern) Then
            DrawExpression(GetEquationExpression(pattern))
        Else
            DrawNotValidMessage()
        End If
    End Sub

    Private Function GetEquationExpression(pattern As String) As MultipleOperationsExpression
        Dim myRangeLow As Integer = RangeLow
        Dim myRangeHigh As Integer = RangeHigh
        ' The low bound is passed through CheckMinValue against the high bound before any values
        ' are generated.
        myRangeLow = Utilities.CheckMinValue(myRangeLow, myRangeHigh)

        Dim patternElements As List(Of String)
        Dim denominator1 As Integer
        Dim denominator2 As Integer

        'denominator random array
        Dim randomArray1() As Integer = Utilities.GetRandomIntegerArray(FractionProperties1.Denominators, 200)
        'denominator 2 random array 
        Dim randomArray2() As Integer = Utilities.GetRandomIntegerArray(FractionProperties2.Denominators, 200)

        'get new multipleOperationsExpression object
        Dim myExpression As New MultipleOperationsExpression
        myExpression.Pattern = pattern

        'clear ParseComponents
        myExpression.ParseComponents.Clear()

        patternElements = MultipleOperationsUtilities.GetPatternElements(myExpression.Pattern)

        ' Each denominator is picked by indexing a 200-element random array built from that
        ' fraction's allowed denominators.
        denominator1 = randomArray1(Utilities.GetRandomCounter200())
        denominator2 = randomArray2(Utilities.GetRandomCounter200())

        MultipleOperationsUtilities.GetExpressionParseComponents(
            myExpression,
            patternElements,
            FractionProperties1,
            FractionProperties2,
            denominator1,
            denominator2,
            myRangeLow,
            myRangeHigh)

        ' Process must precede SetDisplayValue so the display row can include the computed
        ' solution; fonts and colors are applied before the location steps, which read each
        ' component's Width.
        myExpression.Process()
        myExpression.SetDisplayValue()

        ' Red is the key color, so the solution stands out from the black expression.
        myExpression.Refresh(ExpressionFont,
                             System.Drawing.Color.Black,
                             System.Drawing.Color.Red)

        'calculate mathExpression width/height
        myExpression.CalculateWidth()
        myExpression.CalculateHeight()

        'set left top location for the first display component
        myExpression.SetLocationLeft(10)
        myExpression.SetLocationTop(10)

        Return myExpression

    End Function

    Private Sub DrawExpression(myExpression As MultipleOperationsExpression)
        Dim mySize As Size
        mySize.Width = PictureBox1.Width
        mySize.Height = PictureBox1.Height

        ' The old image is kept until the new bitmap is assigned, then disposed, so the picture
        ' box never holds a disposed image.
        Dim oldImage As System.Drawing.Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(mySize.Width, mySize.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(PictureBox1.Image)

            g.Clear(System.Drawing.Color.White)
            Using myStringFormat As New StringFormat
                ' drawKey is True so the preview shows the solution; toPrinter is False and the
                ' zoom is 1.
                myExpression.Draw(g, 0, 0, 1.0F, myStringFormat, True, False)
            End Using
        End Using

        PictureBox1.Refresh()
    End Sub
End Class
End Namespace
