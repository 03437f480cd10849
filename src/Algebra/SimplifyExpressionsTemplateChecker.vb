' Checks an expression pattern typed by the user and draws a randomly generated sample of it in a
' preview picture box. CheckTemplate validates the pattern, GetEquationExpression builds the
' expression and DrawExpression renders it. Building reads the pattern character by character and
' turns v, n, d and e into random values taken from the range, decimal-place and exponent
' settings. Operators and brackets become symbol components. Generation retries until a solution
' can be calculated, then picks a variable letter, simplifies the expression, applies the display
' options and lays it out at a fixed position.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Namespace Algebra
Public Class SimplifyExpressionsTemplateChecker : Inherits AdvancedOps.ProblemPatternChecker
#Region "Variables"
    ''' <summary>
    ''' Font used only for the preview expression, sized at 10.5 in the constructor.
    ''' </summary>
    Private m_expressionFont As Font
    ''' <summary>
    ''' RangeHigh and RangeLow give an inclusive range for random numbers, 1 to 9 by default. The
    ''' low value is first passed through CheckMinValue against the high value.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a string, so the integer default becomes "0". It is passed to GetDecimalPlaces
    ''' with 10, and each d placeholder picks one entry of the result.
    ''' </summary>
    Private _decimalPlaces As String = 0
    Public Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set
            _decimalPlaces = Value
        End Set
    End Property
    Private _maxDecimalPlaces As Integer = 3
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return _maxDecimalPlaces
        End Get
        Set(value As Integer)
            _maxDecimalPlaces = value
        End Set
    End Property
    ''' <summary>
    ''' Handled like DecimalPlaces: the default "2" is expanded by GetExponents, and each e
    ''' placeholder picks one entry.
    ''' </summary>
    Private _exponents As String = 2
    Public Property Exponents() As String
        Get
            Return _exponents
        End Get
        Set(ByVal value As String)
            _exponents = value
        End Set
    End Property
    ''' <summary>
    ''' May list several letters separated by "|", for example "x|y|z". Each preview uses one of
    ''' them, chosen at random.
    ''' </summary>
    Private _variableLetters As String = "y"
    Public Property VariableLetter() As String
        Get
            Return _variableLetters
        End Get
        Set
            _variableLetters = Value
        End Set
    End Property
    Private _dotForMultiplication As Boolean
    Public Property DotForMultiplication() As Boolean
        Get
            Return _dotForMultiplication
        End Get
        Set(ByVal Value As Boolean)
            _dotForMultiplication = Value
        End Set
    End Property
    Private _preventConsecutiveSymbols As Boolean
    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return _preventConsecutiveSymbols
        End Get
        Set(ByVal Value As Boolean)
            _preventConsecutiveSymbols = Value
        End Set
    End Property

#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' All three fonts reuse the system message box font's name and style at sizes 9, 9.75 and
        ' 10.5.
        Dim defaultFont As Font = SystemFonts.MessageBoxFont
        MyBase.Font = New Font(defaultFont.Name, 9.0, defaultFont.Style)
        MyBase.RadLabel1.Font = New Font(defaultFont.Name, 9.75, defaultFont.Style)
        m_expressionFont = New Font(defaultFont.Name, 10.5, defaultFont.Style)

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Pattern Check and Preview"
    End Sub

    Public Overrides Sub CheckTemplate()
        Preview(TemplateText)
    End Sub

