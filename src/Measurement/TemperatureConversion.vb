Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Measurement
''' <summary>Converts temperatures between Fahrenheit and Celsius.</summary>
Public Class TemperatureConversion
	Inherits ConversionOperations

	Private _task As TemperatureConversionTaskEnumeration = TemperatureConversionTaskEnumeration.FahrenheitToCelsius
	<Browsable(True)>
	<PropertyValueDisplayedAs("Fahrenheit to Celsius", "Celsius to Fahrenheit", "Mixed")>
	Public Property Task As TemperatureConversionTaskEnumeration
		Get
			Return _task
		End Get
		Set(value As TemperatureConversionTaskEnumeration)
			_task = value
		End Set
	End Property

	''' <summary>
	''' The defaults −40 to 212 match the validator range of −459 to 9999.
	''' </summary>
	Private _rangeHigh As Integer = 212
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), -459, 9999)>
	Public Property RangeHigh As Integer
		Get
			Return _rangeHigh
		End Get
		Set(value As Integer)
			_rangeHigh = value
		End Set
	End Property

	Private _rangeLow As Integer = -40
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), -459, 9999)>
	Public Property RangeLow As Integer
		Get
			Return _rangeLow
		End Get
		Set(value As Integer)
			_rangeLow = value
		End Set
	End Property

	''' <summary>
	''' Copied into each value set before its answer is calculated.
	''' </summary>
	Private _maxDecimalPlaces As Integer = 1
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 6)>
	Public Property MaxDecimalPlaces As Integer
		Get
			Return _maxDecimalPlaces
		End Get
		Set(value As Integer)
			_maxDecimalPlaces = value
		End Set
	End Property

	''' <summary>
	''' Every setting here is tagged ExerciseSetGenerate, like the other activities' settings.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		Dim pe As PropertyEnumerator

		pe = propGrid.AppendProperty(pec, 3, "Conversion", Me, "Task", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets the direction of the conversion."

		' The limits are formatted with the user's culture, for example "-459 to 9,999" with comma
		' grouping.
		Dim range As String = (-459).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the temperature range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the temperature range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Decimal Places", Me, "MaxDecimalPlaces", "")
		pe.Property.Comment = "Sets the largest number of decimal places in the answers. Valid values: 0 to 6"
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "Measurement.TemperatureConversion"
		Name = "Temperature Conversion"
		Instructions.Text = "Convert the given temperatures."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>Mixed picks Fahrenheit to Celsius or the reverse at random for each exercise.</summary>
	Protected Overrides Function CreateValueSet() As Object
		Dim valueSet As New TemperatureConversionValueSet
		If Task = TemperatureConversionTaskEnumeration.Mixed Then
			' Mixed is resolved separately for each exercise, so one sheet can hold both
			' directions.
			valueSet.Task = Utilities.GetRandomInteger(0, 2)
		Else
			valueSet.Task = Task
		End If
		' The value set needs the decimal places before CalculateConversion runs.
		valueSet.MaxDecimalPlaces = MaxDecimalPlaces
		' The low end goes through CheckMinValue with both bounds. The high end is passed one
		' above RangeHigh.
		valueSet.ConversionValue = Utilities.GetRandomInteger(Utilities.CheckMinValue(RangeLow, RangeHigh), RangeHigh + 1)
		valueSet.CalculateConversion()
		Return valueSet
	End Function

	Protected Overrides Function ReadValueSet(ByVal iterator As Xml.XPath.XPathNodeIterator) As Object
		Dim valueSet As New TemperatureConversionValueSet
		valueSet.ReadXml(iterator)
		' The current setting is applied after ReadXml and the answer is recalculated, so changing
		' Decimal Places changes the answers of a reloaded sheet.
		valueSet.MaxDecimalPlaces = MaxDecimalPlaces
		valueSet.CalculateConversion()
		Return valueSet
	End Function

End Class
End Namespace
