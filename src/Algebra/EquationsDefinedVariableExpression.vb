Imports ZallaLor.MathResourceStudio7.Algebra
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components

Namespace Algebra
    ''' <summary>
    ''' Holds one find-the-variable problem: its parse components and the strings built from them,
    ''' the computed value, the list of matching values, and the layout of the expression groups,
    ''' equals label, solution group and answer line. Call SetParseValue, then CalculateSolution,
    ''' then SetDisplayValue. The layout, drawing and cloning members use _solutionGroup, which is
    ''' Nothing until SetDisplayValue runs.
    ''' </summary>
    Public Class EquationsDefinedVariableExpression
        Implements ICloneable

#Region " Class Variables - Display "

        ''' <summary>
        ''' Represents the display components that make of the variable value  
        ''' </summary>
        Private _solutionGroup As ComponentGroup

        ''' <summary>
        ''' Represents the answer line of the defined variable expression 
        ''' </summary>
        Private _answerLine As New XLine

        ''' <summary>
        ''' Represents the equals symbol of the defined variable expression; an equals symbol appears between 
        ''' the defined variable expression and the variable value. 
        ''' </summary>
        Private _equalsLabel As New XLabel

#End Region

#Region " Class Variables - Solution Retrieval "

        ''' <summary>
        ''' the "original" pattern from which the defined variable expression is built
        ''' </summary>
        ''' <remarks>the pattern contains uninterpreted placeholders, such as ?v?, ?integer?, etc.</remarks>
        Private _pattern As String

        ''' <summary>
        ''' the expression that is used as part of the computation that produces the value of the defined 
        ''' variable expression 
        ''' </summary>
        Private _parseValue As String

        ''' <summary>
        ''' the expression that is used as part of the computation that tries to duplicate the value of the 
        ''' defined variable expression 
        ''' </summary>
        Private _parseTrial As String

        ''' <summary>
        ''' used to form the value of the defined variable expression 
        ''' </summary>
        Private _parseComponents As New TCollection(Of ParseComponent)

        ''' <summary>
        ''' represents the display components that form the expression, including respective command buttons 
        ''' </summary>
        Private _displayGroups As New TCollection(Of ComponentGroup)

        ''' <summary>
        ''' the value of the expression determined by calculation using an evaluation method of the bcMathParser 
        ''' </summary>
        Private _solutionValue As Decimal

        ''' <summary>
        ''' Displayable form of the calculated value of the defined variable expression, and/or error messages 
        ''' </summary>
        Private _solution As String

#End Region

#Region " Class Variables - Answer Retrieval "

        ''' <summary>
        ''' maximum number of allowed decimal places to be used in calculations 
        ''' </summary>
        Private _maxDecimalPlaces As Integer

        ''' <summary>
        ''' Displayable list of numerical values varying from the MinValue property through the MaxValue property 
        ''' for which the value of the expression equals the solution value 
        ''' </summary>
        Private _answer As String

        ''' <summary>
        ''' Letter used to represent a variable, such as x or y.
        ''' </summary>
        Private _variableLetter As String

        ''' <summary>
        ''' value of the variable letter 
        ''' </summary>
        Private _variableValue As Decimal

#End Region

