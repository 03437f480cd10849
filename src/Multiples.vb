Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Lists the first multiples of a number.
''' </summary>
Public Class Multiples
	Inherits NumberQuestionActivity

	''' <summary>
	''' Both bounds are limited to 1 through 999, the same maximum passed to AppendRange in
	''' GetProperties.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)>
	Public Property RangeHigh As Integer = 12

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)>
	Public Property RangeLow As Integer = 2

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10), Browsable(True)>
	Public Property NumberOfMultiples As Integer = 5

	Public Sub New()
		ElementName = "Multiples"
		Name = "Multiples"
		Instructions.Text = "List the first multiples of each number."
		Title.Text = Name
		HasAnswerBank = True
		HasExercisesPerRowLimited2 = True
	End Sub

	Protected Overrides ReadOnly Property Kind As NumberQuestionKind
		Get
			Return NumberQuestionKind.Multiples
		End Get
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		' The range rows are added by the shared helper with 999 as the maximum, matching the
		' validators on RangeLow and RangeHigh.
		NumerationProperties.AppendRange(propGrid, pec, Me, 999)
		Dim pe As PropertyEnumerator = propGrid.AppendProperty(pec, 3, "Number of Multiples", Me, "NumberOfMultiples", "")
		pe.Property.Comment = "Sets how many multiples of each number are listed. Valid values: 1 to 10"
		pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		GetFinalProperties(propGrid)
	End Sub

	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		' Taking the larger bound as high keeps the draw valid even when the user enters the
		' bounds reversed.
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		' The bounds are computed once and captured by the lambda, which fills each value set
		' GenerateValueSets hands it.
		GenerateValueSets(Sub(vs)
							  ' The upper argument is high + 1; with the defaults 2 and 12, the
							  ' call receives 2 and 13.
							  vs.Value1 = Utilities.GetRandomInteger(low, high + 1)
							  ' Every value set gets the same count, taken from NumberOfMultiples,
							  ' which is limited to 1 through 10.
							  vs.Count = NumberOfMultiples
						  End Sub)
	End Sub

End Class