#End Region

    Private Sub Preview(ByVal pattern As String)
        ' An invalid pattern shows a message instead of a preview.
        If EquationDefinedVariableUtilities.IsValidPattern(pattern) Then
            Dim eExpression As SimplifyExpression
            eExpression = GetEquationExpression(pattern)
            DrawExpression(eExpression)
        Else
            DrawNotValidMessage()
        End If
    End Sub

    Private Function GetEquationExpression(pattern As String) As SimplifyExpression
        Dim tmpComponent As ParseComponent
        Dim eVariableName As String = String.Empty
        Dim eVariable As Integer
        Dim decimalPlaceCount As Integer
        Dim eNumber As Integer
        Dim eNumberDecimal As String = String.Empty
        Dim eExponent As String = String.Empty

        Dim minValue As Integer = RangeLow
        Dim maxValue As Integer = RangeHigh
        minValue = MyMath.Utilities.CheckMinValue(minValue, maxValue)
        ' Both lists are asked for with 10 entries, so the index from GetDecimalCounterToTen can
        ' select from them.
        Dim exponentValues = GetExponents(Me.Exponents, 10)
        Dim decimalPlaceValues = GetDecimalPlaces(DecimalPlaces, 10)


        'variable for managing multiple tries to get a solution
        Dim validVariable As Boolean

        Dim eExpression As New SimplifyExpression()
        eExpression.MaxDecimalPlaces = MaxDecimalPlaces
        eExpression.Pattern = pattern
        Dim patternHasDivision As Boolean
        ' Checked before spaces are stripped. When the pattern divides, v always avoids zero and d
        ' tries to.
        If eExpression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then patternHasDivision = True Else patternHasDivision = False

        'remove spaces from the pattern
        eExpression.Pattern = StringUtilities.StripSpaces(eExpression.Pattern)

        'Loop through to generate a valid answer
        For tries = 0 To 20
            ' Every attempt rebuilds the components from scratch. If none of the 21 attempts
            ' yields a solution, the loop ends and the components from the last attempt are still
            ' used.
            eExpression.ParseComponents.Clear()
            ' Reset once per attempt, so every v in the pattern shares one random value. For
            ' example, "nv+nv" uses the same variable value twice.
            validVariable = False

            'create the pattern for use in the PatternChecker to display
            For j As Integer = 0 To eExpression.Pattern.Length - 1
                eVariableName = eExpression.Pattern.Substring(j, 1)
                Select Case eVariableName
                    Case "v"
                        If Not validVariable Then
                            'check for valid values for divide problems like 2q/3
                            If patternHasDivision Then
                                ' Up to 11 draws are made to avoid zero. If all of them are zero,
                                ' validVariable stays False and the next v in the pattern draws
                                ' again.
                                For n = 0 To 10
                                    ' Random.Next excludes its upper bound, so the +1 makes
                                    ' maxValue reachable. A 1 to 9 range calls Next(1, 10).
                                    eVariable = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                                    If eVariable <> 0 Then
                                        validVariable = True
                                        Exit For
                                    End If
                                Next

                            Else
                                eVariable = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                                validVariable = True
                            End If
                        End If
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, eVariable)
                        tmpComponent.PatternValue = "v"
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "n"
                        'replace with a number
                        For n = 0 To 10
                            eNumber = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                            If eNumber <> 0 Then Exit For
                        Next
                        If eNumber = 0 Then eNumber = 1
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, eNumber)
                        tmpComponent.PatternValue = "n"
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "d"
                        'replace with a number decimal
                        If patternHasDivision Then
                            For n = 0 To 10
                                eNumber = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                                If eNumber <> 0 Then Exit For
                            Next
                        Else
                            eNumber = FormWorkspace.MyRandom.Next(minValue, maxValue + 1)
                        End If

                        ' The number of decimal places comes from the expanded DecimalPlaces list.
                        ' That count then scales the integer in GetDecimalValue.
                        decimalPlaceCount = decimalPlaceValues(GetDecimalCounterToTen())

                        eNumberDecimal = GetDecimalValue(eNumber, decimalPlaceCount)
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, eNumberDecimal)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "e"
                        'replace with an exponent
                        eExponent = exponentValues(GetDecimalCounterToTen())
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, eExponent)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "("
                        'left parenthesis
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, eVariableName)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case ")"
                        'right parenthesis
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, eVariableName)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "*"
                        'mulitply by
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, eVariableName)
                        tmpComponent.PatternValue = "*"
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "/"
                        'divide by
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, eVariableName)
                        tmpComponent.PatternValue = "/"
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "+"
                        'add
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, eVariableName)
                        tmpComponent.PatternValue = "+"
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "-"
                        'subtract
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, eVariableName)
                        tmpComponent.PatternValue = "-"
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "["
                        'left bracket
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, eVariableName)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "]"
                        'right bracket
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, eVariableName)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "{"
                        'left curley brace
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, eVariableName)
                        eExpression.ParseComponents.Add(tmpComponent)
                    Case "}"
                        'right curley brace
                        tmpComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, eVariableName)
                        eExpression.ParseComponents.Add(tmpComponent)
                    ' "=" and spaces produce no component. There is no Case Else, so any other
                    ' character not listed is also skipped.
                    Case "="
                        'equal sign
                        'just ignore, there shouldn't be one, but avoid the error
                    Case " "
                        'just ignore, there shouldn't be one, but avoid the error
                End Select
            Next

            'set the parse values with the random numbers
            eExpression.SetParseValue()
            ' A successful solution ends the retries. On failure the loop clears the components
            ' and generates new random values.
            If eExpression.CalculateSolution() Then

                Exit For
            End If
        Next

        ' Picks one letter at random from the "|"-separated list. A value with no "|" yields that
        ' single entry.
        Dim seps = New Char() {"|"c}
        Dim split = VariableLetter.Split(seps)
        Dim splitLength = split.Length
        Dim myIndex = FormWorkspace.MyRandom.Next(splitLength)
        eExpression.VariableLetter = split(myIndex)

        ' Simplification runs first, and both display flags are set before SetDisplayValue is
        ' called.
        eExpression.Simplify()
        eExpression.DotForMultiplication = DotForMultiplication
        eExpression.PreventConsecutiveSymbols = PreventConsecutiveSymbols
        eExpression.SetDisplayValue()

        ' Black is used for the text and red for the answer key, which shows because Draw is
        ' called with drawKey True.
        eExpression.Refresh(m_expressionFont, Color.Black, Color.Red)
        ' The answer line is hidden so that only the expression shows in the preview.
        eExpression.SetAnswerLineVisibility(False)

        ' Width and height are computed before positioning. The location calls place the
        ' expression at 10,10 with no numbering area, padding or column width.
        eExpression.CalculateWidth()
        eExpression.CalculateHeight()

        eExpression.SetLocationLeft(10, 0, 0, 0)
        eExpression.SetLocationTop(10)

        Return eExpression
    End Function

    Private Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
        ' Scales the integer down by 10 to the power of decimalPlace. For example, value 37 with 2
        ' places gives 0.1^2 = 0.01, then 0.37, which is formatted with 2 places.
        Dim divisor As Decimal = CDec(Math.Pow(0.1, decimalPlace))
        Dim myResult = value * divisor
        Return MyMath.Utilities.FormatNumber(myResult, decimalPlace, False)
    End Function

    Private Sub DrawExpression(ByVal myExpression As SimplifyExpression)
        Dim bufferSize As Size
        bufferSize.Width = PictureBox1.Width
        bufferSize.Height = PictureBox1.Height
        ' The new bitmap is assigned before the old one is disposed, so the picture box never
        ' holds a disposed image. Disposing the old bitmap releases its resources on every
        ' preview.
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(bufferSize.Width, bufferSize.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Dim myGraphics As Graphics
        myGraphics = Graphics.FromImage(PictureBox1.Image)
        myGraphics.Clear(Color.White)
        Dim sf As New StringFormat()

        ' Drawn at zoom 1 with no offset, with the key visible and not for the printer.
        myExpression.Draw(myGraphics, 0, 0, 1, sf, True, False)
        ' The graphics object is released before Refresh so the finished bitmap is what gets
        ' repainted.
        myGraphics.Dispose()
        PictureBox1.Refresh()
    End Sub
End Class
End Namespace
