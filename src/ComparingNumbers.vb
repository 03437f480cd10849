Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Writes &gt;, &lt; or = between two numbers.
''' </summary>
Public Class ComparingNumbers
	Inherits NumberQuestionActivity

	''' <summary>
	''' The 1 to 999999 validator matches the cap passed to AppendRange in GetProperties.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999), Browsable(True)>
	Public Property RangeHigh As Integer = 1000

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999), Browsable(True)>
	Public Property RangeLow As Integer = 1

	Public Sub New()
		ElementName = "ComparingNumbers"
		Name = "Comparing Numbers"
		Instructions.Text = "Write >, < or = to compare the numbers."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' Tells the NumberQuestionActivity base that these exercises are comparisons.
	''' </summary>
	Protected Overrides ReadOnly Property Kind As NumberQuestionKind
		Get
			Return NumberQuestionKind.Compare
		End Get
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 999999)
		GetFinalProperties(propGrid)
	End Sub

	''' <summary> One pair in eight is equal; the others are apart. </summary>
	Public Overrides Sub GenerateNewData()
		' high is the larger of the two settings, so a reversed range still has a usable top.
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		GenerateValueSets(Sub(vs)
							  vs.Value1 = Utilities.GetRandomInteger(low, high + 1)
							  ' A draw of 0 from GetRandomInteger(0, 8) copies Value1, forcing
							  ' "=". Otherwise Value2 is drawn on its own and can still match by
							  ' chance. When low and high are equal, every pair is equal.
							  vs.Value2 = If(Utilities.GetRandomInteger(0, 8) = 0, vs.Value1, Utilities.GetRandomInteger(low, high + 1))
						  End Sub)
	End Sub

End Class
