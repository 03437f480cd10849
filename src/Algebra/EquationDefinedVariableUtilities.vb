' Decides whether a pattern string describes an equation that can be evaluated. The pattern is
' built from the placeholder letters v, n, d and e, with operators and grouping symbols between
' them. IsValidPattern runs the checks in a fixed order: reject blank input, screen characters
' through CheckCharacters, require a variable, and limit the number of fractional divisions. It
' then turns each character into a ParseComponent holding a fixed sample value and rebuilds those
' components into arithmetic text with implicit multiplications written out. A trial evaluation
' with the Bestcode MathParser decides the result, and each rejection after the blank-input check
' shows a warning before returning False.
Option Explicit On
Imports System.Globalization


Namespace Algebra
    Module EquationDefinedVariableUtilities
        ''' <summary>
        ''' Returns True only when every check passes and the rebuilt text evaluates without a
        ''' ParserException. The computed value itself is never used. Null or blank input returns
        ''' False silently, while every later rejection shows a warning first.
        ''' </summary>
        Public Function IsValidPattern(ByVal pattern As String) As Boolean
            Dim myParser As Bestcode.MathParser.MathParser
            Dim myExpression As Algebra.EquationsExpression
            Dim ParseComponent As ParseComponent
            Dim myCharacter As String = String.Empty
            Dim hasVariable As Boolean = False
            Dim numberOfOpen As Integer
            Dim numberOfCloseCurly As Integer
            Dim numberOfClose As Integer
            ' These flags record what kind of token was appended last while the expression is
            ' rebuilt. Each decides whether an explicit "*" goes in front of the next operand or
            ' opening symbol.
            Dim HasNumerator As Boolean
            Dim HasDenominator As Boolean
            Dim HasExponent As Boolean
            Dim HasBracket As Boolean


            ' Nothing and whitespace-only patterns are rejected here with no warning message,
            ' unlike the checks that follow.
            If pattern Is Nothing Then
                Return False
            End If

            If pattern.Trim = String.Empty Then
                Return False
            End If

            ' CHECK FOR VALID CHARACTERS
            If CheckCharacters(pattern) = False Then Return False

            myParser = New Bestcode.MathParser.MathParser
            myExpression = New EquationsExpression
            ' At least one "v" must be present, so a pattern made only of constants, such as
            ' "n+n", is rejected with a warning.
            For i As Integer = 0 To pattern.Length - 1
                myCharacter = pattern.Substring(i, 1)
                If myCharacter.ToLower(CultureInfo.InvariantCulture) = "v" Then
                    hasVariable = True
                End If
            Next
            If hasVariable = False Then
                Utilities.ShowWarningMessage("No variable in equation.")
                Return False
            End If
            ' This scan counts "{" into numberOfOpen, "}" into numberOfCloseCurly and "/" into
            ' numberOfClose.
            For i As Integer = 0 To pattern.Length - 1
                myCharacter = pattern.Substring(i, 1)
                If myCharacter = "{" Then
                    numberOfOpen += 1
                ElseIf myCharacter = "}" Then
                    numberOfCloseCurly += 1
                ElseIf myCharacter = "/" Then
                    numberOfClose += 1
                End If
            Next
            ' All three counts must exceed their limits for a rejection. For example,
            ' "{v}/{n}/{v}" has three "{", three "}" and two "/", so it is rejected. "{v}/{n}" has
            ' only one "/", so it passes no matter how many braces it has.
            If numberOfClose > 1 And numberOfOpen > 2 And numberOfCloseCurly > 2 Then
                Utilities.ShowWarningMessage("Only 1 fractional division section is allowed per equation.")
                Return False
            End If
            ' Each placeholder becomes a component with a fixed sample value (v 4, n 3, d 0.5, e
            ' 2) so the pattern can be trial-evaluated. Each symbol keeps its own character as its
            ' value.
            For i As Integer = 0 To pattern.Length - 1
                myCharacter = pattern.Substring(i, 1)

                Select Case myCharacter

                    Case "v"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.Variable, 4)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "n"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.NumberInteger, 3)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "d"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.NumberDecimal, 0.5)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "e"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.Exponent, 2)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "("
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.LeftParenthesis, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case ")"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.RightParenthesis, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "*"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.SymbolMultiply, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "/"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.SymbolDivision, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "+"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.SymbolAddition, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "-"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.SymbolSubtraction, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)
                    Case "["
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.LeftBracket, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "]"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.RightBracket, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "{"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.LeftCurlyBrace, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    Case "}"
                        ParseComponent = New ZallaLor.MathResourceStudio7.Algebra.ParseComponent(ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.RightCurlyBrace, myCharacter)
                        myExpression.ParseComponents.Add(ParseComponent)

                    ' Spaces are skipped here, so they never reach the rebuilt text.
                    Case "=", " "
                        Continue For

                End Select
            Next


            '  Reconstruct the myExpression
            Dim strConstVal As String = String.Empty


            ' Components are appended in order, and a "*" is inserted wherever juxtaposition
            ' implies multiplication. For example, "n(v)" gives "3", then "3*(" because
            ' HasNumerator is set, then "3*(4", and finally "3*(4)".
            For Each myPc As ParseComponent In myExpression.ParseComponents
                Select Case myPc.ParseType
                    ' An exponent is written as "^" followed by its sample value, so "ve" becomes
                    ' "4^2". All flags are cleared afterwards, so the exponent never causes a "*"
                    ' before the next token.
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.Exponent
                        strConstVal += "^"
                        strConstVal += myPc.Value
                        HasNumerator = False
                        HasDenominator = False
                        HasExponent = False
                        HasBracket = False

                    ' A closing parenthesis sets HasDenominator, so a following operand or "("
                    ' gets a "*". For example, "(v)(n)" becomes "(4)*(3)".
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.RightParenthesis
                        HasDenominator = True
                        HasExponent = False
                        HasBracket = False
                        strConstVal += myPc.Value

                    ' A closing bracket sets HasBracket, so a following operand or "[" gets a "*".
                    ' For example, "[v][n]" becomes "[4]*[3]".
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.RightBracket
                        HasBracket = True
                        HasDenominator = False
                        HasExponent = False
                        strConstVal = strConstVal & myPc.Value

                    ' A closing curly brace sets HasExponent, so a following operand or "{" gets a
                    ' "*". For example, "{v}{n}" becomes "{4}*{3}".
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.RightCurlyBrace
                        HasExponent = True
                        HasDenominator = False
                        HasBracket = False
                        strConstVal += myPc.Value

                    ' A "(" gets a "*" only after an operand or a ")". The flags are then cleared,
                    ' so the first operand inside the parentheses is appended without a "*".
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.LeftParenthesis
                        If HasDenominator = True Or HasNumerator = True Then
                            strConstVal += "*"
                            strConstVal += myPc.Value
                        Else
                            strConstVal += myPc.Value
                        End If

                        ' initialize values

                        HasNumerator = False
                        HasDenominator = False
                        HasExponent = False
                        HasBracket = False

                    ' A "[" gets a "*" only after an operand or a "]", and then clears the flags
                    ' like the other openers.
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.LeftBracket
                        If HasBracket = True Or HasNumerator = True Then
                            strConstVal += "*"
                            strConstVal += myPc.Value
                        Else
                            strConstVal += myPc.Value
                        End If

                        ' initialize values
                        HasNumerator = False
                        HasDenominator = False
                        HasExponent = False
                        HasBracket = False

                    ' A "{" gets a "*" only after an operand or a "}", and then clears the flags
                    ' like the other openers.
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If HasExponent = True Or HasNumerator = True Then
                            strConstVal += "*"
                            strConstVal += myPc.Value
                        Else
                            strConstVal += myPc.Value
                        End If

                        ' initialize values
                        HasNumerator = False
                        HasDenominator = False
                        HasExponent = False
                        HasBracket = False

                    ' Any operand that directly follows another operand or a closing symbol gets a
                    ' "*". For example, "nv" becomes "3*4" and "(n)v" becomes "(3)*4".
                    ' HasNumerator is then set so the next token can react to it.
                    Case ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.NumberInteger, ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.NumberDecimal, ZallaLor.MathResourceStudio7.Algebra.AlgebraComponentTypeEnumeration.Variable

                        If HasNumerator = True Or HasDenominator = True Or HasExponent = True Or HasBracket = True Then
                            strConstVal += "*"
                            strConstVal += myPc.Value
                            HasNumerator = True
                        Else
                            strConstVal += myPc.Value
                            HasNumerator = True
                        End If

                        HasDenominator = False
                        HasExponent = False
                        HasBracket = False

                    ' Only the operators + - * / reach this branch. They are appended as they are,
                    ' and the flags are cleared, so no "*" is inserted after an operator: "v+n"
                    ' becomes "4+3".
                    Case Else
                        strConstVal += myPc.Value

                        '  initial values
                        HasNumerator = False
                        HasDenominator = False
                        HasExponent = False
                        HasBracket = False

                End Select


            Next

            ' Only a ParserException marks the pattern as invalid, and its message is shown to the
            ' user. Exceptions of any other type propagate to the caller.
            myParser.Expression = strConstVal
            Try
                myParser.Evaluate()
            Catch ex As Bestcode.MathParser.ParserException
                Utilities.ShowWarningMessage(ex.Message)
                Return False
            End Try
            Return True

        End Function


        ''' <summary>
        ''' Acts as a case-sensitive whitelist, where the empty Case bodies mark the accepted
        ''' characters. The first character not on the list triggers a warning that includes that
        ''' character, and the function returns False.
        ''' </summary>
        Private Function CheckCharacters(ByVal expression As String) As Boolean
            ' CHECK FOR VALID CHARACTERS

            Dim myCharacter As String = String.Empty
            For i As Integer = 0 To expression.Length - 1
                myCharacter = expression.Substring(i, 1)
                Select Case myCharacter

                    Case "v"
                    Case "n"
                    Case "d"
                    Case "e"
                    Case "-"
                    Case "+"
                    Case "*"
                    Case "/"
                    Case "("
                    Case ")"
                    Case "["
                    Case "]"
                    Case "{"
                    Case "}"
                    Case " "

                    Case Else
                        Utilities.ShowWarningMessage(My.Resources.MessageInvalidCharacter + myCharacter)
                        Return False

                End Select
            Next

            ' An empty string also reaches this line and returns True, because the loop never
            ' runs. IsValidPattern has already rejected blank input before calling this function.
            Return True
        End Function
    End Module
End Namespace
