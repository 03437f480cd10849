' Provides helpers for the multiple-operations feature. They check that a file path exists, load
' an XML document from a file, build the built-in list of patterns, validate a pattern, and turn a
' pattern into a concrete equation. A pattern is a string where "n" stands for an integer, "d" for
' a decimal and "e" for an exponent, mixed with operators, grouping signs and spaces.
' IsValidPattern and GetEquationExpression both walk the pattern one character at a time into
' ParseComponent items. The first puts in fixed sample values and evaluates the result with
' MathParser. The second puts in random values, then runs the equation's processing, rendering and
' layout steps.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml
Imports System.IO
Imports Bestcode.MathParser

Namespace AdvancedOps
    Friend Module MultipleOperationsUtilities

        ''' <summary>
        ''' Returns the path unchanged only when it is non-empty and names an existing file, and
        ''' String.Empty otherwise, so callers test the result instead of catching exceptions. A
        ''' Nothing argument also returns String.Empty, because VB's = operator treats Nothing as
        ''' equal to an empty string.
        ''' </summary>
        Public Function VerifyFilePath(ByVal filePath As String) As String
            If filePath = String.Empty Then
                Return String.Empty
            Else
                If Not System.IO.File.Exists(filePath) Then
                    Return String.Empty
                Else
                    Return filePath
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing instead of throwing when the file cannot be opened or does not hold
        ''' well-formed XML, so every caller must check for Nothing before using the result.
        ''' </summary>
        Public Function GetXmlDocument(filePath As String) As XmlDocument
            Dim doc As New XmlDocument
            ' With no resolver, Load does not fetch external resources such as DTDs or entities
            ' referenced by the file.
            doc.XmlResolver = Nothing

            Dim myFile As FileStream
            ' Each exception File.Open can raise for a bad or inaccessible path ends in Nothing.
            ' The derived types come before their bases ArgumentException and IOException, so each
            ' Catch clause is reachable.
            Try
                ' FileShare.None opens the file exclusively, so a file that another handle has
                ' open raises IOException and this method returns Nothing.
                myFile = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
            Catch ex As ArgumentNullException
                Return Nothing
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            Catch ex As UnauthorizedAccessException
                Return Nothing
            Catch ex As NotSupportedException
                Return Nothing
            Catch ex As DirectoryNotFoundException
                Return Nothing
            Catch ex As PathTooLongException
                Return Nothing
            Catch ex As FileNotFoundException
                Return Nothing
            Catch ex As IOException
                Return Nothing
            End Try

            Try
                doc.Load(myFile)
            Catch ex As XmlException
                ' The stream is closed before returning so the exclusive share lock is released
                ' even when the XML is malformed.
                myFile.Close()
                Return Nothing
            End Try

            myFile.Close()
            Return doc
        End Function

        ''' <summary>
        ''' Builds a new collection on each call, so callers may change the items freely. Only the
        ''' first two patterns are set Active; the others keep the Boolean default of False.
        ''' </summary>
        Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
            Dim myCollection As New TCollection(Of PatternItem)

            Dim item As PatternItem

            item = New PatternItem
            item.Value = "n + n + n"
            item.Active = True
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n + n + n + n"
            item.Active = True
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "d + d + d"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n + n - n + n"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n * n + n"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n * (n + n)"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(n + n) * (n + n)"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(n + n) / n"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(n * n) - (n + n)"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "d * n"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n + ne"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(n + n)e"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n + ne + n + ne"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(n + n)e + (n + n)e"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "n * n * n"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(ne) * (ne) + n"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = "(de) * (de) + d"
            myCollection.Add(item)

            item = New PatternItem
            ' This pattern and the next have no operator before "(", so they rely on
            ' IsValidPattern and the equation treating adjacent groups as implied multiplication.
            ' The leading space in the next pattern is skipped by both parsers.
            item.Value = "(n + n)(n + n)"
            myCollection.Add(item)

            item = New PatternItem
            item.Value = " n(n + n)"
            myCollection.Add(item)

            Return myCollection
        End Function

        ''' <summary>
        ''' Accepts only the pattern letters n, d and e, the four operators, parentheses, brackets,
        ''' curly braces and spaces. It stops at the first other character, warns the user naming
        ''' that character, and returns False. For example, "n x n" warns on "x". "^" and "=" are
        ''' rejected here even though GetEquationExpression handles them.
        ''' </summary>
        Private Function CheckCharacters(ByVal expression As String) As Boolean
            Dim tmpStr As String = String.Empty
            For i As Integer = 0 To expression.Length - 1
                tmpStr = expression.Substring(i, 1)
                Select Case tmpStr
                    Case "n", "d", "e", "-", "+", "*", "/", "(", ")", "[", "]", "{", "}", " "
                    Case Else
                        Utilities.ShowWarningMessage(My.Resources.Resources.MessageInvalidCharacter & tmpStr)
                        Return False
                End Select
            Next
            Return True
        End Function

        ''' <summary>
        ''' Rejects Nothing, blank or whitespace-only patterns, and patterns with disallowed
        ''' characters, before any parsing. Each check returns False at once, so only
        ''' CheckCharacters shows a warning among them.
        ''' </summary>
        Public Function IsValidPattern(ByVal pattern As String) As Boolean
            If pattern Is Nothing Then Return False
            If pattern.Trim = String.Empty Then Return False
            If CheckCharacters(pattern) = False Then Return False

            Dim myParser As New MathParser
            Dim equationExpression As New MultipleOperationsExpression

            'XML for the multiple operations component stores the pattern as a string of variables and symbols that represent numbers
            'and giving a string containing these values as an argument to the myParser.Expression property will cause an error.
            'In this function we replace the variables and symbols with a "3" to indicate an integer and then build an expression string
            'from that and set the expression variable of the math parser.  If there is a problem evaluating the expression, we will know
            'the pattern is definitely invalid.  However, if the expression evaluates without a problem, we can not be 100% sure that
            'the pattern is valid.  In other words we can determine that a pattern is invalid, but beyond that we have to take a chance
            'and hope the pattern is good.

            Dim myValue As String = String.Empty
            Dim component As ParseComponent

            'Create an equation expression
            For counter As Int32 = 0 To pattern.Length - 1
                ' Each pattern letter becomes a fixed sample value: "n" becomes 3, "d" becomes
                ' CStr(1 / 2), and "e" becomes exponent 2. Operators and grouping signs are kept
                ' as they are, and spaces and "=" produce no component.
                myValue = pattern.Substring(counter, 1)
                Select Case myValue
                    Case "n"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(3))
                        equationExpression.ParseComponents.Add(component)
                    Case "d"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, CStr(1 / 2))
                        equationExpression.ParseComponents.Add(component)
                    Case "e"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, CStr(2))
                        equationExpression.ParseComponents.Add(component)
                    Case "("
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case ")"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "*"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "/"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "+"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "-"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "["
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "]"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "{"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "}"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightCurlyBrace, myValue)
                        equationExpression.ParseComponents.Add(component)
                    Case "="
                    Case " "
                    Case Else
                End Select
            Next

            ' These flags record whether the last emitted item was a number or a closing
            ' parenthesis, bracket or brace. The next loop reads them to insert "*" where the
            ' pattern implies multiplication.
            Dim isPreviousNumber As Boolean = False
            Dim isPreviousParen As Boolean = False
            Dim isPreviousBracket As Boolean = False
            Dim isPreviousCBrace As Boolean = False
            Dim expressionString As String = String.Empty

            'Create the expression string so we can evaluate it with the math parser. This will take care of implied
            'multiplication between a number and a left parenthesis, bracket or curly brace.
            For Each component In equationExpression.ParseComponents
                Select Case component.ParseType
                    ' An exponent is written as "^" followed by its value and clears every flag.
                    ' For example, "(ne) * (ne) + n" becomes "(3^2)*(3^2)+3".
                    Case AdvancedOpsComponentTypeEnumeration.Exponent
                        expressionString &= "^"
                        expressionString &= component.Value
                        isPreviousNumber = False
                        isPreviousParen = False
                        isPreviousBracket = False
                        isPreviousCBrace = False
                    ' A closing sign sets only its own flag and clears the other closing flags.
                    ' isPreviousNumber is left as it was.
                    Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                        isPreviousParen = True
                        isPreviousBracket = False
                        isPreviousCBrace = False
                        expressionString &= component.Value
                    Case AdvancedOpsComponentTypeEnumeration.RightBracket
                        isPreviousBracket = True
                        isPreviousParen = False
                        isPreviousCBrace = False
                        expressionString &= component.Value
                    Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                        isPreviousCBrace = True
                        isPreviousParen = False
                        isPreviousBracket = False
                        expressionString &= component.Value
                    Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                        ' "(" gets an implied "*" after a number or after any closing sign. So "(n
                        ' + n)(n + n)" becomes "(3+3)*(3+3)" and " n(n + n)" becomes "3*(3+3)".
                        If isPreviousParen Or isPreviousBracket Or isPreviousCBrace Or isPreviousNumber Then
                            expressionString &= "*"
                            expressionString &= component.Value
                        Else
                            expressionString &= component.Value
                        End If
                        isPreviousNumber = False
                        isPreviousParen = False
                        isPreviousBracket = False
                        isPreviousCBrace = False
                    Case AdvancedOpsComponentTypeEnumeration.LeftBracket
                        ' "[" gets an implied "*" only after a number or after another "]". After
                        ' ")" or "}" it is appended with no operator.
                        If isPreviousBracket Or isPreviousNumber Then
                            expressionString &= "*"
                            expressionString &= component.Value
                        Else
                            expressionString &= component.Value
                        End If
                        isPreviousNumber = False
                        isPreviousParen = False
                        isPreviousBracket = False
                        isPreviousCBrace = False
                    Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                        ' "{" gets an implied "*" only after a number or after another "}",
                        ' matching how brackets are treated.
                        If isPreviousCBrace Or isPreviousNumber Then
                            expressionString &= "*"
                            expressionString &= component.Value
                        Else
                            expressionString &= component.Value
                        End If
                        isPreviousNumber = False
                        isPreviousParen = False
                        isPreviousBracket = False
                        isPreviousCBrace = False
                    Case AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal
                        ' A number right after another number or after any closing sign is joined
                        ' with "*". For example, ")n" in "(n + n)n" becomes ")*3".
                        If isPreviousNumber Or isPreviousParen Or isPreviousBracket Or isPreviousCBrace Then
                            expressionString &= "*"
                            expressionString &= component.Value
                            ' The flag stays set after an inserted "*", so "nnn" becomes "3*3*3".
                            isPreviousNumber = True
                        Else
                            expressionString &= component.Value
                            isPreviousNumber = True
                        End If
                        isPreviousParen = False
                        isPreviousBracket = False
                        isPreviousCBrace = False
                    Case Else
                        ' Operators reach this branch and are appended as they are; they clear
                        ' every flag, so the next number or group gets no implied "*".
                        expressionString &= component.Value
                        isPreviousNumber = False
                        isPreviousParen = False
                        isPreviousBracket = False
                        isPreviousCBrace = False
                End Select
            Next

            ' For "(n + n) / n" the parser receives "(3+3)/3". A ParserException from Evaluate
            ' shows its message and marks the pattern invalid; other exception types are not
            ' caught here.
            myParser.Expression = expressionString
            Try
                myParser.Evaluate()
            Catch ex As ParserException
                Utilities.ShowWarningMessage(ex.Message)
                Return False
            End Try
            Return True

        End Function

        ''' <summary>
        ''' Builds a displayable equation from a pattern, putting random values in place of the
        ''' pattern letters. exponents and decimalPlaces are strings turned into arrays by
        ''' MyMath.Utilities. maxDecimalPlaces must be non-empty and start with a digit.
        ''' </summary>
        Public Function GetEquationExpression(ByVal pattern As String, _
                                              ByVal rangeLow As Int32, _
                                          ByVal rangeHigh As Int32, _
                                          ByVal exponents As String, _
                                          ByVal decimalPlaces As String, _
                                          ByVal maxDecimalPlaces As String, _
                                          ByVal myFont As Font) As MultipleOperationsExpression

            rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)
            Dim intExponents() As Int32 = MyMath.Utilities.GetExponents(exponents, 10)
            Dim intDecimalPlaces() As Int32 = MyMath.Utilities.GetDecimalPlaces(decimalPlaces, 10)
            Dim component As ParseComponent

            'variable myValue is used to parse the pattern string
            Dim myValue As String = String.Empty

            'variable number is used to hold an integer random number
            Dim number As Int32

            'variable decimalPlaceCount is used for the decimal places number
            Dim decimalPlaceCount As Int32

            'variable numberS is used to hold a string
            Dim numberS As String = String.Empty

            'variable exponentS is used to hold a string
            Dim exponentString As String = String.Empty


            'CREATE EQUATION EXPRESSION
            Dim myEquation As New MultipleOperationsExpression
            ' Only the first character is converted, so "3" gives 3 and "12" gives 1. An empty
            ' string throws from Substring, and a non-digit first character throws from CInt.
            myEquation.MaxDecimalPlaces = CInt(maxDecimalPlaces.Substring(0, 1))
            myEquation.Pattern = pattern
            myEquation.ParseComponents.Clear()

            ' Reads the stored Pattern rather than the argument, one character at a time,
            ' appending one component per recognised character. Characters not listed are dropped
            ' silently.
            For counter As Int32 = 0 To myEquation.Pattern.Length - 1
                myValue = myEquation.Pattern.Substring(counter, 1)
                Select Case myValue
                    Case "n"
                        ' Random.Next excludes its upper bound, so rangeHigh + 1 makes rangeHigh
                        ' itself reachable. For example, a range of 1 to 9 calls Next(1, 10) and
                        ' yields 1 through 9. The Random instance belongs to FormWorkspace and is
                        ' shared across calls.
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(My.Forms.FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)))
                        myEquation.ParseComponents.Add(component)

                    Case "d"
                        ' A decimal starts from a random integer in the same range. Its
                        ' decimal-place count is taken from intDecimalPlaces at an index returned
                        ' by GetDecimalCounterToTen, and both are passed to GetDecimalValue.
                        number = My.Forms.FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1)
                        decimalPlaceCount = intDecimalPlaces(MyMath.Utilities.GetDecimalCounterToTen())
                        numberS = MyMath.Utilities.GetDecimalValue(number, decimalPlaceCount)
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, numberS)
                        myEquation.ParseComponents.Add(component)

                    Case "e"
                        ' The exponent is chosen from the parsed exponent list with the same index
                        ' helper, and is stored as text.
                        exponentString = CStr(intExponents(MyMath.Utilities.GetDecimalCounterToTen()))
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, exponentString)
                        myEquation.ParseComponents.Add(component)

                    Case "^"
                        ' Unlike IsValidPattern, this method accepts "^" and emits an ExpSymbol
                        ' component for it.
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "("
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case ")"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "["
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "]"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "{"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "}"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightCurlyBrace, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "*"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "/"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "+"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "-"
                        component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, myValue)
                        myEquation.ParseComponents.Add(component)

                    Case "="
                        'do nothing because the equation will contain its own equation symbol
                    Case " "
                        'do nothing because the argument is a space
                    Case Else

                End Select

            Next
            'END PROCEDURE TO CREATE EQUATION EXPRESSION

            myEquation.Process()
            ' After Process, the equation sets its display values and is rendered with the given
            ' font in black and red. Its width and height are then calculated and it is placed at
            ' offset 10, 10 before being returned.
            myEquation.SetDisplayValue()
            myEquation.Refresh(myFont, Color.Black, Color.Red)
            myEquation.CalculateWidth()
            myEquation.CalculateHeight()
            myEquation.SetLocationLeft(10)
            myEquation.SetLocationTop(10)

            Return myEquation

        End Function

    End Module

End Namespace
