' Turns a list of parsed equation components into an arithmetic string and evaluates it with the
' Bestcode math parser. It then tries small integers in place of the variable to find other values
' that give the same result. Finally it builds positioned, drawable component groups for the
' expression, its solution and the answer. The expected order is: fill ParseComponents (directly
' or through ReadXml), call SetParseValue to build ParseValue and ParseTrial, then
' CalculateSolution to set SolutionValue and Answer, then SetDisplayValue to build the groups.
' Refresh, the size and location methods, Draw and Clone then all work on the same shared
' DisplayGroups, solution group, answer group and answer line. VariableSide decides whether the
' expression is laid out before or after the solution.
Namespace Algebra

    Public Class EquationsExpression
        Implements ICloneable

        ''' <summary>
        ''' The group of components that constitutes the solution to the equations
        ''' </summary>
        Private _solutionGroup As ComponentGroup

        ''' <summary>
        ''' The group of components that contains the answer (i.e. x = ).
        ''' </summary>
        Private _answerGroup As ComponentGroup

        ''' <summary>
        ''' The line drawn to the right of the answerGroup when displaying the equation.
        ''' </summary>
        Private _answerLine As New Components.XLine

        ''' <summary>
        ''' The pattern containing the equation.
        ''' </summary>
        Private _pattern As String

        ''' <summary>
        ''' The new pattern created by the parser process.
        ''' </summary>
        ''' <remarks>
        ''' The parsing process inserts the implied multiplication symbols
        ''' and formats the original pattern into a series of components that are easily managed.
        ''' </remarks>
        Private _parseValue As String

        ''' <summary>
        ''' The parsed pattern with the variable replaced by x, used to test substituted values.
        ''' </summary>
        Private _parseTrial As String

        ''' <summary>
        ''' The parsed components that make up the expression pattern.
        ''' </summary>
        Private _parseComponents As New MyCollections.TCollection(Of ParseComponent)

        ''' <summary>
        ''' The groups of display components created from the parseComponents.
        ''' </summary>
        Private _displayGroups As New MyCollections.TCollection(Of ComponentGroup)

        ''' <summary>
        ''' The numeric value of the solution to the equation.
        ''' </summary>
        Private _solutionValue As Decimal

        ''' <summary>
        ''' The string representation of the solutionValue.
        ''' </summary>
        Private _solution As String

        ''' <summary>
        ''' The number of decimal places to display in the solution.
        ''' </summary>
        Private _maxDecimalPlaces As Integer

        ''' <summary>
        ''' The display value of the answer.  If x is one of multiple possible solutions, all solutions
        ''' are listed.
        ''' </summary>
        Private _answer As String

        ''' <summary>
        ''' Indicates whether the variable is on the left (0) or right (1) side of the equation.
        ''' </summary>
        Private _variableSide As Integer

        ''' <summary>
        ''' The variable letter used in solving for the equation.
        ''' </summary>
        Private _variableLetter As String

        ''' <summary>
        ''' The value of x that correctly solves the equation.
        ''' </summary>
        Private _variableValue As Decimal

        ''' <summary>
        ''' Indicates that the multiplication symbol is a dot.  Dot is default.  When false, an "x".
        ''' </summary>
        Private _dotForMultiplication As Boolean = True

        ''' <summary>
        ''' Indicates whether consecutive symbols are allowed or should be replaced with parenthesis.
        ''' </summary>
        Private _preventConsecutiveSymbols As Boolean

