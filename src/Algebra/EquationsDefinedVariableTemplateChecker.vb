' Builds a preview of an equation pattern, run when the form loads and whenever the check button
' is clicked. If the pattern in TemplateText is valid, it is filled with random numbers and drawn
' into PictureBox1; otherwise a red message is drawn there. Preview picks one variable value
' first. GetEquationExpression then walks the pattern one character at a time, turning placeholder
' letters and symbols into parse components, and rebuilds the expression up to 21 times until its
' solution passes the limits. All random values come from the shared FormWorkspace.MyRandom, so
' every check shows a new example.
Namespace Algebra
Public Class EquationsDefinedVariableTemplateChecker

    ''' <summary>
    ''' Created once in the constructor at 10.5 points and handed to every preview expression's
    ''' Refresh call.
    ''' </summary>
    Private m_expressionFont As Font
    Private m_myRandom As New Random

#Region " Properties "

    ''' <summary>
    ''' Must be set before the form is shown, because Load previews it at once.
    ''' </summary>
    Public Property TemplateText As String

    ''' <summary>
    ''' Inclusive upper bound for random "n" and "d" numbers; the variable value uses only 70% of
    ''' it.
    ''' </summary>
    Public Property RangeHigh As Integer = 9

    Public Property RangeLow As Integer = 1

    Public Property DecimalPlaces As String = 0

    ''' <summary>
    ''' Copied onto each expression, and also used to round the solution when it has more decimal
    ''' places than this.
    ''' </summary>
    Public Property MaxDecimalPlaces As Integer = 3

    Public Property Exponents As String = 2

    Public Property LimitNegativeSolutions As Boolean

    ''' <summary>
    ''' When True, any attempt whose solution has a fractional part is discarded and rebuilt.
    ''' </summary>
    Public Property LimitFractionalSolutions As Boolean

    ''' <summary>
    ''' May hold several letters separated by "|", and one is picked at random per preview, so "x|y"
    ''' shows either x or y.
    ''' </summary>
    Public Property VariableLetter As String = "y"

    Public Property DotForMultiplication As Boolean

    Public Property PreventConsecutiveSymbols As Boolean

    Public Property VariableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide

#End Region

#Region " Constructors "

    ''' <summary>
    ''' InitializeComponent must run first because it creates the labels whose fonts are set next;
    ''' each font reuses the system message box font's name and style with a fixed point size.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Initialize fonts with values from system message font
        ' These fonts are good for desktop applications, but not for High DPI (like the Microsoft Surface Book)
        Dim sf As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(sf.Name, 9.0F, sf.Style)
        RadLabel1.Font = New Font(sf.Name, 9.75F, sf.Style)
        RadLabel2.Font = New Font(sf.Name, 9.75F, sf.Style)
        m_expressionFont = New Font(sf.Name, 10.5F, sf.Style)
        Text = "Pattern Check and Preview"

    End Sub

#End Region

#Region "Formload"

    ''' <summary>
    ''' Draws a preview as soon as the dialog opens, with no click needed.
    ''' </summary>
    Private Sub EquationsDefinedVariableTemplateChecker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CheckTemplate()
    End Sub

#End Region

