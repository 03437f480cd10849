' Previews a multiple-operations pattern. CheckTemplate passes TemplateText to Preview, which
' checks it with MultipleOperationsUtilities.IsValidPattern. If the pattern is valid, Preview
' builds an expression from the range, exponent and decimal settings and ExpressionFont, then
' draws it. If not, it shows the not-valid message. Each redraw replaces the picture box bitmap.
Namespace AdvancedOps
Public Class MultipleOperationsTemplateChecker

    Private m_expressionFont As Font

    ''' <summary>
    ''' The default range is 1 to 9, passed to GetEquationExpression as low and high.
    ''' </summary>
    Public Property RangeHigh() As Integer = 9
    Public Property RangeLow() As Integer = 1
    ''' <summary>
    ''' These settings are kept as strings and passed through unchanged.
    ''' </summary>
    Public Property DecimalPlaces() As String = CStr(0)
    Public Property MaxDecimalPlaces() As String = "3 decimals"
    Public Property Exponents() As String = CStr(2)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.Text = "Pattern Check and Preview"

    End Sub

    ''' <summary>
    ''' Runs on form load and on each button click.
    ''' </summary>
    Public Overrides Sub CheckTemplate()
        Me.Preview(Me.TemplateText)
    End Sub

    Private Sub Preview(ByVal pattern As String)

        If MultipleOperationsUtilities.IsValidPattern(pattern) Then
            Dim equationExpression As MultipleOperationsExpression = MultipleOperationsUtilities.GetEquationExpression(pattern, Me.RangeLow, Me.RangeHigh, Me.Exponents, Me.DecimalPlaces, Me.MaxDecimalPlaces, Me.ExpressionFont)
            Me.DrawExpression(equationExpression)
        Else
            Me.DrawNotValidMessage()
        End If
    End Sub

    Private Sub DrawExpression(ByVal myExpression As MultipleOperationsExpression)
        Dim mySize As New Size()
        mySize.Width = Me.PictureBox1.Width
        mySize.Height = Me.PictureBox1.Height
        Dim oldImage As Image = Me.PictureBox1.Image
        ' The new bitmap takes the box's current size. The old image is disposed only after it has
        ' been replaced, so the box never shows a disposed image.
        Me.PictureBox1.Image = New Bitmap(mySize.Width, mySize.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Dim myGraphics As Graphics = Graphics.FromImage(Me.PictureBox1.Image)
        myGraphics.Clear(Color.White)
        Dim myStringFormat As New StringFormat()
        ' The expression is drawn at the origin with zoom 1.
        myExpression.Draw(myGraphics, 0, 0, 1.0F, myStringFormat, True, False)
        myStringFormat.Dispose()
        myGraphics.Dispose()
        Me.PictureBox1.Refresh()
    End Sub

End Class
End Namespace