#Region " Class Variables - Properties Dialog "

        ''' <summary>
        ''' Chooses the dot over the cross for multiplication symbols in the display. The default is
        ''' True.
        ''' </summary>
        Private _dotForMultiplication As Boolean = True

        ''' <summary>
        ''' When set, AddComponents wraps a negative number that follows an operator in parentheses.
        ''' </summary>
        Private _preventConsecutiveSymbols As Boolean

#End Region

#Region " Public Properties "

        Public Property Pattern() As String
            Get
                Return _pattern
            End Get
            Set(value As String)
                _pattern = value
            End Set
        End Property

        Public Property ParseValue() As String
            Get
                Return _parseValue
            End Get
            Set(value As String)
                _parseValue = value
            End Set
        End Property

        Public Property ParseTrial() As String
            Get
                Return _parseTrial
            End Get
            Set(value As String)
                _parseTrial = value
            End Set
        End Property

        Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
            Get
                Return _parseComponents
            End Get
        End Property

        Public ReadOnly Property DisplayGroups() As TCollection(Of ComponentGroup)
            Get
                Return _displayGroups
            End Get
        End Property

        Public Property SolutionValue() As Decimal
            Get
                Return _solutionValue
            End Get
            Set(value As Decimal)
                _solutionValue = value
            End Set
        End Property

        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(value As String)
                _solution = value
            End Set
        End Property

        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(value As Integer)
                _maxDecimalPlaces = value
            End Set
        End Property

        Public Property Answer() As String
            Get
                Return _answer
            End Get
            Set(value As String)
                _answer = value
            End Set
        End Property

        Public Property VariableLetter() As String
            Get
                Return _variableLetter
            End Get
            Set(value As String)
                _variableLetter = value
            End Set
        End Property

        Public Property VariableValue() As Decimal
            Get
                Return _variableValue
            End Get
            Set(value As Decimal)
                _variableValue = value
            End Set
        End Property

        Public Property DotForMultiplication() As Boolean
            Get
                Return _dotForMultiplication
            End Get
            Set(value As Boolean)
                _dotForMultiplication = value
            End Set
        End Property

        Public Property PreventConsecutiveSymbols() As Boolean
            Get
                Return _preventConsecutiveSymbols
            End Get
            Set(value As Boolean)
                _preventConsecutiveSymbols = value
            End Set
        End Property

#End Region

#Region " Public Methods - Solution Retrieval "

#Region " Parse Value "

        ''' <summary>
        ''' Sets the parse value of the defined variable expression from the individual parse components; parse value is 
        ''' composed of appropriately ordered and appropriately signed parse components that serve as operands for calculation; 
        ''' text found anywhere in the parse components other than the specified characters prevents the proper parsing of the 
        ''' defined variable expression 
        ''' </summary>
        Public Sub SetParseValue()
            Dim numberingLast As Boolean
            Dim exponentLast As Boolean
            Dim bracketLast As Boolean
            Dim braceLast As Boolean
            Dim variableLast As Boolean

            ' Both strings are rebuilt from scratch on each call. Call this before
            ' CalculateSolution, which reads ParseValue, ParseTrial and VariableValue.
            ParseValue = String.Empty
            ParseTrial = String.Empty

            For Each component As ParseComponent In ParseComponents
                Select Case component.ParseType
                    Case AlgebraComponentTypeEnumeration.Exponent
                        ParseValue &= "^"
                        ParseValue &= component.Value
                        ParseTrial &= "^"
                        ParseTrial &= component.Value
                        ' An exponent sets variableLast, not exponentLast. A following Variable is
                        ' joined with "*" (x^2 then y gives "x^2*y"), but a following "(" or
                        ' number is not.
                        variableLast = True
                        numberingLast = False
                        exponentLast = False
                        bracketLast = False
                        braceLast = False

                    Case AlgebraComponentTypeEnumeration.RightParenthesis
                        ' A right parenthesis sets exponentLast. A following "(", number or
                        ' variable is then joined with "*", so ")(" becomes ")*(".
                        exponentLast = True
                        bracketLast = False
                        braceLast = False
                        variableLast = False
                        ParseValue &= component.Value
                        ParseTrial &= component.Value

                    Case AlgebraComponentTypeEnumeration.RightBracket
                        bracketLast = True
                        exponentLast = False
                        braceLast = False
                        variableLast = False
                        ParseValue &= component.Value
                        ParseTrial &= component.Value

                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        braceLast = True
                        exponentLast = False
                        bracketLast = False
                        variableLast = False
                        ParseValue &= component.Value
                        ParseTrial &= component.Value

                    Case AlgebraComponentTypeEnumeration.LeftParenthesis
                        ' A left parenthesis after ")" or after a number or variable gets "*", so
                        ' "3(" becomes "3*(". A bracket or brace only triggers this after its own
                        ' closing kind.
                        If exponentLast OrElse numberingLast Then
                            ParseValue &= "*"
                            ParseValue &= component.Value
                            ParseTrial &= "*"
                            ParseTrial &= component.Value
                        Else
                            ParseValue &= component.Value
                            ParseTrial &= component.Value
                        End If
                        numberingLast = False
                        exponentLast = False
                        bracketLast = False
                        braceLast = False
                        variableLast = False

                    Case AlgebraComponentTypeEnumeration.LeftBracket
                        If bracketLast OrElse numberingLast Then
                            ParseValue &= "*"
                            ParseValue &= component.Value
                            ParseTrial &= "*"
                            ParseTrial &= component.Value
                        Else
                            ParseValue &= component.Value
                            ParseTrial &= component.Value
                        End If
                        numberingLast = False
                        exponentLast = False
                        bracketLast = False
                        braceLast = False
                        variableLast = False

                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If braceLast OrElse numberingLast Then
                            ParseValue &= "*"
                            ParseValue &= component.Value
                            ParseTrial &= "*"
                            ParseTrial &= component.Value
                        Else
                            ParseValue &= component.Value
                            ParseTrial &= component.Value
                        End If
                        numberingLast = False
                        exponentLast = False
                        bracketLast = False
                        braceLast = False
                        variableLast = False

                    Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                        ' The condition reads as: numberingLast, exponentLast, bracketLast or
                        ' braceLast is set. A number after a number or variable, ')', ']' or '}'
                        ' is joined with "*", e.g. ")" then "4" gives ")*4".
                        If (Not ((Not numberingLast) AndAlso (Not exponentLast) AndAlso (Not bracketLast))) _
                            OrElse braceLast Then
                            ParseValue &= "*"
                            ParseTrial &= "*"
                            ParseValue &= component.Value
                            ParseTrial &= component.Value
                            numberingLast = True
                        Else
                            ParseValue &= component.Value
                            ParseTrial &= component.Value
                            numberingLast = True
                        End If
                        exponentLast = False
                        bracketLast = False
                        braceLast = False
                        variableLast = False

                    Case AlgebraComponentTypeEnumeration.Variable
                        ' The condition reads as: any of the four flags, or variableLast, is set.
                        ' A variable after a number, a variable, ')', ']', '}' or an exponent is
                        ' joined with "*". Example: Number "2" then Variable "-3" gives ParseValue
                        ' "2*(-3)" and ParseTrial "2*(x)".
                        If (Not ((Not numberingLast) AndAlso (Not exponentLast) AndAlso (Not bracketLast) AndAlso _
                            (Not braceLast))) OrElse variableLast Then
                            ParseValue &= "*"
                            ' ParseValue gets the real value and ParseTrial gets the placeholder x
                            ' at the same position, so both strings have the same shape for the
                            ' trial search.
                            ParseTrial &= "*"
                            ' A negative value is parenthesised so that "2*" followed by it reads
                            ' "2*(-3)", not "2*-3". ParseTrial gets "(x)" to match. The Value must
                            ' be numeric text: CType throws InvalidCastException otherwise, and
                            ' nothing in this method catches it.
                            If CType(component.Value, Decimal) < 0 Then
                                ParseValue &= "(" & component.Value & ")"
                                ParseTrial &= "(x)"
                            Else
                                ParseValue &= component.Value
                                ParseTrial &= "x"
                            End If
                            numberingLast = True
                        Else
                            If CType(component.Value, Decimal) < 0 Then
                                ParseValue &= "(" & component.Value & ")"
                                ParseTrial &= "(x)"
                            Else
                                ParseValue &= component.Value
                                ParseTrial &= "x"
                            End If
                            numberingLast = True
                        End If
                        ' Every Variable becomes the same x in ParseTrial, and VariableValue keeps
                        ' the last one seen. The trial search therefore treats all Variable
                        ' components as one value.
                        VariableValue = CType(component.Value, Decimal)
                        exponentLast = False
                        bracketLast = False
                        braceLast = False
                        variableLast = False

                    Case Else
                        ParseValue &= component.Value
                        ParseTrial &= component.Value
                        numberingLast = False
                        exponentLast = False
                        bracketLast = False
                        braceLast = False
                        variableLast = False
                End Select
            Next
        End Sub

#End Region

#Region " Calculate Solution "

        ''' <summary>
        ''' Determines solution by application of bcMathParser evaluation method; in case of error, produces error message. 
        '''  This method evaluates the parse value, thus making available to public methods both the solution value and the error 
        '''  message, if any
        ''' </summary>
        ''' <returns>true if the calculation was able to make the intended determination; false otherwise</returns>
        Public Function CalculateSolution() As Boolean
            Dim parser As New Bestcode.MathParser.MathParser
            Dim trial As String

            trial = ParseTrial

            Try
                ' When the parser's culture uses a comma as its decimal separator, commas are
                ' turned into periods. ParseValue itself is overwritten, so the stored string
                ' keeps the periods afterwards.
                If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    ParseValue = ParseValue.Replace(",", ".")
                End If
                parser.Expression = ParseValue

                Dim decimalEval As String = parser.ValueAsString
                Dim d As Decimal

                ' Returning False leaves Answer as it was, with Solution set to "Invalid
                ' Expression" and SolutionValue to 0. On success this method never assigns
                ' Solution; only SolutionValue and Answer change.
                If Not Decimal.TryParse(decimalEval, d) Then
                    Solution = "Invalid Expression"
                    SolutionValue = 0
                    Return False
                Else
                    SolutionValue = d
                End If

            Catch ex As Bestcode.MathParser.ParserException
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            Catch ex As OverflowException
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            Catch ex As InvalidCastException
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            End Try

            Dim substitution As String = String.Empty
            Dim values As New ArrayList
            ' The first entry is the Decimal VariableValue and keeps its own formatting. Later
            ' entries are Integers.
            values.Add(VariableValue)

            ' Only the 400 whole numbers from -199 through 200 are tried, so other values that
            ' give the same result are listed only if they are integers in that range. Example:
            ' for x^2 with the variable at 4, SolutionValue is 16 and -4 also matches, giving "4
            ' or -4".
            For trialValue As Integer = -199 To 200
                ' The actual value is already first in the list. A non-integer variable value
                ' never equals a trial integer, so nothing is skipped then.
                If trialValue = _variableValue Then
                    Continue For
                End If

                ' A negative trial replaces every "x" inside parentheses, so "x^2" becomes
                ' "(-3)^2" rather than "-3^2", which the parser could read as -(3^2). Any other
                ' letter x in ParseTrial would be replaced too, so component values must not
                ' contain it.
                If trialValue < 0 Then
                    substitution = trial.Replace("x", "(" & trialValue & ")")
                Else
                    substitution = trial.Replace("x", CStr(trialValue))
                End If

                If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    substitution = substitution.Replace(",", ".")
                End If
                parser.Expression = substitution

                Dim test As Decimal

                Try
                    ' A result that does not fit in Decimal, such as infinity from a division by
                    ' zero, makes the conversion throw OverflowException. That trial is skipped
                    ' rather than failing the whole search.
                    test = CType(parser.ValueAsDouble, Decimal)
                Catch ex As Bestcode.MathParser.ParserException
                    Continue For
                Catch ex As OverflowException
                    Continue For
                End Try

                ' Matches must be exact after the Double result is converted to Decimal. A trial
                ' value that differs from SolutionValue only by rounding is not listed.
                If test = SolutionValue Then
                    values.Add(trialValue)
                    ' The search stops at four values: the actual value plus three others.
                    If values.Count > 3 Then
                        Exit For
                    End If
                End If

            Next

            Answer = String.Empty

            For index As Integer = 0 To values.Count - 1
                If index = values.Count - 1 Then
                    Answer &= values(index).ToString
                Else
                    Answer &= values(index).ToString & " or "
                End If
            Next

            ' " or..." marks that the search stopped at four values, not that more are known to
            ' exist. Example: "2 or -2 or 5 or 7 or...".
            If values.Count > 3 Then
                Answer &= " or..."
            End If

            Return True

        End Function

#End Region

#End Region

#Region " Public Methods - Display Retrieval "

        ''' <summary>
        ''' Sets the solution group of the defined variable expression as well of its components
        ''' </summary>
        Public Sub SetDisplayValue()
            ' initialize solution display group
            _solutionGroup = New ComponentGroup()

            ' add all groups that represent the defined variable expression
            AddDisplayComponents()

            ' add in solution group borrowed from expression group
            Dim solutionComponent As New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
            _solutionGroup.NonFractionalComponents.Add(solutionComponent)
        End Sub

        ''' <summary>
        ''' Adds all display components that represent the expression of the defined variable expression
        ''' </summary>
        Public Sub AddDisplayComponents()
            Dim separatorIndices() As Integer = Nothing
            Dim i As Integer
            Dim sepIndex As Integer
            Dim divisionFound As Boolean
            Dim fractionFound As Boolean

            ' initialize expression display groups
            DisplayGroups.Clear()

            ' find all division symbols
            For j As Integer = 0 To ParseComponents.Count - 1
                If ParseComponents(j).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Then
                    divisionFound = True
                    ' The array grows by one per division symbol. It stays Nothing when none is
                    ' found, which is why divisionFound guards the loops below.
                    ReDim Preserve separatorIndices(sepIndex)
                    separatorIndices(sepIndex) = j
                    sepIndex += 1
                End If
            Next

            ' find at least one division symbol that represents a fraction
            If divisionFound Then
                For ind As Integer = 0 To separatorIndices.Length - 1
                    i = separatorIndices(ind)

                    ' A division counts as a fraction only when the component just before it is a
                    ' right curly brace. Otherwise the whole expression is laid out as one
                    ' non-fractional group.
                    If i > 0 Then
                        If ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            fractionFound = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' if a fractional division is found, make locations of curly braces hold values for all sepIndices
            If fractionFound Then
                For ind As Integer = 0 To separatorIndices.Length - 1
                    i = separatorIndices(ind)

                    If i > 0 Then
                        If ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            ProcessFractionalComponents(i)
                        End If
                    End If
                Next
            Else
                ProcessNonFractionalComponents()
            End If
        End Sub

        ''' <summary>
        ''' Adds display components that are integral to the defined variable expression in the fashion of 
        ''' non-fractional expressions
        ''' </summary>
        Private Sub ProcessNonFractionalComponents()
            Dim gn As New ComponentGroup

            AddComponents(0, ParseComponents.Count - 1, gn.NonFractionalComponents)
            DisplayGroups.Add(gn)
        End Sub

        ''' <summary>
        ''' Adds display components that are integral to a fraction of the defined variable expression in the fashion 
        ''' of fractional expressions
        ''' </summary>
        ''' <param name="divisionIndex">the index of the division symbol of the fraction</param>
        Private Sub ProcessFractionalComponents(ByVal divisionIndex As Integer)
            Dim groupComponents As ComponentGroup
            Dim numeratorStart As Integer
            Dim numeratorEnd As Integer
            Dim denominatorStart As Integer
            Dim denominatorEnd As Integer
            Dim nonFractionalStart As Integer
            Dim afterFraction As Boolean
            Dim isLastFraction As Boolean = True

            For i As Integer = 0 To divisionIndex - 1
                Select Case ParseComponents(i).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        ' When left braces come in a run, only the last one sets the start, so
                        ' "{{a" starts the numerator at a. numeratorStart keeps the last left
                        ' brace seen before the closing brace.
                        If (ParseComponents.Count - 1 >= (i + 1)) Then
                            If (ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace) Then
                                Continue For
                            End If
                        End If
                        numeratorStart = i + 1
                    ' The last right brace not preceded by another right brace ends the numerator
                    ' at the component before it.
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If (i > 0) Then
                            If (ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace) Then
                                Continue For
                            End If
                        End If
                        numeratorEnd = i - 1
                        If afterFraction Then nonFractionalStart = i + 1 : afterFraction = False
                    Case AlgebraComponentTypeEnumeration.SymbolDivision
                        If i > 0 AndAlso ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then afterFraction = True
                End Select
            Next

            For j As Integer = divisionIndex + 1 To ParseComponents.Count - 1
                Select Case ParseComponents(j).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If (ParseComponents.Count - 1 >= (j + 1)) Then
                            If (ParseComponents(j + 1).ParseType = AlgebraComponentTypeEnumeration.LeftCurlyBrace) Then
                                Continue For
                            End If
                        End If
                        denominatorStart = j + 1
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If (j > 0) Then
                            If (ParseComponents(j - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace) Then
                                Continue For
                            End If
                        End If
                        denominatorEnd = j - 1
                        Exit For
                End Select
            Next
            For j As Integer = denominatorEnd + 2 To ParseComponents.Count - 1
                If ParseComponents(j).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision AndAlso ParseComponents(j - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then isLastFraction = False
            Next

            ' The leading group runs from index 0 to two before the numerator, leaving out the
            ' opening brace. Example: "3", "+", "{", "x", "}", "/", "{", "2", "}" gives a leading
            ' group 0..1, numerator 3..3 and denominator 7..7.
            If numeratorStart - 2 >= nonFractionalStart Then
                Dim startIndex = nonFractionalStart
                Dim endIndex = numeratorStart - 2
                groupComponents = New ComponentGroup()
                AddComponents(startIndex, endIndex, groupComponents.NonFractionalComponents)
                DisplayGroups.Add(groupComponents)
            End If

            ' With no left brace before the division, numeratorStart stays 0 and no fraction group
            ' is added.
            If numeratorStart > 0 Then
                groupComponents = New ComponentGroup
                AddComponents(numeratorStart, numeratorEnd, groupComponents.NumeratorComponents)
                AddComponents(denominatorStart, denominatorEnd, groupComponents.DenominatorComponents)
                DisplayGroups.Add(groupComponents)
            End If

            ' The trailing group starts two past the denominator end, skipping its closing brace.
            ' In the example above denominatorEnd is 7 and Count - 2 is 7, so nothing trails.
            If isLastFraction AndAlso denominatorEnd < ParseComponents.Count - 2 Then
                Dim startIndex = denominatorEnd + 2
                Dim endIndex = ParseComponents.Count - 1
                groupComponents = New ComponentGroup()
                AddComponents(startIndex, endIndex, groupComponents.NonFractionalComponents)
                DisplayGroups.Add(groupComponents)
            End If
        End Sub

        ''' <summary>
        ''' Adds components to appropriate component groups
        ''' </summary>
        ''' <param name="startIndex">the index of parse components at which to begin addition</param>
        ''' <param name="endIndex">the index of parse components at which to end addition</param>
        ''' <param name="components">the component group to which the components are to be added</param>
        Private Sub AddComponents(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal components As TCollection(Of DisplayComponent))
            Dim component As ParseComponent
            Dim dc As DisplayComponent
            Dim addedParenthesis As Boolean

            For index As Integer = startIndex To endIndex
                ' look at each parse component in succession
                component = ParseComponents(index)

                ' if at a 1, make sure that it's not implied
                If component.ParseType = AlgebraComponentTypeEnumeration.NumberInteger _
                    Or component.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                    ' Only the exact text "1" directly before a Variable is dropped, so "1x" shows
                    ' as "x". "-1" and "1.0" are kept. The check looks at the next component in
                    ' the whole collection, even past endIndex.
                    If component.Value = "1" Then
                        If index < ParseComponents.Count - 1 Then
                            If ParseComponents(index + 1).ParseType = AlgebraComponentTypeEnumeration.Variable Then
                                Continue For
                            End If
                        End If
                    End If
                End If

                ' add parentheses to expression for consecutive symbols if consecutive symbols are automatically removed
                If PreventConsecutiveSymbols Then
                    If index > 0 Then
                        If component.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal _
                            Or component.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                            ' A negative number right after +, -, × or ÷ is shown in parentheses,
                            ' e.g. "3 + (-2)". A number Value must be non-empty here, since
                            ' Substring(0, 1) throws on an empty string.
                            If component.Value.Substring(0, 1) = "-" Then
                                If ParseComponents(index - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition _
                                    Or ParseComponents(index - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision _
                                    Or ParseComponents(index - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply _
                                    Or ParseComponents(index - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction Then
                                    dc = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                                    components.Add(dc)
                                    addedParenthesis = True
                                End If
                            End If
                        End If
                    End If
                End If

                ' add the component
                dc = GetDisplayComponent(component)
                components.Add(dc)

                ' add right parentheses for parentheses added due to the existence of consecutive symbols
                If addedParenthesis Then
                    dc = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                    components.Add(dc)
                    addedParenthesis = False
                End If
            Next

            ' Every call sets the same text, so calling this once per fraction or group is
            ' harmless.
            _equalsLabel.Text = My.Resources.SymbolEquivalent
        End Sub

        ''' <summary>
        ''' Retrieves display components from parse components in anticipation of the production of the display values 
        ''' of the defined variable expression
        ''' </summary>
        ''' <param name="component">the parse component from which to produce components</param>
        ''' <returns>the resulting display component</returns>
        Private Function GetDisplayComponent(ByVal component As ParseComponent) As DisplayComponent
            Dim dc As DisplayComponent

            Select Case component.ParseType
                ' A variable is displayed as its letter, never its value, which is the unknown the
                ' student solves for.
                Case AlgebraComponentTypeEnumeration.Variable
                    dc = New DisplayComponent(component.ParseType, VariableLetter)
                Case AlgebraComponentTypeEnumeration.SymbolAddition
                    dc = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                    dc.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                    dc = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                    dc.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolDivision
                    dc = New DisplayComponent(component.ParseType, Utilities.GetHorizontalDivisionFormat())
                    dc.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolMultiply
                    If DotForMultiplication Then
                        dc = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                    Else
                        dc = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                    End If
                    dc.Symbol = True
                Case Else
                    dc = New DisplayComponent(component.ParseType, component.Value)
            End Select
            Return dc
        End Function

        ''' <summary>
        ''' Sets font-dependent characteristics of composing component groups
        ''' </summary>
        ''' <param name="font">the font of the displayable characters in the defined variable expression</param>
        ''' <param name="color">the color of displayable characters in the defined variable expression</param>
        ''' <param name="keyColor">the key color of displayable characters in the defined variable expression</param>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            For Each gp As ComponentGroup In DisplayGroups
                gp.Refresh(font, color)
            Next

            ' The solution group takes keyColor, while the expression and equals sign take color.
            _solutionGroup.Refresh(font, keyColor)
            _equalsLabel.Font = font
            _equalsLabel.Color = color
            _equalsLabel.CalculateDimensions()
        End Sub

        ''' <summary>
        ''' Calculates the width required for the display of the defined variable expression and its component groups
        ''' </summary>
        ''' <returns>the width required for display</returns>
        Public Function CalculateWidth() As Integer
            Dim width As Integer

            For Each gp As ComponentGroup In DisplayGroups
                width += gp.CalculateWidth
            Next

            width += _equalsLabel.Width
            width += _solutionGroup.CalculateWidth()
            ' A fixed 10 is added on top of the summed widths. SetLocationLeft spaces items by 2
            ' after each group and 2 on each side of the equals label.
            width += 10

            Return width
        End Function

        ''' <summary>
        ''' Calculates the maximum height of the defined variable expression's display groups; this value may be used by the host object 
        ''' to retain an overall consistent height
        ''' </summary>
        ''' <returns>the largest height from among the display groups</returns>
        Public Function CalculateHeight() As Integer
            Dim groupHeight As Integer
            Dim height As Integer

            For Each gp As ComponentGroup In DisplayGroups
                groupHeight = gp.CalculateHeight()

                If groupHeight > height Then
                    height = groupHeight
                End If
            Next

            groupHeight = _solutionGroup.CalculateHeight()

            If groupHeight > height Then
                height = groupHeight
            End If

            Return height
        End Function

        ''' <summary>
        ''' Sets horizontal location and dimension of elements of the defined variable expression 
        ''' </summary>
        ''' <param name="left">the location of the number for the defined variable expression relative to the location of the 
        ''' diagram</param>
        ''' <param name="numberingWidth">the width required to display the question number</param>
        ''' <param name="spacing">the spacing of component groups of the defined variable expression</param>
        ''' <param name="columnWidth">the width of the column in which the defined variable expression is displayed</param>
        Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
            ' Example: left 10, numbering 20, spacing 5 puts the first group at 35. A group of
            ' width 40 moves the next location to 77, the equals label to 79, and with a label
            ' width of 12 the solution to 93.
            Dim nextLocation As Integer = left + numberingWidth + spacing
            Dim index As Integer

            For Each gp As ComponentGroup In DisplayGroups
                If index = 0 Then
                    gp.IsFirstGroup = True
                End If
                gp.SetLocationLeft(nextLocation)
                nextLocation += (gp.Width)
                nextLocation += 2
                index += 1
            Next

            nextLocation += 2
            _equalsLabel.Left = nextLocation
            nextLocation += _equalsLabel.Width
            nextLocation += 2

            ' solution displayed in solution area
            _solutionGroup.SetLocationLeft(nextLocation)
            ' The answer line runs from the start of the solution to the right edge of the column.
            _answerLine.X1 = nextLocation
            _answerLine.X2 = left + columnWidth

            nextLocation += _solutionGroup.Width
        End Sub

        ''' <summary>
        ''' Sets vertical location of elements of the defined variable expression
        ''' </summary>
        ''' <param name="top">the location of the top of the diagram within which the defined variable expression is displayed</param>
        Public Sub SetLocationTop(ByVal top As Integer)
            For Each gp As ComponentGroup In DisplayGroups
                gp.SetLocationTop(top)
            Next

            _solutionGroup.SetLocationTop(top)
            _equalsLabel.Top = _solutionGroup.Top
            ' The answer line sits at the bottom of the solution group, and the equals label
            ' shares the solution's top.
            _answerLine.Y1 = top + _solutionGroup.Height
            _answerLine.Y2 = top + _solutionGroup.Height
        End Sub

        ''' <summary>
        ''' Adjusts the horizontal location of the defined variable expression
        ''' </summary>
        ''' <param name="leftAdjustment">the number by which the left location of the expression is to be adjusted</param>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            For Each gp As ComponentGroup In DisplayGroups
                gp.AdjustLocationLeft(leftAdjustment)
            Next

            _equalsLabel.Left += leftAdjustment
            _solutionGroup.AdjustLocationLeft(leftAdjustment)
            _answerLine.X1 += leftAdjustment
            _answerLine.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' Adjusts the vertical location of the defined variable expression
        ''' </summary>
        ''' <param name="topAdjustment">the number by which the top location of the defined variable expression is to be adjusted</param>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            For Each gp As ComponentGroup In DisplayGroups
                gp.AdjustLocationTop(topAdjustment)
            Next

            _equalsLabel.Top += topAdjustment
            _solutionGroup.AdjustLocationTop(topAdjustment)
            _answerLine.Y1 += topAdjustment
            _answerLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' Acquires the width of the answer group
        ''' </summary>
        ''' <returns>the width of the answer group</returns>
        Public Function AcquireAnswerWidth() As Integer
            Return _solutionGroup.Width
        End Function

        ''' <summary>
        ''' Sets font-related color change
        ''' </summary>
        ''' <param name="color">the color to be used for character display</param>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each gp As ComponentGroup In DisplayGroups
                gp.ApplyFontColorChange(color)
            Next

            _equalsLabel.Color = color
            _solutionGroup.ApplyFontColorChange(color)
            _answerLine.Color = color
        End Sub

        ''' <summary>
        ''' Sets color change of key (sub-group of the solution group)
        ''' </summary>
        ''' <param name="keyColor">the color of the key (sub-group of the solution group)</param>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each component As DisplayComponent In _solutionGroup.NonFractionalComponents
                component.Color = keyColor
            Next
        End Sub

        ''' <summary>
        ''' Sets line options pertaining to the solution of the defined variable expression
        ''' </summary>
        ''' <param name="answerLineOptions">encapsulation of all options pertaining to the lines of the solution of the 
        ''' defined variable expression</param>
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            _answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            _answerLine.Color = answerLineOptions.MyAnswerLineColor
            _answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Set the visibility of the answer line
        ''' </summary>
        ''' <param name="visible">true if visible; false otherwise</param>
        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _answerLine.Visible = visible
        End Sub


        Public Function Clone() As Object Implements ICloneable.Clone
            Dim expression As EquationsDefinedVariableExpression

            ' MemberwiseClone carries over the strings and numbers. Each reference field below is
            ' reassigned from that member's own Clone so the copy does not hold the original's
            ' instances.
            expression = CType(Me.MemberwiseClone, EquationsDefinedVariableExpression)

            expression._parseComponents = CType(Me.ParseComponents.Clone(), TCollection(Of ParseComponent))

            expression._displayGroups = CType(Me.DisplayGroups.Clone(), TCollection(Of ComponentGroup))

            expression._solutionGroup = CType(Me._solutionGroup.Clone(), ComponentGroup)
            expression._answerLine = CType(Me._answerLine.Clone(), XLine)
            expression._equalsLabel = CType(Me._equalsLabel.Clone(), XLabel)

            Return expression

        End Function

        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            For Each group As ComponentGroup In Me.DisplayGroups
                group.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            _equalsLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            ' The equals sign and answer line are always drawn. The value appears on the line only
            ' when drawing the answer key.
            If drawKey Then
                _solutionGroup.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End Sub

        Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then
                Return writer
            End If

            Dim index As Integer

            writer.WriteStartElement("Expression")
            ' ReadXml reads these attributes by position, so their order must stay parseValue,
            ' solution, variableLetter, answer.
            writer.WriteAttributeString("parseValue", Me.ParseValue)
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteAttributeString("variableLetter", Me.VariableLetter)
            writer.WriteAttributeString("answer", Me.Answer)

            For index = 0 To Me.ParseComponents.Count - 1
                writer.WriteStartElement("ParseComponent")

                ' Numbers are written in the invariant culture so a file saved under one culture
                ' reads back under another. CType converts the stored text using the current
                ' culture.
                If Me.ParseComponents(index).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                    writer.WriteAttributeString("value", _
                        CType(Me.ParseComponents(index).Value, Decimal).ToString(Globalization.CultureInfo.InvariantCulture))
                ElseIf Me.ParseComponents(index).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                    writer.WriteAttributeString("value", _
                        CType(Me.ParseComponents(index).Value, Integer).ToString(Globalization.CultureInfo.InvariantCulture))
                Else
                    writer.WriteAttributeString("value", Me.ParseComponents(index).Value)
                End If

                ' The type is written as the enum's numeric value, and ReadXml converts it back
                ' the same way. The value attribute must stay before the type attribute because
                ' ReadXml reads them in that order.
                writer.WriteAttributeString("type", CType(Me.ParseComponents(index).ParseType, String))
                writer.WriteEndElement() ' end of parse component
            Next

            writer.WriteEndElement() ' end of expression

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If

            ' The iterator must sit on the Expression element, since its four attributes are read
            ' by position.
            iterator.Current.MoveToFirstAttribute()
            Me.ParseValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Solution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.VariableLetter = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Answer = iterator.Current.Value

            iterator.Current.MoveToParent()

            Dim parseIterator As System.Xml.XPath.XPathNodeIterator
            Dim parseSubIterator As System.Xml.XPath.XPathNodeIterator
            Dim parse As ParseComponent
            Dim value As String = String.Empty
            Dim type As String = String.Empty

            iterator.MoveNext()
            parseIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            ' Components are appended, and existing ParseComponents are not cleared first.
            ' SolutionValue and VariableValue are not restored here, but SetParseValue recomputes
            ' VariableValue from the components.
            If parseIterator.Count > 0 Then
                While parseIterator.MoveNext()
                    parseSubIterator = parseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    parseSubIterator.Current.MoveToFirstAttribute()
                    value = parseSubIterator.Current.Value
                    parseSubIterator.Current.MoveToNextAttribute()
                    type = parseSubIterator.Current.Value
                    parse = New ParseComponent()

                    ' Only components whose type attribute is "1" have their value passed through
                    ' DecimalStringToInvariantDecimal.
                    If type = "1" Then
                        parse.Value = CType(Utilities.DecimalStringToInvariantDecimal(value), String)
                    Else
                        parse.Value = value
                    End If

                    parse.ParseType = CType(type, AlgebraComponentTypeEnumeration)
                    Me.ParseComponents.Add(parse)
                End While
            End If
        End Sub

#End Region

    End Class

End Namespace
