Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Tells whether a number is prime or composite.
''' </summary>
Public Class PrimeNumbers
	Inherits NumberQuestionActivity

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999), Browsable(True)>
	Public Property RangeHigh As Integer = 100

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999), Browsable(True)>
	Public Property RangeLow As Integer = 2

	Public Sub New()
		ElementName = "PrimeNumbers"
		Name = "Prime Numbers"
		Instructions.Text = "Write prime or composite for each number."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	Protected Overrides ReadOnly Property Kind As NumberQuestionKind
		Get
			Return NumberQuestionKind.Prime
		End Get
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 9999)
		GetFinalProperties(propGrid)
	End Sub

	''' <summary> About half the numbers are primes, when the range holds any. </summary>
	Public Overrides Sub GenerateNewData()
		' The larger bound is always the top of the range.
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		GenerateValueSets(Sub(vs)
							  ' A coin flip decides whether this number should be prime.
							  Dim wantPrime As Boolean = Utilities.GetRandomInteger(0, 2) = 0
							  ' Up to 51 draws; if none matches, the last draw is kept, so a range
							  ' with no primes, such as 24 to 28, yields composites even when a
							  ' prime was wanted.
							  For tries As Integer = 0 To 50
								  vs.Value1 = Utilities.GetRandomInteger(low, high + 1)
								  ' 1 is checked first and counted as not prime, so it can only be
								  ' kept when a composite is wanted.
								  If (vs.Value1 > 1 AndAlso Utilities.IsNumberPrime(vs.Value1)) = wantPrime Then Exit For
							  Next
						  End Sub)
	End Sub

End Class
