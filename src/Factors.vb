Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Lists all the factors of a number.
''' </summary>
Public Class Factors
	Inherits NumberQuestionActivity

	''' <summary>
	''' Both range ends are limited to 1 through 999 in the grid. GenerateNewData puts them in
	''' order, so a low end above the high end still gives a usable range.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)>
	Public Property RangeHigh As Integer = 100

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)>
	Public Property RangeLow As Integer = 2

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property IncludeOneAndNumber As Boolean = True

	Public Sub New()
		ElementName = "Factors"
		Name = "Factors"
		Instructions.Text = "List all the factors of each number."
		Title.Text = Name
		HasAnswerBank = True
		HasExercisesPerRowLimited2 = True
	End Sub

	Protected Overrides ReadOnly Property Kind As NumberQuestionKind
		Get
			Return NumberQuestionKind.Factors
		End Get
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		' The 999 passed here matches the validators' upper limit on RangeLow and RangeHigh.
		NumerationProperties.AppendRange(propGrid, pec, Me, 999)
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Include 1 and Number", "IncludeOneAndNumber", "Sets whether 1 and the original number are included in the factors.")
		GetFinalProperties(propGrid)
	End Sub

	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		' high is the larger end, whichever property holds it. With the defaults 2 and 100 it is
		' 100, and the draw gets 101 as its upper argument.
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		GenerateValueSets(Sub(vs)
							  vs.Value1 = Utilities.GetRandomInteger(low, high + 1)
							  ' Count carries the IncludeOneAndNumber choice into each value set
							  ' as 1 or 0.
							  vs.Count = If(IncludeOneAndNumber, 1, 0)
						  End Sub)
	End Sub

End Class
