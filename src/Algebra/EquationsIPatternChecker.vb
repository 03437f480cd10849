' Builds one random sample equation from a text pattern and draws it as a preview bitmap in
' PictureBox1. CheckTemplate sends TemplateText to Preview, which clears the old image and then
' either draws a built expression or calls DrawNotValidMessage. GetEquationExpression turns each
' pattern character into a ParseComponent, filling v, n, d and e with random values from the
' public properties. It retries until the solution passes the filters, then formats, measures and
' positions the expression for DrawExpression. Set the properties before calling CheckTemplate,
' because they are read only while the equation is being generated.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyMath.General

Namespace Algebra
Partial Public Class EquationsIPatternChecker

    ''' <summary>
    ''' RangeLow and RangeHigh are inclusive bounds, because every draw uses Next(low, high + 1).
    ''' </summary>
    Public Property RangeHigh As Integer = 9
    Public Property RangeLow As Integer = 1
    ''' <summary>
    ''' The text is turned by Utilities.GetDecimalPlaces into a ten-entry array, and each d picks
    ''' one entry at random.
    ''' </summary>
    Public Property DecimalPlaces As String = 0
    Public Property MaxDecimalPlaces As Integer = 3
    ''' <summary>
    ''' The text is expanded by Utilities.GetExponents into a ten-entry array, and each e picks one
    ''' entry at random.
    ''' </summary>
    Public Property Exponents As String = 2
    Public Property LimitNegativeSolutions As Boolean
    Public Property LimitFractionalSolutions As Boolean
    ''' <summary>
    ''' This may list several letters separated by "|", and one is picked per preview, so "x|y"
    ''' shows either x or y.
    ''' </summary>
    Public Property VariableLetter As String = "y"

    Public Property DotForMultiplication As Boolean
    Public Property PreventConsecutiveSymbols As Boolean
    Public Property VariableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide

    Private m_expressionFont As Font

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'The form is built using microsoft sans serif 8.25, we will translate to current systems fonts 
        Dim oldFont As Font = SystemFonts.MessageBoxFont
        Font = New System.Drawing.Font(oldFont.Name, 9.0!, oldFont.Style)
        RadLabel1.Font = New System.Drawing.Font(oldFont.Name, 9.75!, oldFont.Style)

        ' This larger font is created once and passed to the expression's Refresh on every
        ' preview.
        m_expressionFont = New System.Drawing.Font(oldFont.Name, 10.5!, oldFont.Style)

        Text = "Pattern Check and Preview"
    End Sub

    Public Overrides Sub CheckTemplate()
        Preview(TemplateText)
    End Sub

    Private Sub Preview(pattern As String)

        ' The image is detached from the box before it is disposed, so the box never paints a
        ' disposed bitmap.
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = Nothing
        If oldImage IsNot Nothing Then oldImage.Dispose()
        PictureBox1.Refresh()

        If EquationDefinedVariableUtilities.IsValidPattern(pattern) Then
            Dim myExpression As EquationsExpression = GetEquationExpression(pattern)
            DrawExpression(myExpression)
        Else
            DrawNotValidMessage()
        End If

    End Sub

    Private Function GetEquationExpression(pattern As String) As EquationsExpression
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh

        ' The low bound is adjusted against the high bound before any random draw uses it.
        lowValue = Utilities.CheckMinValue(lowValue, highValue)

        Dim exponentArray() As Integer = Utilities.GetExponents(Exponents, 10)
        Dim decimalPlacesArray() As Integer = Utilities.GetDecimalPlaces(DecimalPlaces, 10)

        Dim myComponent As ParseComponent
        Dim expressionCharacter As String = String.Empty
        Dim randomNumber As Integer
        Dim randomExponent As Integer
        Dim decimalNumber As Integer
        Dim decimalValue As String = String.Empty
        Dim exponentValue As String = String.Empty
        Dim variableHasValue As Boolean
        Dim currentDecimalPlace As Integer
        Dim swapValue As Integer
        Dim hasFraction As Boolean
        ' This holds the last four pattern characters and is used to spot a fraction shape such as
        ' "n}/{" just before the current character.
        Dim previousCharacters As String = String.Empty
        Dim myExpression As New EquationsExpression
        myExpression.MaxDecimalPlaces = MaxDecimalPlaces
        myExpression.Pattern = StringUtilities.StripSpaces(pattern)

        'Find first '/' to check for fractions
        If myExpression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
            hasFraction = True
        Else
            hasFraction = False
        End If

        Dim variableLetters() As String
        Dim separator As Char
        Dim variableCount As Integer
        Dim randomVariableIndex As Integer

        ' At most 51 attempts are made, and if none passes, the last attempt's expression is kept
        ' anyway.
        For counter = 0 To 50
            myExpression.ParseComponents.Clear()
            previousCharacters = String.Empty
            variableHasValue = False

            For position = 0 To myExpression.Pattern.Length - 1 'Convert text formula into ParseComponents with preliminary component type Assigned
                expressionCharacter = myExpression.Pattern.Substring(position, 1)
                Select Case expressionCharacter
                    Case "v"

                        ' Only the first v in an attempt draws a value, so every v in one attempt
                        ' shares randomNumber.
                        If variableHasValue = False Then
                            If hasFraction Then
                                For numTries = 0 To 10
                                    ' In a pattern like "{n}/{v}" the variable is the denominator,
                                    ' so it is drawn as a factor of randomExponent, which holds
                                    ' the last n value.
                                    If previousCharacters.StartsWith("n}/{") Then
                                        randomNumber = MyMath.Utilities.GetRandomFactor(randomExponent)
                                    Else
                                        ' Up to eleven draws are made, stopping at the first
                                        ' non-prime, and if all eleven are prime the last one
                                        ' stays.
                                        For tries = 0 To 10
                                            randomNumber = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                            If Not Utilities.IsNumberPrime(randomNumber) Then
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' A zero draw is retried, and after eleven zero results
                                    ' variableHasValue stays False, so the next v draws again.
                                    If randomNumber <> 0 Then
                                        variableHasValue = True
                                        Exit For
                                    End If
                                Next
                            Else
                                ' With no fraction present, any value in range is accepted,
                                ' including zero.
                                randomNumber = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                variableHasValue = True
                            End If
                        End If
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, randomNumber)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "n"
                        If hasFraction Then
                            For triesCounter = 0 To 10
                                ' This mirrors the v case: a numerator variable followed by "}/{"
                                ' makes this number a factor of it.
                                If previousCharacters.StartsWith("v}/{") Then
                                    randomExponent = Utilities.GetRandomFactor(randomNumber)
                                Else
                                    For tries = 0 To 10
                                        randomExponent = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                        If Not Utilities.IsNumberPrime(randomExponent) Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                If randomExponent <> 0 Then
                                    Exit For
                                End If
                            Next
                        Else
                            randomExponent = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                        End If
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, randomExponent)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "d"
                        If hasFraction Then
                            For counterC = 0 To 10
                                ' Here only zero is rejected, and primes are allowed.
                                decimalNumber = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                                If decimalNumber <> 0 Then
                                    Exit For
                                End If
                            Next
                        Else
                            decimalNumber = FormWorkspace.MyRandom.Next(lowValue, highValue + 1)
                        End If
                        ' A random index from 0 to 9 picks how many decimal places this decimal
                        ' number gets.
                        swapValue = Utilities.GetDecimalCounterToTen()
                        currentDecimalPlace = decimalPlacesArray(swapValue)

                        decimalValue = GetDecimalValue(decimalNumber, currentDecimalPlace)

                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, decimalValue)
                        myExpression.ParseComponents.Add(myComponent)

                    Case "e"
                        swapValue = Utilities.GetDecimalCounterToTen()
                        exponentValue = exponentArray(swapValue)
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, exponentValue)
                        myExpression.ParseComponents.Add(myComponent)

                    Case "("
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)
                    Case ")"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "*"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "/"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "+"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "-"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "["
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "]"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "{"
                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    Case "}"

                        myComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, expressionCharacter)

                        myExpression.ParseComponents.Add(myComponent)

                    ' "=" and space add no component, although they still enter the
                    ' previousCharacters window below.
                    Case "="

                    Case " "

                End Select

                previousCharacters &= expressionCharacter
                ' Trimming the front keeps the window at four characters, for example "{n}/{"
                ' becomes "n}/{".
                If previousCharacters.Length > 4 Then
                    previousCharacters = previousCharacters.Substring(1)
                End If


            Next

            ' Parse values must be set before CalculateSolution can evaluate the components.
            myExpression.SetParseValue()

            ' A False result means the attempt could not be solved, so the loop draws a fresh set
            ' of values.
            If myExpression.CalculateSolution Then

                ' A zero solution is always rejected, whatever the limit settings are.
                If myExpression.SolutionValue = 0 Then
                    Continue For
                End If

                If LimitNegativeSolutions Then
                    If myExpression.SolutionValue < 0 Then
                        Continue For
                    End If
                End If

                If LimitFractionalSolutions Then
                    ' For example, 2.5 truncates to 2, which leaves a fraction of 0.5, so the
                    ' attempt is redrawn.
                    Dim integral As Decimal = Decimal.Truncate(myExpression.SolutionValue)
                    Dim fraction As Decimal = myExpression.SolutionValue - integral
                    If fraction <> 0 Then Continue For
                End If

                Exit For

            Else
                Continue For
            End If
        Next
        ' Extra places are rounded away from zero, for example 1.23456 with three places gives
        ' 1.235.
        If Utilities.GetNumberOfDecimalPlaces(myExpression.SolutionValue) > MaxDecimalPlaces Then
            myExpression.SolutionValue = Math.Round(myExpression.SolutionValue, MaxDecimalPlaces, MidpointRounding.AwayFromZero)
        End If
        ' A whole value is rounded to zero places so its trailing zeros drop, for example 4.000
        ' becomes 4.
        If Not MyMath.Utilities.IsFractional(myExpression.SolutionValue) Then
            myExpression.SolutionValue = Decimal.Round(myExpression.SolutionValue, 0)
        End If

        myExpression.Solution = MyMath.Utilities.NumberToCurrentCultureFormat(myExpression.SolutionValue)

        separator = "|"c
        variableLetters = VariableLetter.Split(separator)
        variableCount = variableLetters.Length
        ' Next(count) gives an index from 0 to count - 1, so every listed letter can be chosen.
        randomVariableIndex = FormWorkspace.MyRandom.Next(variableCount)

        myExpression.VariableLetter = variableLetters(randomVariableIndex)
        myExpression.DotForMultiplication = DotForMultiplication
        myExpression.PreventConsecutiveSymbols = PreventConsecutiveSymbols

        Select Case VariableSide
            Case VariableSideEnumeration.LeftSide
                myExpression.VariableSide = EquationSideEnumeration.LeftSide
            Case VariableSideEnumeration.RightSide
                myExpression.VariableSide = EquationSideEnumeration.RightSide
            Case VariableSideEnumeration.Mixed
                ' A random 0 or 1 is stored as the equation side.
                myExpression.VariableSide = FormWorkspace.MyRandom.Next(2)
        End Select

        ' The order matters: display values come first, then Refresh with the font and colors,
        ' then the answer line is hidden, and the expression is measured only after that, before
        ' it is placed at a 10-pixel offset.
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
    ''' For example, value 47 with 2 places gives 0.1 ^ 2 = 0.01, so the number is 0.47 and is
    ''' formatted as "0.47".
    ''' </summary>
    Private Function GetDecimalValue(value As Integer, decimalPlace As Integer) As String
        Dim decimalFactor As Decimal = CType(0.1 ^ CType(decimalPlace, Double), Decimal)
        Dim numberValue As Decimal = CType(value, Decimal) * decimalFactor
        Return MyMath.Utilities.FormatNumber(numberValue, decimalPlace, False)

    End Function

    Private Sub DrawExpression(myExpression As EquationsExpression)

        Dim imageSize As New Size
        imageSize.Width = PictureBox1.Width
        imageSize.Height = PictureBox1.Height

        ' A new bitmap the size of the box is made for each preview, and the next Preview call
        ' disposes it.
        PictureBox1.Image = New Bitmap(imageSize.Width, imageSize.Height)
        Dim g1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        g1.Clear(Color.White)

        Dim fmt As New StringFormat
        myExpression.Draw(g1, 0, 0, 1.0F, fmt, True, False)
        fmt.Dispose()
        ' The Graphics object and StringFormat are released here, but the bitmap stays owned by
        ' the PictureBox.
        g1.Dispose()
        PictureBox1.Refresh()

    End Sub

End Class
End Namespace