#Region "Properties"

        Public Property Pattern() As String
            Get
                Return Me._pattern
            End Get
            Set(value As String)
                Me._pattern = value
            End Set
        End Property

        ''' <summary>
        ''' Replaced wholesale by SetParseValue, and CalculateSolution may rewrite it again by
        ''' turning commas into points before evaluating it.
        ''' </summary>
        Public Property ParseValue() As String
            Get
                Return Me._parseValue
            End Get
            Set(value As String)
                Me._parseValue = value
            End Set
        End Property

        ''' <summary>
        ''' Holds "x" wherever the variable sits; CalculateSolution replaces every "x" in this
        ''' string with each trial integer.
        ''' </summary>
        Public Property ParseTrial() As String
            Get
                Return Me._parseTrial
            End Get
            Set(value As String)
                Me._parseTrial = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the field itself rather than a copy, so callers fill this collection directly;
        ''' SetParseValue, AddDisplayComponents, WriteXml and Clone all read the same instance.
        ''' </summary>
        Public ReadOnly Property ParseComponents() As MyCollections.TCollection(Of ParseComponent)
            Get
                Return Me._parseComponents
            End Get
        End Property

        Public ReadOnly Property DisplayGroups() As MyCollections.TCollection(Of ComponentGroup)
            Get
                Return Me._displayGroups
            End Get
        End Property

        Public Property SolutionValue() As Decimal
            Get
                Return Me._solutionValue
            End Get
            Set(value As Decimal)
                Me._solutionValue = value
            End Set
        End Property

        Public Property Solution() As String
            Get
                Return Me._solution
            End Get
            Set(value As String)
                Me._solution = value
            End Set
        End Property

        Public Property MaxDecimalPlaces() As Integer
            Get
                Return Me._maxDecimalPlaces
            End Get
            Set(value As Integer)
                Me._maxDecimalPlaces = value
            End Set
        End Property

        Public Property Answer() As String
            Get
                Return Me._answer
            End Get
            Set(value As String)
                Me._answer = value
            End Set
        End Property

        ''' <summary>
        ''' Only 0 and 1 are handled by SetDisplayValue and SetLocationLeft; for any other value
        ''' neither the expression nor the solution is added or positioned.
        ''' </summary>
        Public Property VariableSide() As Integer
            Get
                Return Me._variableSide
            End Get
            Set(value As Integer)
                Me._variableSide = value
            End Set
        End Property

        Public Property VariableLetter() As String
            Get
                Return Me._variableLetter
            End Get
            Set(value As String)
                Me._variableLetter = value
            End Set
        End Property

        Public Property VariableValue() As Decimal
            Get
                Return Me._variableValue
            End Get
            Set(value As Decimal)
                Me._variableValue = value
            End Set
        End Property

        Public Property DotForMultiplication() As Boolean
            Get
                Return Me._dotForMultiplication
            End Get
            Set(value As Boolean)
                Me._dotForMultiplication = value
            End Set
        End Property

        ''' <summary>
        ''' Read only by AddComponents, so it changes what is displayed but not the strings that are
        ''' evaluated.
        ''' </summary>
        Public Property PreventConsecutiveSymbols() As Boolean
            Get
                Return Me._preventConsecutiveSymbols
            End Get
            Set(value As Boolean)
                Me._preventConsecutiveSymbols = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Walks ParseComponents once, appending each value to ParseValue and ParseTrial and
        ''' inserting "*" where multiplication is implied, using the flags below to remember what
        ''' the previous component was. ParseValue carries the variable's numeric value while
        ''' ParseTrial carries "x" in its place, so CalculateSolution can evaluate one and
        ''' substitute into the other. Example: 3, Variable "5", +, 2 gives ParseValue "3*5+2" and
        ''' ParseTrial "3*x+2".
        ''' </summary>
        Public Sub SetParseValue()
            ' Both strings are rebuilt from empty on each call, so calling this again after
            ' ParseComponents changes does not append to earlier output.
            ParseValue = String.Empty
            ParseTrial = String.Empty

            ' Raised after a number or variable, so a following number, variable or opening
            ' grouping symbol gets a "*" in front of it.
            Dim variableIsMissingMultiplicationPrefix As Boolean
            ' The three closing flags are kept apart: an opening parenthesis gets "*" only after a
            ' closing parenthesis, a bracket only after a bracket, a brace only after a brace,
            ' while numbers and variables get "*" after any of the three.
            Dim lastSymbolComponentWasRightParenthesis As Boolean
            Dim lastSymbolComponentWasRightBracket As Boolean
            Dim lastSymbolComponentWasRightCurlyBrace As Boolean
            ' Raised only by an exponent and checked only by a Variable, so a variable right after
            ' "^2" gets a "*" but a number there does not.
            Dim nextSymbolComponentShouldBeVariable As Boolean
            Dim decimalValue As Decimal

            For Each c As ParseComponent In ParseComponents
                Select Case c.ParseType
                    ' The component's value follows "^", so Exponent "2" adds "^2" to both
                    ' strings; the number and closing flags are cleared, so nothing after it gets
                    ' a "*" unless it is a variable.
                    Case AlgebraComponentTypeEnumeration.Exponent
                        ParseValue += "^"
                        ParseValue += c.Value
                        ParseTrial += "^"
                        ParseTrial += c.Value
                        nextSymbolComponentShouldBeVariable = True
                        variableIsMissingMultiplicationPrefix = False
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                    ' A closing symbol is copied unchanged; its flag is raised so that a following
                    ' number, variable or matching opening symbol is multiplied onto it.
                    Case AlgebraComponentTypeEnumeration.RightParenthesis
                        lastSymbolComponentWasRightParenthesis = True
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                        ParseValue += c.Value
                        ParseTrial += c.Value
                    Case AlgebraComponentTypeEnumeration.RightBracket
                        lastSymbolComponentWasRightBracket = True
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                        ParseValue += c.Value
                        ParseTrial += c.Value
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        lastSymbolComponentWasRightCurlyBrace = True
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        nextSymbolComponentShouldBeVariable = False
                        ParseValue += c.Value
                        ParseTrial += c.Value
                    Case AlgebraComponentTypeEnumeration.LeftParenthesis
                        ' Example: ")(" becomes ")*(" and "2(" becomes "2*(", but "](" gets no "*"
                        ' because only a closing parenthesis, a number or a variable is checked
                        ' here.
                        If lastSymbolComponentWasRightParenthesis OrElse variableIsMissingMultiplicationPrefix Then
                            ParseValue += "*" : ParseValue += c.Value
                            ParseTrial += "*" : ParseTrial += c.Value
                        Else
                            ParseValue += c.Value
                            ParseTrial += c.Value
                        End If
                        variableIsMissingMultiplicationPrefix = False
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                    Case AlgebraComponentTypeEnumeration.LeftBracket
                        If lastSymbolComponentWasRightBracket OrElse variableIsMissingMultiplicationPrefix Then
                            ParseValue += "*" : ParseValue += c.Value
                            ParseTrial += "*" : ParseTrial += c.Value
                        Else
                            ParseValue += c.Value
                            ParseTrial += c.Value
                        End If
                        variableIsMissingMultiplicationPrefix = False
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If lastSymbolComponentWasRightCurlyBrace OrElse variableIsMissingMultiplicationPrefix Then
                            ParseValue += "*" : ParseValue += c.Value
                            ParseTrial += "*" : ParseTrial += c.Value
                        Else
                            ParseValue += c.Value
                            ParseTrial += c.Value
                        End If
                        variableIsMissingMultiplicationPrefix = False
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                    ' Both branches append the same value and raise the same flag; they differ
                    ' only in the leading "*", so a 2 after ")" becomes ")*2". CDec needs numeric
                    ' text here, otherwise it throws and the walk stops.
                    Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                        If variableIsMissingMultiplicationPrefix OrElse
                          lastSymbolComponentWasRightParenthesis OrElse
                          lastSymbolComponentWasRightBracket OrElse
                          lastSymbolComponentWasRightCurlyBrace Then
                            ParseValue += "*" : ParseTrial += "*"
                            decimalValue = CDec(c.Value)
                            ParseValue += c.Value : ParseTrial += c.Value
                            variableIsMissingMultiplicationPrefix = True
                        Else
                            decimalValue = CDec(c.Value)
                            ParseValue += c.Value : ParseTrial += c.Value
                            variableIsMissingMultiplicationPrefix = True
                        End If
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                    ' A Variable component's Value holds the variable's numeric value; it goes
                    ' into ParseValue while ParseTrial gets "x" as the substitution slot, and a
                    ' preceding exponent also forces a "*".
                    Case AlgebraComponentTypeEnumeration.Variable
                        If variableIsMissingMultiplicationPrefix OrElse
                          lastSymbolComponentWasRightParenthesis OrElse
                          lastSymbolComponentWasRightBracket OrElse
                          lastSymbolComponentWasRightCurlyBrace OrElse
                          nextSymbolComponentShouldBeVariable Then
                            ParseValue += "*" : ParseTrial += "*"
                            decimalValue = CDec(c.Value)
                            ParseValue += c.Value : ParseTrial += "x"
                            variableIsMissingMultiplicationPrefix = True
                        Else
                            decimalValue = CDec(c.Value)
                            ParseValue += c.Value : ParseTrial += "x"
                            variableIsMissingMultiplicationPrefix = True
                        End If
                        ' VariableValue ends up as the value of the last Variable component;
                        ' CalculateSolution lists it first in Answer and skips it during
                        ' substitution.
                        VariableValue = CDec(c.Value)
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                    ' Operators and any other type are copied as they are and reset every flag, so
                    ' nothing directly after an operator gets an implied "*".
                    Case Else
                        ParseValue += c.Value : ParseTrial += c.Value
                        variableIsMissingMultiplicationPrefix = False
                        lastSymbolComponentWasRightParenthesis = False
                        lastSymbolComponentWasRightBracket = False
                        lastSymbolComponentWasRightCurlyBrace = False
                        nextSymbolComponentShouldBeVariable = False
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Evaluates ParseValue to get SolutionValue, then tries each integer from -199 to 200 in
        ''' ParseTrial's "x" and keeps those giving exactly the same value, building Answer from the
        ''' variable's own value plus up to three matches. When the first evaluation fails or does
        ''' not yield a Decimal, it sets Solution to "Invalid Expression" and SolutionValue to 0 and
        ''' returns False; on success Solution is not touched here. Relies on SetParseValue having
        ''' filled both strings.
        ''' </summary>
        Public Function CalculateSolution() As Boolean
            Dim parser As New Bestcode.MathParser.MathParser
            ' Captured before any comma replacement; each substituted copy gets its own
            ' replacement inside the loop.
            Dim usePattern As String = ParseTrial
            Dim substitutionPattern As String
            Dim substitutedValue As Decimal
            Dim solutions As ArrayList
            Dim roundToString As String
            Dim roundTo As Decimal

            Try 'to calculate the expression
                'to prevent a parser error, replace common decimal symbol with actual symbol when necessary
                If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    ParseValue = ParseValue.Replace(",", ".")
                End If

                parser.Expression = ParseValue
                ' The result is read as text and parsed with Decimal.TryParse, so any result text
                ' that TryParse rejects is reported the same way as a parser exception.
                roundToString = parser.ValueAsString

                If Not Decimal.TryParse(roundToString, roundTo) Then
                    Solution = "Invalid Expression"
                    SolutionValue = 0 : Return False
                Else
                    SolutionValue = roundTo
                End If

            Catch ex1 As Bestcode.MathParser.ParserException
                Solution = "Invalid Expression"
                SolutionValue = 0 : Return False
            Catch ex As OverflowException
                Solution = "Invalid Expression"
                SolutionValue = 0 : Return False
            Catch ex As InvalidCastException
                Solution = "Invalid Expression"
                SolutionValue = 0 : Return False
            End Try

            substitutionPattern = String.Empty
            solutions = New ArrayList
            ' The variable's own value is always the first entry, so Answer always starts with it.
            solutions.Add(VariableValue)

            ' The range is fixed, so a solution outside -199 to 200 or one that is not an integer
            ' is never found here. Example: for ParseTrial "x^2" with VariableValue 3 and
            ' SolutionValue 9, substituting -3 gives "(-3)^2", which equals 9, so Answer becomes
            ' "3 or -3".
            For substitute As Integer = -199 To 200
                ' Compares an Integer with a Decimal, so when VariableValue is not a whole number
                ' no substitute is skipped.
                If substitute <> VariableValue Then
                    If substitute < 0 Then
                        ' Negative substitutes are wrapped in parentheses so that "2*x" becomes
                        ' "2*(-5)" and "x^2" becomes "(-5)^2", keeping the sign with the number;
                        ' Replace changes every "x" in the string.
                        substitutionPattern = usePattern.Replace("x", "(" & substitute & ")")
                    Else
                        substitutionPattern = usePattern.Replace("x", CStr(substitute))
                    End If

                    'to prevent a parser error, replace common decimal symbol with actual symbol when necessary
                    If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                        substitutionPattern = substitutionPattern.Replace(",", ".")
                    End If

                    parser.Expression = substitutionPattern
                    Try
                        ' The Double result is converted to Decimal and compared for exact
                        ' equality, so a value that differs from SolutionValue only by
                        ' floating-point rounding is not counted as a match.
                        substitutedValue = CDec(parser.ValueAsDouble)
                    Catch ex As Bestcode.MathParser.ParserException
                        ' A parser failure or Decimal overflow skips only the current substitute;
                        ' other exception types are not caught in this loop.
                        Continue For
                    Catch ex1 As OverflowException
                        Continue For
                    End Try
                    If substitutedValue = SolutionValue Then
                        solutions.Add(substitute)
                        ' Stops at four entries, the variable's value plus three alternatives; the
                        ' " or..." suffix below marks that the search was cut short.
                        If solutions.Count > 3 Then Exit For
                    End If
                End If
            Next

            ' Entries are joined with " or ", so [3, -3] gives "3 or -3", and four entries give
            ' four values followed by " or...".
            Answer = String.Empty
            For nSol As Integer = 0 To solutions.Count - 1
                If nSol = solutions.Count - 1 Then
                    Answer += solutions(nSol).ToString
                Else
                    Answer += solutions(nSol).ToString & " or "
                End If
            Next nSol
            If solutions.Count > 3 Then Answer += " or..."

            Return True
        End Function

        ''' <summary>
        ''' Rebuilds the solution and answer groups and, through AddDisplayComponents, the
        ''' expression groups. It places "= solution" after the expression when VariableSide is 0
        ''' and "solution =" before it when it is 1. It reads Solution, Answer and VariableLetter,
        ''' so it belongs after CalculateSolution, and Refresh, the size and location methods, Draw
        ''' and Clone all use the groups it creates.
        ''' </summary>
        Public Sub SetDisplayValue()
            _solutionGroup = New ComponentGroup
            _answerGroup = New ComponentGroup

            Dim c As DisplayComponent

            ' For any other VariableSide neither branch runs: the new solution group stays empty
            ' and DisplayGroups keeps whatever it held before this call.
            Select Case VariableSide
                Case 0
                    AddDisplayComponents()

                    'insert the = symbol
                    c = New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolEquivalent, "=")
                    c.Symbol = True
                    _solutionGroup.NonFractionalComponents.Add(c)

                    'insert the solution value
                    c = New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
                    _solutionGroup.NonFractionalComponents.Add(c)
                Case 1
                    'insert the solution value
                    c = New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
                    _solutionGroup.NonFractionalComponents.Add(c)

                    'insert the = symbol
                    c = New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolEquivalent, "=")
                    c.Symbol = True
                    _solutionGroup.NonFractionalComponents.Add(c)

                    'add display components containing the components of the expression
                    AddDisplayComponents()
            End Select

            ' The answer group holds a single component such as "x = 3 or -3", and Draw shows it
            ' only when drawing the key.
            c = New DisplayComponent(AlgebraComponentTypeEnumeration.Answer, VariableLetter & " = " & Answer)
            _answerGroup.NonFractionalComponents.Add(c)
        End Sub

        ''' <summary>
        ''' Splits the expression into display groups. Every SymbolDivision index is collected
        ''' first. If any division directly follows a "}", ProcessFractionalComponents runs once for
        ''' each such division; otherwise the whole expression becomes one non-fractional group and
        ''' divisions stay inline.
        ''' </summary>
        Public Sub AddDisplayComponents()
            Dim div As Integer
            Dim divisions() As Integer = Nothing
            Dim divisionCount As Integer
            Dim divisionIsFound As Boolean
            Dim prevPrevIsRightCurlyBrace As Boolean

            'determine the number of divisions in the component expression
            DisplayGroups.Clear()

            For c As Integer = 0 To ParseComponents.Count - 1
                If ParseComponents(c).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Then
                    divisionIsFound = True
                    ' ReDim Preserve grows the array by one per division, so the indices stay in
                    ' ascending order; the array stays Nothing when there are none, which is why
                    ' it is read only after a division is found.
                    ReDim Preserve divisions(divisionCount)
                    divisions(divisionCount) = c
                    divisionCount += 1
                End If
            Next
            If divisionIsFound Then
                For d As Integer = 0 To divisions.Length - 1
                    div = divisions(d)
                    ' Guards the look-back at div - 1, so a division at index 0 can never start a
                    ' fraction.
                    If div > 0 Then
                        If ParseComponents(div - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            prevPrevIsRightCurlyBrace = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' In the fraction path only divisions preceded by "}" are processed; others are
            ' skipped in this loop.
            If prevPrevIsRightCurlyBrace Then
                For i As Integer = 0 To divisions.Length - 1
                    div = divisions(i)
                    If div > 0 Then
                        If ParseComponents(div - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            ProcessFractionalComponents(div)
                        End If
                    End If
                Next
            Else
                ProcessNonFractionalComponents()
            End If
        End Sub

        ''' <summary>
        ''' The whole list, from 0 to Count - 1, goes into one group's non-fractional list; with no
        ''' components AddComponents adds nothing and an empty group is still added.
        ''' </summary>
        Private Sub ProcessNonFractionalComponents()
            Dim d As New ComponentGroup
            AddComponents(0, ParseComponents.Count - 1, d.NonFractionalComponents)
            DisplayGroups.Add(d)
        End Sub

        ''' <summary>
        ''' Numerator bounds come from the braces before the division, denominator bounds from those
        ''' after it. Where braces are doubled, the first "{" of "{{" is ignored and the end is taken
        ''' at the first "}" of "}}", so the innermost pair marks the bounds.
        ''' </summary>
        Private Sub ProcessFractionalComponents(divisionIndex As Integer)
            ' For one "}/" division, adds up to three groups in order: the non-fractional
            ' components between the previous fraction (or the start) and this numerator, then the
            ' fraction itself, then, for the last fraction only, whatever follows its denominator.
            ' Example: 3, +, {, 1, }, /, {, 2, } (indices 0 to 8) with the division at 5 gives
            ' numerator 3..3, denominator 7..7 and a leading group 0..1 holding "3 +".
            Dim d As ComponentGroup
            Dim numeratorStart As Integer
            Dim numeratorEnd As Integer
            Dim denominatorStart As Integer
            Dim denominatorEnd As Integer
            Dim nonFractionalStart As Integer
            Dim nonFractionalEnd As Integer
            Dim afterFraction As Boolean
            Dim isLastFraction As Boolean = True

            ' Scans everything before the division; later braces overwrite earlier ones, so the
            ' numerator bounds end up at the last brace pair before this division, which matters
            ' once earlier fractions exist.
            For i As Integer = 0 To divisionIndex - 1
                Select Case ParseComponents(i).ParseType
                    ' The Count - 1 < i + 1 test keeps the look-ahead at i + 1 inside the list.
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If Not ParseComponents.Count - 1 < i + 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then 'ignore the parse component, the curly brace is  a repetition of the next one
                        Else
                            numeratorStart = i + 1
                        End If
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If i > 0 AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        Else
                            numeratorEnd = i - 1
                            ' afterFraction is raised by an earlier "}/", and the next single "}"
                            ' closes that fraction's denominator, so the non-fractional run starts
                            ' just after it. Example: {1}/{2}+{3}/{4} with the division at index
                            ' 11 gives nonFractionalStart 7, the "+", and numeratorStart 9.
                            If afterFraction Then nonFractionalStart = i + 1 : afterFraction = False
                        End If
                    Case AlgebraComponentTypeEnumeration.SymbolDivision
                        If i > 0 AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then afterFraction = True
                End Select
            Next
            ' Stops at the first single "}" after the division, so the denominator is the braced
            ' run directly after it.
            For i As Integer = divisionIndex + 1 To ParseComponents.Count - 1
                Select Case ParseComponents(i).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If Not ParseComponents.Count - 1 < i + 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace Then 'ignore the parse component, the curly brace is  a repetition of the next one
                        Else
                            denominatorStart = i + 1
                        End If
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If i > 0 AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                        Else
                            denominatorEnd = i - 1
                            Exit For
                        End If
                End Select
            Next
            ' Any later "}/" means another fraction will be processed, and the trailing components
            ' become that fraction's leading group instead, so only the last fraction adds a
            ' trailing group.
            For i As Integer = denominatorEnd + 2 To ParseComponents.Count - 1
                If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then isLastFraction = False
            Next

            ' numeratorStart - 1 is the opening brace, so numeratorStart - 2 is the component just
            ' before it; when the brace is the first component (numeratorStart 1) the test fails
            ' and no leading group is added.
            If numeratorStart - 2 >= nonFractionalStart Then
                nonFractionalEnd = numeratorStart - 2 'an operator sign is present at the beginning of the numerator, set the non-Fractional parses components
                d = New ComponentGroup
                AddComponents(nonFractionalStart, nonFractionalEnd, d.NonFractionalComponents)
                DisplayGroups.Add(d)
            End If

            ' numeratorStart stays 0 when no "{" comes before the division, and then no fraction
            ' group is added.
            If numeratorStart > 0 Then
                d = New ComponentGroup
                AddComponents(numeratorStart, numeratorEnd, d.NumeratorComponents)
                AddComponents(denominatorStart, denominatorEnd, d.DenominatorComponents)
                DisplayGroups.Add(d)
            End If

            ' denominatorEnd + 1 is the closing brace, so the trailing range starts at
            ' denominatorEnd + 2 and is added only when at least one component lies beyond that
            ' brace. In the example above, appending "+ 4" (Count 11) adds a trailing group 9..10.
            If isLastFraction AndAlso denominatorEnd < ParseComponents.Count - 2 Then
                nonFractionalStart = denominatorEnd + 2 : nonFractionalEnd = ParseComponents.Count - 1 'an operator sign is present at the end of the denominator, set the non-Fractional parses components
                d = New ComponentGroup
                AddComponents(nonFractionalStart, nonFractionalEnd, d.NonFractionalComponents)
                DisplayGroups.Add(d)
            End If
        End Sub

        ''' <summary>
        ''' Add the components in the expression to the display components.
        ''' </summary>
        Private Sub AddComponents(startIndex As Integer, endIndex As Integer, components As MyCollections.TCollection(Of DisplayComponent))

            ' Hides a coefficient of 1 before a variable, and when PreventConsecutiveSymbols is
            ' set it wraps a negative number that directly follows an operator in parentheses. An
            ' empty range, where endIndex is below startIndex, adds nothing.
            Dim p As ParseComponent
            Dim d As DisplayComponent
            Dim prefixParenthesis As Boolean

            For i As Integer = startIndex To endIndex
                p = ParseComponents(i)

                If p.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Or
                    p.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then 'this is a number
                    ' A number "1" followed by a Variable is dropped, so "1x" shows as "x"; the
                    ' next component is taken from the whole list, even past endIndex, and only
                    ' the exact text "1" counts.
                    If p.Value = "1" Then 'this is a coefficient of one
                        If i < ParseComponents.Count - 1 Then 'this is not the last component
                            If ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.Variable Then
                                Continue For
                            End If
                        End If
                    End If
                End If

                If PreventConsecutiveSymbols Then
                    ' The previous component is looked up in the whole list, not just the range,
                    ' so a range starting at a negative number can still be bracketed when the
                    ' operator before it lies in another group. Example: 3, -, -2 displays as 3 -
                    ' (-2).
                    If i > 0 AndAlso (p.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Or p.ParseType = AlgebraComponentTypeEnumeration.NumberInteger) AndAlso p.Value.Substring(0, 1) = "-" AndAlso (ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction) Then
                        d = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                        components.Add(d)
                        prefixParenthesis = True
                    End If
                End If
                d = GetDisplayComponent(p)
                components.Add(d)

                ' The closing parenthesis follows the number at once and the flag is cleared, so
                ' each pair wraps exactly one component.
                If prefixParenthesis Then
                    d = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                    components.Add(d)
                    prefixParenthesis = False
                End If

            Next i

        End Sub

        ''' <summary>
        ''' Maps a parse component to its display form. A Variable shows VariableLetter instead of
        ''' the numeric value it carries. Operators take their glyphs from resources or from
        ''' MyMath.Utilities.GetHorizontalDivisionFormat and are marked with Symbol. Every other
        ''' type keeps its own Value.
        ''' </summary>
        Private Function GetDisplayComponent(component As ParseComponent) As DisplayComponent
            Dim d As DisplayComponent

            Select Case component.ParseType
                Case AlgebraComponentTypeEnumeration.Variable
                    d = New DisplayComponent(component.ParseType, VariableLetter)
                Case AlgebraComponentTypeEnumeration.SymbolAddition
                    d = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                    d.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                    d = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                    d.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolDivision
                    d = New DisplayComponent(component.ParseType, MyMath.Utilities.GetHorizontalDivisionFormat)
                    d.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolMultiply
                    ' DotForMultiplication starts as True, so "*" shows as the dot resource unless
                    ' a caller turns it off.
                    If DotForMultiplication Then
                        d = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                    Else
                        d = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                    End If
                    d.Symbol = True
                Case Else
                    d = New DisplayComponent(component.ParseType, component.Value)
            End Select

            Return d
        End Function

        ''' <summary>
        ''' Expression and solution groups use color while the answer group uses keyColor; both
        ''' named groups are dereferenced, so SetDisplayValue must have run first.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            For Each g As ComponentGroup In DisplayGroups
                g.Refresh(font, color)
            Next
            _solutionGroup.Refresh(font, color)
            _answerGroup.Refresh(font, keyColor)
        End Sub

        ''' <summary>
        ''' Sums only the groups' own widths; the gaps that SetLocationLeft places between groups
        ''' and before the answer are not included.
        ''' </summary>
        Public Function CalculateWidth() As Integer
            Dim width As Integer

            For Each componentGroup As ComponentGroup In DisplayGroups
                width += componentGroup.CalculateWidth
            Next

            width += _solutionGroup.CalculateWidth
            width += _answerGroup.CalculateWidth

            Return width
        End Function

        ''' <summary>
        ''' The groups sit on one row, so the height is the tallest group rather than a sum, and 0
        ''' when none reports more.
        ''' </summary>
        Public Function CalculateHeight() As Integer
            Dim height As Integer
            Dim componentHeight As Integer

            For Each componentGroup As ComponentGroup In DisplayGroups
                componentHeight = componentGroup.CalculateHeight
                If componentHeight > height Then height = componentHeight
            Next

            componentHeight = _solutionGroup.CalculateHeight
            If componentHeight > height Then height = componentHeight
            componentHeight = _answerGroup.CalculateHeight
            If componentHeight > height Then height = componentHeight

            Return height
        End Function

        ''' <summary>
        ''' Lays the groups out left to right from left + numberingWidth + spacing, advancing x by
        ''' each group's Width plus a gap. It then places the answer 10 units after the last group
        ''' and runs the answer line from there to left + columnWidth. Example: left 10,
        ''' numberingWidth 20 and spacing 5 start at 35; with VariableSide 0 and one group of width
        ''' 40, the solution group starts at 77.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
            Dim x As Integer = left + numberingWidth + spacing

            Select Case VariableSide
                Case 0
                    Dim ctr As Integer
                    For Each d As ComponentGroup In DisplayGroups
                        If ctr = 0 Then d.IsFirstGroup = True 'set the left parenthesis display flag so that parentheses are printed on the first group for every problem
                        d.SetLocationLeft(x)
                        x += d.Width
                        ' Both branches add 2, so on this side fraction and plain groups get the
                        ' same gap; on the VariableSide 1 path fraction groups get 4.
                        If d.NumeratorComponents.Count > 0 Then 'there are numerator components
                            x += 2
                        Else
                            x += 2
                        End If
                        ctr += 1
                    Next
                    _solutionGroup.SetLocationLeft(x)
                    x += _solutionGroup.Width
                Case 1
                    _solutionGroup.SetLocationLeft(x)
                    x += _solutionGroup.Width
                    Dim ctr As Integer
                    For Each d As ComponentGroup In DisplayGroups
                        If ctr = 0 Then d.IsFirstGroup = True    'set the left parenthesis display flag so that parentheses are printed on the first group for every problem
                        d.SetLocationLeft(x)
                        x += d.Width
                        If d.NumeratorComponents.Count > 0 Then 'there are numerator components
                            x += 4
                        Else
                            x += 2
                        End If
                        ctr += 1
                    Next
            End Select

            ' The answer starts 10 units past the equation, and the answer line begins at the
            ' answer's left edge.
            x += 10
            _answerGroup.SetLocationLeft(x)

            'set the location of the answer line
            _answerLine.X1 = x
            ' X2 is measured from left rather than from x, so the line ends at the column's right
            ' edge whatever the equation's width.
            _answerLine.X2 = left + columnWidth
        End Sub

        ''' <summary>
        ''' Every group gets the same top, and both ends of the answer line sit at top plus the
        ''' answer group's Height, along its bottom edge.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            For Each c As ComponentGroup In DisplayGroups
                c.SetLocationTop(top)
            Next
            _solutionGroup.SetLocationTop(top)
            _answerGroup.SetLocationTop(top)

            _answerLine.Y1 = top + _answerGroup.Height
            _answerLine.Y2 = top + _answerGroup.Height
        End Sub

        ''' <summary>
        ''' Shifts every group and both ends of the answer line by the same amount, so their layout
        ''' relative to each other is unchanged.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            For Each d As ComponentGroup In DisplayGroups
                d.AdjustLocationLeft(leftAdjustment)
            Next
            _solutionGroup.AdjustLocationLeft(leftAdjustment)
            _answerGroup.AdjustLocationLeft(leftAdjustment)
            _answerLine.X1 += leftAdjustment
            _answerLine.X2 += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            For Each d As ComponentGroup In DisplayGroups
                d.AdjustLocationTop(topAdjustment)
            Next
            _solutionGroup.AdjustLocationTop(topAdjustment)
            _answerGroup.AdjustLocationTop(topAdjustment)
            _answerLine.Y1 += topAdjustment
            _answerLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' Returns the answer group's Width only; the answer line is not included.
        ''' </summary>
        Public Function AcquireAnswerWidth() As Integer
            Return _answerGroup.Width
        End Function

        ''' <summary>
        ''' Gives all groups and the answer line one color, whereas Refresh keeps the answer group
        ''' on its own key color.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each p As ComponentGroup In DisplayGroups
                p.ApplyFontColorChange(color)
            Next
            _solutionGroup.ApplyFontColorChange(color)
            _answerGroup.ApplyFontColorChange(color)
            _answerLine.Color = color
        End Sub

        ''' <summary>
        ''' Touches only the answer components, leaving the expression, solution and answer line
        ''' colors as they are.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each p As DisplayComponent In _answerGroup.NonFractionalComponents
                p.Color = keyColor
            Next
        End Sub

        ''' <summary>
        ''' Sets the display options for the answer line used by the problem.
        ''' </summary>
        Public Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            _answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            _answerLine.Color = answerLineOptions.MyAnswerLineColor
            _answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _answerLine.Visible = visible
        End Sub

