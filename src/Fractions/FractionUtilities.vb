' Produces numerators for fractions and checks user-typed expression patterns before they are
' used. GetNumerator gathers the multiples below the denominator of each factor that
' MyMath.Utilities.GetFactors returns, then picks one at random. IsValidPattern works in stages:
' it tokenizes a pattern with GetPatternElements, rejects unknown tokens through CheckCharacters,
' turns the tokens into ParseComponent objects with sample values, renders them with
' GetParseValue, and lets the Bestcode parser evaluate the result. A bad token or a parser error
' shows a warning and returns False.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Text.RegularExpressions

Namespace Fractions

	Friend Module FractionUtilities
		''' <summary>
		''' Used only by GetNumerator and created with the default seed.
		''' </summary>
		Private m_myRandom As New Random()

		''' <summary>
		''' Returns a numerator that shares a factor with the denominator. If no factors are found,
		''' it returns any value from 1 to denominator - 1 instead.
		''' </summary>
		Public Function GetNumerator(ByVal denominator As Integer) As Integer
			Dim result As Integer
			Dim multiples As New List(Of Integer)
			Dim groupMultiples() As Integer
			Dim index As Integer

			Dim factors As List(Of Integer) = MyMath.Utilities.GetFactors(denominator)

			If factors.Count = 0 Then
				' The upper bound of Random.Next is exclusive, so for denominator 7 the result is
				' 1 through 6.
				result = m_myRandom.Next(1, denominator)
			Else
				For counter As Integer = 0 To factors.Count - 1
					' Multiples are not deduplicated across factors. For denominator 12, the value
					' 6 comes from both factor 2 and factor 3, so it is twice as likely to be
					' picked.
					groupMultiples = GetMultiplesOfFactor(factors(counter), denominator)
					multiples.AddRange(groupMultiples)
				Next
				index = m_myRandom.Next(multiples.Count)
				result = multiples(index)
			End If
			Return result
		End Function

		''' <summary>
		''' Returns factor, 2*factor and so on, up to the last multiple strictly below the
		''' denominator. For factor 3 and denominator 12, factorCount is 4, the loop runs for 0 to 2
		''' and yields 3, 6, 9. A factor equal to the denominator yields an empty array.
		''' </summary>
		Private Function GetMultiplesOfFactor(factor As Integer, denominator As Integer) As Integer()
			Dim element As New List(Of Integer)
			Dim temp As Integer
			Dim myElements() As Integer
			Dim factorCount As Integer = denominator \ factor

			For counter As Integer = 0 To factorCount - 2
				temp += factor
				element.Add(temp)
			Next
			myElements = element.ToArray
			Return myElements
		End Function

		''' <summary>
		''' Removes every "{" and "}" and turns every lowercase "z" into a space. A lone brace is
		''' read as a literal character by the regex engine.
		''' </summary>
		Public Function StripBracesAndSpacingMarker(fractionString As String) As String
			Dim myString As String = String.Empty

			myString = Regex.Replace(fractionString, "{", "")
			myString = Regex.Replace(myString, "}", "")
			myString = Regex.Replace(myString, "z", " ")

			Return myString
		End Function

		''' <summary>
		''' Passes only tokens in the list below, so an "f" followed by any other character (such as
		''' "f3") fails. The check stops at the first bad token and appends it to the warning text.
		''' </summary>
		Private Function CheckCharacters(expressionPattern As String) As Boolean
			Dim pattern As List(Of String) = GetPatternElements(expressionPattern)
			For i As Integer = 0 To pattern.Count - 1
				Dim element As String = pattern(i)
				Select Case element
					Case "f1", "f2", "n", "-", "/", "(", ")", "*", "+", " "
					'Do nothing
					Case Else
						Utilities.ShowWarningMessage(My.Resources.MessageInvalidCharacter & element)
						Return False
				End Select
			Next
			Return True
		End Function

		''' <summary>
		''' Nothing or whitespace returns False without a warning. Later failures warn before
		''' returning False.
		''' </summary>
		Public Function IsValidPattern(expressionPattern As String) As Boolean
			If expressionPattern Is Nothing Then
				Return False
			ElseIf expressionPattern.Trim = String.Empty Then
				Return False
			End If

			If Not CheckCharacters(expressionPattern) Then
				Return False
			End If
			Dim parser As New Bestcode.MathParser.MathParser
			Dim expression As New MultipleOperationsExpression
			Dim myComponent As ParseComponent

			Dim myPattern As List(Of String) = (GetPatternElements(expressionPattern))
			For i As Integer = 0 To myPattern.Count - 1
				Dim element As String = myPattern(i)
				Select Case element
					' Fractions render as 0.5 and integers as 3, so "(f1 + n) f2" becomes
					' "(0.5+3)*0.5" after GetParseValue inserts the implied multiplication.
					Case "f1"
						'Use .5 to verify "f1"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.Fraction, 0.5)
						expression.ParseComponents.Add(myComponent)
					Case "f2"
						'Use .5 to verify "f2"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.Fraction, 0.5)
						expression.ParseComponents.Add(myComponent)
					Case "n"
						'Use 3 to verify "n"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.NumberInteger, 3)
						expression.ParseComponents.Add(myComponent)
					Case "("
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.LeftParenthesis, element)
						expression.ParseComponents.Add(myComponent)
					Case ")"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.RightParenthesis, element)
						expression.ParseComponents.Add(myComponent)
					Case "*"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolMultiply, element)
						expression.ParseComponents.Add(myComponent)
					Case "/"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolDivision, element)
						expression.ParseComponents.Add(myComponent)
					Case "+"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolAddition, element)
						expression.ParseComponents.Add(myComponent)
					Case "-"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolSubtraction, element)
						expression.ParseComponents.Add(myComponent)
					Case " ", "="
						'Ignore spaces for the validation check
						'If any spaces are unnecessary, then they
						'have already been filtered out.
				End Select
			Next

			Dim parseValue As String = GetParseValue(expression.ParseComponents)
			'Parse the expression to determine if the expression syntax is valid

			parser.Expression = parseValue
			' Only ParserException is caught. Any other exception from Evaluate reaches the
			' caller.
			Try
				parser.Evaluate()
			Catch exception As Bestcode.MathParser.ParserException
				Utilities.ShowWarningMessage(exception.Message)
				Return False
			End Try
			Return True
		End Function
	End Module
End Namespace