#Region " CheckTemplate "

    ''' <summary>
    ''' Each click redraws from the same pattern with new random values.
    ''' </summary>
    Public Sub ButtonCheckTemplate_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCheckTemplate.Click
        CheckTemplate()
    End Sub

    Private Sub CheckTemplate()
        Preview(TemplateText)
    End Sub

#End Region

#Region " Preview Pattern "

    Private Sub Preview(pattern As String)

        'Show example of question text when substituting values
        If EquationDefinedVariableUtilities.IsValidPattern(pattern) Then
            'First create random variable value.
            Dim newVariableValue As Integer
            ' Initialize the attempt counter.
            Dim maxAttempts As Integer = 0
            ' Makes up to 11 draws to avoid a zero variable value; if every draw is zero, which
            ' needs a range that includes 0, the zero is kept.
            Do
                ' The variable value is drawn from RangeLow up to 70% of RangeHigh, inclusive. For
                ' example, RangeHigh 9 gives CInt(6.3) = 6, so the value is 1 to 6. If RangeLow
                ' is greater than that bound, the value is RangeLow.
                newVariableValue = FormWorkspace.MyRandom.Next(RangeLow, Math.Max(RangeLow, CInt(RangeHigh * .7) + 1))
                If newVariableValue <> 0 Then Exit Do
                maxAttempts += 1
            Loop While maxAttempts <= 10

            'Get Expression 
            Dim myEquationExpression As EquationsDefinedVariableExpression
            ' The same value fills every "v" and steers the factor and multiple choices, so the
            ' statement below matches the expression.
            myEquationExpression = GetEquationExpression(pattern, newVariableValue)

            ' Uses the letter chosen inside GetEquationExpression, for example "Evaluate each
            ' expression when y = 4".
            Dim myStatement As String = "Evaluate each expression when " & myEquationExpression.VariableLetter & " = " & newVariableValue

            If myStatement.Trim <> String.Empty Then
                RadLabel2.Text = myStatement.Trim
            End If

            'Draw the expression to the picture box
            DrawExpression(myEquationExpression)
        Else
            ' Reached for any pattern that IsValidPattern rejects; nothing is parsed in that case.
            DrawNotValidMessage()
        End If
    End Sub

    ''' <summary>
    ''' Turns the pattern into parse components with random values, solves it, then formats, sizes
    ''' and positions the result for drawing.
    ''' </summary>
    Private Function GetEquationExpression(pattern As String, variableValue As Integer) As EquationsDefinedVariableExpression

        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh

        lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)
        Dim exponentValues() As Integer = MyMath.Utilities.GetExponents(Me.Exponents, 10)
        Dim decimalPlaceValues() As Integer = MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 10)

        Dim component As ParseComponent

        Dim operand As String = String.Empty
        Dim n As Integer
        Dim nd As Integer
        Dim decimalValue As String = String.Empty
        Dim exponent As String = String.Empty

        Dim number As Integer

        Dim myValue As Decimal
        Dim nonZero As Boolean

        Dim lookAheadTwo As String = String.Empty
        Dim lookAheadFour As String = String.Empty
        Dim isDivision As Boolean

        'Parse and replace entire test question
        Dim myExpression As New EquationsDefinedVariableExpression
        myExpression.MaxDecimalPlaces = Me.MaxDecimalPlaces
        myExpression.Pattern = StringUtilities.StripSpaces(pattern)

        ' One "/" anywhere in the pattern makes every "n" and "d" retry zero draws, not only those
        ' next to the division.
        If myExpression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
            isDivision = True
        Else
            isDivision = False
        End If

        ' Up to 21 passes; each pass clears the components and resets both look-ahead strings, so
        ' a rejected attempt is rebuilt from scratch. If no pass succeeds, the last one is kept.
        For counter As Integer = 0 To 20
            myExpression.ParseComponents.Clear()
            lookAheadFour = String.Empty
            ' lookAheadTwo loses its first character before each Select, so it holds the text
            ' after the current character. In "{n}/{v}" at the "n" it is "}/{v}", which takes the
            ' GetRandomMultiple branch with a limit of highValue * 5.
            lookAheadTwo = myExpression.Pattern

            nonZero = False
            For i As Integer = 0 To myExpression.Pattern.Length - 1
                operand = myExpression.Pattern.Substring(i, 1)
                lookAheadTwo = lookAheadTwo.Substring(1)
                Select Case operand
                    Case "v" 'Variable
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, CStr(variableValue))
                        myExpression.ParseComponents.Add(component)
                    Case "n" 'Number
                        If isDivision Then
                            Dim maxAttempts As Integer = 0
                            Do
                                ' lookAheadFour holds up to four characters before the current
                                ' one. In "{v}/{n}" at the "n" it is "v}/{", so the number comes
                                ' from GetRandomFactor of the variable value.
                                If lookAheadFour.StartsWith("v}/{") Then
                                    number = MyMath.Utilities.GetRandomFactor(variableValue)
                                ElseIf lookAheadTwo.StartsWith("}/{v") Then
                                    number = MyMath.Utilities.GetRandomMultiple(variableValue, highValue * 5)
                                Else
                                    number = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                End If
                                If number <> 0 Then Exit Do
                                maxAttempts += 1
                            Loop While maxAttempts <= 10
                        Else
                            number = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                        End If
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, CStr(number))
                        myExpression.ParseComponents.Add(component)
                    Case "d" 'Decimal number
                        If isDivision Then
                            Dim maxAttempts As Integer = 0
                            Do
                                n = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                If n <> 0 Then Exit Do
                                maxAttempts += 1
                            Loop While maxAttempts <= 10
                        Else
                            n = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                        End If

                        ' The decimal place count is picked from the ten-entry array built from
                        ' DecimalPlaces, using the index returned by GetDecimalCounterToTen.
                        nd = decimalPlaceValues(MyMath.Utilities.GetDecimalCounterToTen)
                        decimalValue = GetDecimalValue(n, nd)
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, decimalValue)
                        myExpression.ParseComponents.Add(component)
                    Case "e" 'Exponent
                        ' Exponents is picked the same way from the ten-entry exponent array.
                        exponent = CStr(exponentValues(MyMath.Utilities.GetDecimalCounterToTen))
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, exponent)
                        myExpression.ParseComponents.Add(component)
                    Case "("
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, operand)
                        myExpression.ParseComponents.Add(component)
                    Case ")"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "*"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "/"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "+"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "-"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "["
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "]"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "{"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, operand)
                        myExpression.ParseComponents.Add(component)
                    Case "}"
                        component = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, operand)
                        myExpression.ParseComponents.Add(component)
                    ' "=", spaces and any unknown character add no component, so they are skipped
                    ' without error.
                    Case "="
                    Case " "
                    Case Else
                End Select
                ' Appended after the Select, so while a character is handled it is not yet in
                ' lookAheadFour.
                lookAheadFour += operand
                If lookAheadFour.Length > 4 Then lookAheadFour = lookAheadFour.Substring(1)
            Next

            ' Parse values must be set before CalculateSolution; a False result sends the loop to
            ' the next pass.
            myExpression.SetParseValue()
            If Not myExpression.CalculateSolution Then Continue For
            If LimitNegativeSolutions Then
                If myExpression.SolutionValue < 0 Then Continue For
            End If
            If LimitFractionalSolutions Then
                ' Make sure answer is a whole number
                myValue = Decimal.Truncate(myExpression.SolutionValue)
                ' For a solution of 7.5, the truncated value is 7, so the difference of 0.5
                ' rejects the attempt.
                If myExpression.SolutionValue - myValue <> 0 Then Continue For
            End If

            Exit For
        Next

        ' A solution of 2.34567 has five decimal places; with MaxDecimalPlaces 3 it is rounded to
        ' 2.346 before being formatted for the current culture.
        Dim dec As Integer = MyMath.Utilities.GetNumberOfDecimalPlaces(myExpression.SolutionValue)
        If dec > MaxDecimalPlaces Then
            myExpression.SolutionValue = Math.Round(myExpression.SolutionValue, MaxDecimalPlaces)
        End If
        myExpression.Solution = MyMath.Utilities.NumberToCurrentCultureFormat(myExpression.SolutionValue)

        'Make random variable name
        Dim separator As Char = "|"c
        Dim newArray() As String = VariableLetter.Split(separator)
        Dim arraySize As Integer = newArray.Length
        ' Random.Next(arraySize) returns 0 to arraySize - 1, so it always indexes a valid entry,
        ' even when there is no "|".
        Dim selectVariable As Integer = FormWorkspace.MyRandom.Next(arraySize)
        myExpression.VariableLetter = newArray(selectVariable)

        myExpression.DotForMultiplication = DotForMultiplication
        myExpression.PreventConsecutiveSymbols = PreventConsecutiveSymbols
        ' The display values and the font refresh come before the width and height are computed,
        ' and the expression is then placed 10 pixels from the left and top.
        myExpression.SetDisplayValue()
        myExpression.Refresh(m_expressionFont, Color.Black, Color.Red)
        myExpression.SetAnswerLineVisibility(False)
        myExpression.CalculateWidth()
        myExpression.CalculateHeight()
        myExpression.SetLocationLeft(10, 0, 0, 0)
        myExpression.SetLocationTop(10)
        Return myExpression

    End Function

    ''' <summary>
    ''' The integer is scaled by 0.1 raised to decimalPlace. For example, value 7 with decimalPlace
    ''' 2 gives 0.01 * 7 = 0.07, formatted to two places.
    ''' </summary>
    Private Function GetDecimalValue(value As Integer, decimalPlace As Integer) As String
        'Use the decimalPlace increment value to determine the number decimal places
        Dim increment As Decimal = 0.1 ^ decimalPlace
        Dim myValue As Decimal = value * increment
        Return MyMath.Utilities.FormatNumber(myValue, decimalPlace, False)
    End Function

    Private Sub DrawExpression(myExpression As EquationsDefinedVariableExpression)
        Dim size As Size
        size.Width = PictureBox1.Width
        size.Height = PictureBox1.Height
        ' The old bitmap is disposed only after the PictureBox holds the new one, so the control
        ' never points at a disposed image.
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(size.Width, size.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Dim graphic As Graphics = Graphics.FromImage(PictureBox1.Image)
        graphic.Clear(Color.White)
        Dim stringformat As New StringFormat
        ' Draws from the origin at scale 1; the expression was already placed at offset 10, 10 in
        ' GetEquationExpression.
        myExpression.Draw(graphic, 0, 0, 1.0F, stringformat, True, False)
        stringformat.Dispose()
        graphic.Dispose()

        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Uses the same bitmap swap as DrawExpression but draws a red XLabel instead of an expression.
    ''' </summary>
    Private Sub DrawNotValidMessage()
        Dim size As Size
        size.Width = PictureBox1.Width
        size.Height = PictureBox1.Height
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(size.Width, size.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Dim graphic As Graphics = Graphics.FromImage(PictureBox1.Image)
        graphic.Clear(Color.White)

        Dim labelQuestion As New Components.XLabel
        labelQuestion.Text = "Not a valid pattern."
        Dim labelFont As New Font(Me.Font.Name, 10.5F, Me.Font.Style)
        labelQuestion.Font = labelFont
        ' The label's dimensions are computed from its text and font before it is positioned and
        ' drawn.
        labelQuestion.CalculateDimensions()
        labelQuestion.Left = 0
        labelQuestion.Top = 0
        labelQuestion.Color = Color.Red
        Dim stringFormat As New StringFormat
        labelQuestion.Draw(graphic, 0, 0, 1.0F, stringFormat, False, False)
        stringFormat.Dispose()
        labelFont.Dispose()
        graphic.Dispose()

        PictureBox1.Refresh()
    End Sub
#End Region

End Class
End Namespace