#Region "Cloning and Serialization"

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies only the references held in the collection, group and line
            ' fields, so each is replaced below with the result of its own Clone; otherwise the
            ' copy and the original would share them. Strings and numbers need no extra step. Both
            ' named groups are dereferenced, so SetDisplayValue must have run before cloning.
            Dim c As EquationsExpression = DirectCast(MemberwiseClone(), EquationsExpression)
            c._parseComponents = DirectCast(ParseComponents.Clone, MyCollections.TCollection(Of ParseComponent))
            c._displayGroups = DirectCast(DisplayGroups.Clone, MyCollections.TCollection(Of ComponentGroup))
            c._solutionGroup = DirectCast(_solutionGroup.Clone, ComponentGroup)
            c._answerGroup = DirectCast(_answerGroup.Clone, ComponentGroup)
            c._answerLine = DirectCast(_answerLine.Clone, Components.XLine)

            Return c
        End Function

        ''' <summary>
        ''' Draws in a fixed order: expression groups, solution, answer line, then the answer text.
        ''' The line is passed to its Draw whatever drawKey is, while the answer text appears only
        ''' when drawKey is True.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            For Each componentGroup As ComponentGroup In DisplayGroups
                componentGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            _solutionGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'Draw the answer line
            _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)

            'Draw the answer.
            If drawKey Then _answerGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

        ''' <summary>
        ''' Writes one Expression element with five attributes and one ParseComponent child per
        ''' component. ReadXml reads the attributes by position, so their order here must not
        ''' change. Number values are written in the invariant culture, so the stored text does not
        ''' depend on the current culture. When writer is Nothing, nothing is written and Nothing is
        ''' returned.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            Dim c As Integer

            If writer IsNot Nothing Then
                writer.WriteStartElement("Expression")
                writer.WriteAttributeString("parseValue", ParseValue)
                writer.WriteAttributeString("solution", Solution)
                writer.WriteAttributeString("variableLetter", VariableLetter)
                writer.WriteAttributeString("variableSide", CStr(VariableSide))
                writer.WriteAttributeString("answer", Answer)

                For c = 0 To ParseComponents.Count - 1
                    writer.WriteStartElement("ParseComponent")

                    If ParseComponents(c).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                        ' CDec and CInt first convert the stored text using the current culture,
                        ' and only then is the invariant format applied; text that does not
                        ' convert throws here.
                        writer.WriteAttributeString("value", CDec(ParseComponents(c).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    ElseIf ParseComponents(c).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                        writer.WriteAttributeString("value", CInt(ParseComponents(c).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        writer.WriteAttributeString("value", ParseComponents(c).Value)
                    End If
                    ' The type is stored as the enumeration's integer value, and ReadXml casts it
                    ' straight back.
                    writer.WriteAttributeString("type", CStr(CType(ParseComponents(c).ParseType, Integer)))
                    writer.WriteEndElement()
                Next

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Restores the fields written by WriteXml, reading the five Expression attributes in the
        ''' same order, then each ParseComponent's value and type attributes. Components are
        ''' appended to ParseComponents without clearing it first. ParseTrial and VariableValue are
        ''' not read; SetParseValue rebuilds both from the components.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
            Dim seed As Xml.XPath.XPathNodeIterator
            Dim grandChildIterator As Xml.XPath.XPathNodeIterator
            Dim component As ParseComponent
            Dim value As String = String.Empty
            Dim type As String = String.Empty

            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                ParseValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Solution = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                VariableLetter = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                ' VariableSide is the only attribute converted to a number; the other four stay as
                ' strings.
                VariableSide = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Answer = iterator.Current.Value
                iterator.Current.MoveToParent()

                iterator.MoveNext()
                seed = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                If seed.Count > 0 Then
                    While seed.MoveNext
                        grandChildIterator = seed.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        grandChildIterator.Current.MoveToFirstAttribute()
                        value = grandChildIterator.Current.Value
                        grandChildIterator.Current.MoveToNextAttribute()
                        type = grandChildIterator.Current.Value
                        component = New ParseComponent
                        ' Type "1" is the only type whose value goes through
                        ' MyMath.Utilities.DecimalStringToInvariantDecimal and back to text; every
                        ' other type keeps the stored text, and CInt(type) throws if the type
                        ' attribute is not numeric.
                        If type = "1" Then
                            component.Value = CStr(MyMath.Utilities.DecimalStringToInvariantDecimal(value))
                        Else
                            component.Value = value
                        End If
                        component.ParseType = CType(CInt(type), AlgebraComponentTypeEnumeration)
                        ParseComponents.Add(component)
                    End While
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
