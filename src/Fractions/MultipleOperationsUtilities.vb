' Turns pattern strings such as "f1 + f2 - n" into random arithmetic problems and loads XML files
' from disk. GetPatternElements splits a pattern into tokens. GetExpressionParseComponents turns
' each token into a ParseComponent, drawing fractions through GetFraction or
' GetFractionCommonDenominator and integers from a range. GetParseValue then joins the components
' into the text a math parser evaluates, adding "*" where multiplication is only implied. All
' random draws come from one module-level Random. PatternItem stores a pattern with its on/off
' flag, and GetDefaultPatterns supplies the starting set.
Imports System.IO
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections


Namespace Fractions
	Friend Module MultipleOperationsUtilities
		'Fields
		Private m_myRandom As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))

		''' <summary>
		''' In Visual Basic, Nothing compares equal to String.Empty, so a null path also returns an
		''' empty string. Callers get either a path that exists or an empty string.
		''' </summary>
		Public Function VerifyFilePath(filePath As String) As String
			If filePath = String.Empty Then Return String.Empty

			If Not (File.Exists(filePath)) Then
				Return String.Empty
			Else
				Return filePath
			End If
		End Function

		''' <summary>
		''' Opens the file read-only with FileShare.None, so a file that is already open elsewhere
		''' fails to open and yields Nothing. A file that cannot be opened also yields Nothing, and
		''' so does malformed XML. Any other Load exception closes the stream and is rethrown.
		''' </summary>
		Public Function GetXmlDocument(filePath As String) As XmlDocument
			Dim doc As New XmlDocument
			Dim fs As FileStream

			Try
				' Each derived exception is caught before its base, for example
				' ArgumentNullException before ArgumentException and FileNotFoundException before
				' IOException. Every branch returns Nothing.
				fs = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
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
				doc.Load(fs)
			Catch ex As XmlException
				fs.Close()
				Return Nothing
			Catch
				fs.Close()
				Throw
			End Try

			' The stream is closed on every path after a successful open.
			fs.Close()
			Return doc
		End Function

		''' <summary>
		''' Builds a new collection of ten patterns on each call. Patterns whose Active is not set
		''' keep the Boolean default False, so only the first, second, third and sixth start active.
		''' </summary>
		Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
			Dim myCollection As New TCollection(Of PatternItem)
			Dim temp As PatternItem

			temp = New PatternItem()
			temp.Value = "f1 + f1 + f1"
			temp.Active = True
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "f1 + f2 + f1 + f2"
			temp.Active = True
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "f1 + f2 - f1"
			temp.Active = True
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "f2 + f1 + n"
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "f1 * f2 + f2"
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "f1 * f1 * f1"
			temp.Active = True
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "(f1 * f2) + (f1 * f2)"
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "(f1 + f1) * (f1 + f1)"
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "(f1 + f1) / f1"
			myCollection.Add(temp)

			temp = New PatternItem()
			temp.Value = "(f2 + f2) - (f1 * f1)"
			myCollection.Add(temp)

			Return myCollection
		End Function

		''' <summary>
		''' Appends to expression.ParseComponents without clearing it. Each "f1" or "f2" occurrence
		''' draws a new fraction, so "f1 + f1" usually gives two different fractions built from the
		''' same settings.
		''' </summary>
		Public Sub GetExpressionParseComponents(ByRef expression As MultipleOperationsExpression,
		ByVal myPatternElements As List(Of String),
		ByVal fractionProperties1 As MultipleOpsFraction,
		ByVal fractionProperties2 As MultipleOpsFraction,
		ByVal commonDenominator1 As Integer,
		ByVal commonDenominator2 As Integer,
		ByVal numRangeLow As Integer,
		ByVal numRangeHigh As Integer)

			Dim myComponent As ParseComponent
			Dim thisElement As String
			Dim myFraction As Fraction
			Dim fractionValue As String

			For index As Integer = 0 To myPatternElements.Count - 1
				thisElement = myPatternElements(index)
				Select Case thisElement
					Case "f1"
						' With CommonDenominators set, the caller's denominator is used instead of
						' a random one.
						If fractionProperties1.CommonDenominators Then
							myFraction = GetFractionCommonDenominator(fractionProperties1, commonDenominator1)
						Else
							myFraction = GetFraction(fractionProperties1)
						End If
						' Value holds the decimal text that the parser reads, while the Fraction
						' object is kept for display.
						fractionValue = myFraction.ToDecimal
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.Fraction, myFraction, fractionValue)
						expression.ParseComponents.Add(myComponent)

					Case "f2"
						If fractionProperties2.CommonDenominators Then
							myFraction = GetFractionCommonDenominator(fractionProperties2, commonDenominator2)
						Else
							myFraction = GetFraction(fractionProperties2)
						End If

						fractionValue = myFraction.ToDecimal

						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.Fraction, myFraction, fractionValue)
						expression.ParseComponents.Add(myComponent)

					Case "n"
						' Adding 1 makes the range inclusive, so 2 and 5 give 2 to 5. Random.Next
						' throws ArgumentOutOfRangeException if numRangeLow exceeds numRangeHigh +
						' 1.
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.NumberInteger,
						m_myRandom.Next(numRangeLow, numRangeHigh + 1))
						expression.ParseComponents.Add(myComponent)

					Case "("
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.LeftParenthesis, thisElement)
						expression.ParseComponents.Add(myComponent)

					Case ")"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.RightParenthesis, thisElement)
						expression.ParseComponents.Add(myComponent)

					Case "*"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolMultiply, thisElement)
						expression.ParseComponents.Add(myComponent)

					Case "/"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolDivision, thisElement)
						expression.ParseComponents.Add(myComponent)

					Case "+"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolAddition, thisElement)
						expression.ParseComponents.Add(myComponent)

					Case "-"
						myComponent = New ParseComponent(MultipleOpsComponentTypeEnumeration.SymbolSubtraction, thisElement)
						expression.ParseComponents.Add(myComponent)

					' Tokens not listed, such as "f3" or "x", are dropped without notice.
					Case " ", "="
						'Ignore unnecessary spaces
				End Select
			Next
		End Sub

		''' <summary>
		''' Splits a pattern into one-character tokens, except that "f" is joined to the next
		''' non-space character. For example, "(f1 * f2)" becomes "(", "f1", "*", "f2", ")". Digits
		''' are not grouped, so "12" gives "1" and "2".
		''' </summary>
		Public Function GetPatternElements(pattern As String) As List(Of String)
			Dim myList As New List(Of String)
			Dim temp As String
			Dim myElement As String = String.Empty
			Dim isFraction As Boolean

			For index As Integer = 0 To pattern.Length - 1
				temp = pattern.Substring(index, 1)

				' Whitespace is skipped even between "f" and its digit, so "f 2" still gives "f2".
				If temp.Trim = String.Empty Then
					'This is a space character-ignore it
					Continue For
				End If

				If isFraction Then
					'The "f" flag is present: append the temp character
					'to the current element value to form the common denominator number
					myElement &= temp
					isFraction = False
				Else
					'The current element is not a Fraction-start a new element
					myElement = temp
				End If

				' A lone "f" is held back until the next character arrives. A trailing "f"
				' therefore never reaches the list.
				If temp = "f" Then
					'The next element will be a fraction
					'with a denominator to the right of the "f" character
					isFraction = True
				Else
					myList.Add(myElement)
				End If
			Next

			Return myList
		End Function

		''' <summary>
		''' Builds one random fraction from the settings. The numerator is below the denominator,
		''' and a whole-number part is added when cardinal numbers are on. The fraction is then
		''' optionally reduced, converted to improper form, and made negative, in that order.
		''' </summary>
		Public Function GetFraction(myFractionProperties As MultipleOpsFraction) As Fraction
			Dim myDenominatorArray() As Integer

			myDenominatorArray = MyMath.Utilities.GetRandomIntegerArray(myFractionProperties.Denominators, 200)

			Dim myDenom As Integer
			Dim myNum As Integer
			Dim myCardinal As Integer
			Dim MyCardinalNumber As Boolean
			Dim rangeLow As Integer
			Dim rangeHigh As Integer

			'Get Range Values
			rangeLow = myFractionProperties.CardinalNumbers.RangeLow
			rangeHigh = myFractionProperties.CardinalNumbers.RangeHigh
			rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)

			'Get the cardinal number
			If myFractionProperties.CardinalNumbers.UseCardinalNumbers = True Then
				myCardinal = m_myRandom.Next(rangeLow, rangeHigh + 1)
				MyCardinalNumber = True
			Else
				myCardinal = 0
				MyCardinalNumber = False
			End If

			'Get the denominator from the denominator array
			If myDenominatorArray.Length < 200 Then
				myDenom = 0
			Else
				myDenom = myDenominatorArray(MyMath.Utilities.GetRandomCounter200)
			End If

			'Get the numerator
			If myDenom <> 0 Then
				' Gives a proper numerator from 1 to myDenom - 1. For example, denominator 8 gives
				' 1 to 7, and denominator 1 gives 1, because Random.Next returns minValue when
				' both bounds are equal.
				myNum = m_myRandom.Next(1, myDenom)
			Else
				myNum = 0
			End If

			'Return the fraction
			Dim result As Fraction
			result = New Fraction(myNum, myDenom, myCardinal)
			' A zero whole-number part is allowed only when whole numbers were requested. After
			' conversion to an improper fraction this is switched off again.
			result.AllowCardinalNumberZero = MyCardinalNumber
			If myFractionProperties.LowestTerms Then
				result.NormalizeNumerator()
			End If

			If myFractionProperties.CardinalNumbers.UseCardinalNumbers Then
				If myFractionProperties.CardinalNumbers.DisplayAs = FractionStyleEnumeration.ImproperFraction Then
					result.ToImproperFraction()
					result.AllowCardinalNumberZero = False
				End If
			End If

			Select Case myFractionProperties.Sign
				Case NumberSignEnumeration.Negative
					result.ToNegative()
				Case NumberSignEnumeration.Mixed
					' Next(2) returns 0 or 1, so about half of the fractions under Mixed become
					' negative.
					Dim sign As Integer = m_myRandom.Next(2)
					Select Case sign
						Case 0
							'negative
							result.ToNegative()
						Case 1
							'positive
					End Select
			End Select

			Return result
		End Function

		''' <summary>
		''' Follows the same steps as GetFraction, but the denominator comes from the argument, so
		''' every fraction drawn with the same value starts with the same denominator. Denominator 0
		''' gives numerator 0.
		''' </summary>
		Public Function GetFractionCommonDenominator(myFractionProperties As MultipleOpsFraction, denominator As Integer) As Fraction
			Dim myDenom As Integer
			Dim myNum As Integer
			Dim myCardinal As Integer
			Dim myCardinalNumber As Boolean
			Dim rangeLow As Integer
			Dim rangeHigh As Integer

			'Get Range Values
			rangeLow = myFractionProperties.CardinalNumbers.RangeLow
			rangeHigh = myFractionProperties.CardinalNumbers.RangeHigh
			rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)

			'Get the cardinal number
			If myFractionProperties.CardinalNumbers.UseCardinalNumbers = True Then
				myCardinal = m_myRandom.Next(rangeLow, rangeHigh + 1)
				myCardinalNumber = True
			Else
				myCardinal = 0
				myCardinalNumber = False
			End If

			'Get the denominator
			myDenom = denominator

			'Get the numerator
			If myDenom <> 0 Then
				myNum = m_myRandom.Next(1, myDenom)
			Else
				myNum = 0
			End If

			'Return the fraction
			Dim result As Fraction
			result = New Fraction(myNum, myDenom, myCardinal)
			result.AllowCardinalNumberZero = myCardinalNumber
			If myFractionProperties.LowestTerms Then
				result.NormalizeNumerator()
			End If

			If myFractionProperties.CardinalNumbers.UseCardinalNumbers Then
				If myFractionProperties.CardinalNumbers.DisplayAs = FractionStyleEnumeration.ImproperFraction Then
					result.ToImproperFraction()
					result.AllowCardinalNumberZero = False
				End If
			End If

			Select Case myFractionProperties.Sign
				Case NumberSignEnumeration.Negative
					result.ToNegative()
				Case NumberSignEnumeration.Mixed
					Dim sign As Integer = m_myRandom.Next(2)
					Select Case sign
						Case 0
							'negative
							result.ToNegative()
						Case 1
							'positive
					End Select
			End Select

			Return result
		End Function

		''' <summary>
		''' Concatenates component values and inserts "*" where a number, a fraction or "(" directly
		''' follows a number, a fraction or ")". For example, n(3), "(", 0.5, "+", 0.25, ")", 0.5
		''' becomes "3*(0.5+0.25)*0.5".
		''' </summary>
		Public Function GetParseValue(parseComponents As TCollection(Of ParseComponent)) As String
			Dim value As String = String.Empty
			Dim hasDigit As Boolean
			Dim hasCloseParenthesis As Boolean

			For index As Integer = 0 To parseComponents.Count - 1
				Dim component As ParseComponent = parseComponents(index)
				Select Case component.ParseType
					Case MultipleOpsComponentTypeEnumeration.RightParenthesis
						hasCloseParenthesis = True
						value &= component.Value
					Case MultipleOpsComponentTypeEnumeration.LeftParenthesis
						' An operand or ")" before "(" means implied multiplication. The flags are
						' then cleared so that "(" is not itself treated as an operand.
						If hasCloseParenthesis OrElse hasDigit Then
							value &= "*"
							value &= component.Value
						Else
							value &= component.Value
						End If
						hasDigit = False
						hasCloseParenthesis = False
					Case MultipleOpsComponentTypeEnumeration.NumberInteger
						If hasDigit OrElse hasCloseParenthesis Then
							value &= "*"
							value &= component.Value
							hasDigit = True
						Else
							value &= component.Value
							hasDigit = True
						End If
						hasCloseParenthesis = False
					Case MultipleOpsComponentTypeEnumeration.Fraction
						If hasDigit OrElse hasCloseParenthesis Then
							value &= "*"
							value &= component.Value
							hasDigit = True
						Else
							value &= component.Value
							hasDigit = True
						End If
						hasCloseParenthesis = False
					' Operators clear both flags, so "0.5+(" and "3-0.5" get no inserted "*".
					Case Else
						value &= component.Value
						hasDigit = False
						hasCloseParenthesis = False
				End Select
			Next
			Return value
		End Function

	End Module

	''' <summary>
	''' Represents one token of an expression. Its Value is the text that GetParseValue joins, and
	''' fraction tokens also carry their Fraction object.
	''' </summary>
	Public Class ParseComponent
		Implements ICloneable

		'Fields
		Private _parseType As MultipleOpsComponentTypeEnumeration
		Private _symbol As Boolean
		Private _value As String = String.Empty
		Private _myFraction As Fraction
		Private _myFractionValue As String = String.Empty
		Private _displayValue As String = String.Empty
		Private _group As Integer
		Private _level As Integer
		Private _isOperator As Boolean
		Private _isHiddenOperator As Boolean

		'Properties
		Public Property ParseType() As MultipleOpsComponentTypeEnumeration
			Get
				Return _parseType
			End Get
			Set(ByVal value As MultipleOpsComponentTypeEnumeration)
				_parseType = value
			End Set
		End Property

		Public Property Symbol() As Boolean
			Get
				Return _symbol
			End Get
			Set(ByVal value As Boolean)
				_symbol = value
			End Set
		End Property

		Public Property Value() As String
			Get
				Return _value
			End Get
			Set(ByVal value As String)
				_value = value
			End Set
		End Property

		Public Property MyFraction() As Fraction
			Get
				Return _myFraction
			End Get
			Set(ByVal value As Fraction)
				_myFraction = value
			End Set
		End Property

		Public Property MyFractionValue() As String
			Get
				Return _myFractionValue
			End Get
			Set(ByVal value As String)
				_myFractionValue = value
			End Set
		End Property

		Public Property DisplayValue() As String
			Get
				Return _displayValue
			End Get
			Set(ByVal value As String)
				_displayValue = value
			End Set
		End Property

		Public Property Group() As Integer
			Get
				Return _group

			End Get
			Set(ByVal value As Integer)
				_group = value
			End Set
		End Property

		Public Property Level() As Integer
			Get
				Return _level
			End Get
			Set(ByVal value As Integer)
				_level = value
			End Set
		End Property

		Public Property IsOperator() As Boolean
			Get
				Return _isOperator
			End Get
			Set(ByVal value As Boolean)
				_isOperator = value
			End Set
		End Property

		Public Property IsHiddenOperator() As Boolean
			Get
				Return _isHiddenOperator
			End Get
			Set(ByVal value As Boolean)
				_isHiddenOperator = value
			End Set
		End Property

		'Constructor
		Public Sub New()

		End Sub

		Public Sub New(type As MultipleOpsComponentTypeEnumeration,
		value As String)
			Me.ParseType = type
			Me.Value = value
		End Sub

		''' <summary>
		''' Used for fraction tokens: the Fraction is kept alongside its decimal text.
		''' </summary>
		Public Sub New(type As MultipleOpsComponentTypeEnumeration,
		myFraction As Fraction, value As String)
			Me.ParseType = type
			Me.MyFraction = myFraction
			Me.Value = value
		End Sub

		'Methods
		Public Function Clone() As Object Implements ICloneable.Clone
			' MemberwiseClone is shallow, so the clone shares the same Fraction object as the
			' original, and changes to it through either instance are seen by both.
			Dim myClone As ParseComponent
			myClone = CType(MemberwiseClone(), ParseComponent)
			Return myClone
		End Function
	End Class

	''' <summary>
	''' Holds one pattern string and whether it is active. Clone makes a shallow member-wise copy.
	''' </summary>
	Public Class PatternItem
		Implements ICloneable

		Public Sub New()

		End Sub

		Public Property Value() As String
		Public Property Active() As Boolean

		Public Function Clone() As Object Implements ICloneable.Clone
			Dim myClone As PatternItem
			myClone = CType(MemberwiseClone(), PatternItem)
			Return myClone
		End Function
	End Class

End Namespace
