Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' The first five members are positions into CategoryUnits' keys in CreateValueSet, so their order
''' must match the dictionary's. Mixed, the sixth, has no key of its own.
''' </summary>
Public Enum USMeasureCategoryEnumeration
	Weight
	LiquidVolume
	DryVolume
	Linear
	Cooking
	Mixed
End Enum

''' <summary>A US unit with its value; Category picks the conversion table.</summary>
Public Class MeasuresUnit
	''' <summary>
	''' Category holds a key of USMeasure's unit table with its space, such as "Liquid Volume", not
	''' the enumeration member's name. Abbreviation holds one of that key's units.
	''' </summary>
	Public Property Category As String = String.Empty
	Public Property Abbreviation As String = String.Empty
	Public Property Value As Decimal

	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("unit")
		writer.WriteAttributeString("category", Category)
		writer.WriteAttributeString("abbreviation", Abbreviation)
		' The invariant culture keeps the decimal point a period, so a value such as 2.5 written
		' on a comma-decimal system still parses in ReadXml.
		writer.WriteAttributeString("value", Value.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Reads the element the iterator currently points at, so the caller must already have moved it
	''' onto a unit element. Missing attributes come back as empty strings.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
		Category = iterator.Current.GetAttribute("category", String.Empty)
		Abbreviation = iterator.Current.GetAttribute("abbreviation", String.Empty)
		' An absent or non-numeric value attribute makes Decimal.Parse throw, so a damaged unit
		' fails here rather than loading a zero.
		Value = Decimal.Parse(iterator.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture)
	End Sub
End Class

''' <summary>Converts US weights and measures within one category, e.g. 50 oz = 3 lb 2 oz.</summary>
Public Class USMeasure
	Inherits ConversionOperations

	''' <summary>The units of each category, smallest first, as the value set's tables name them.</summary>
	Private Shared ReadOnly CategoryUnits As New Dictionary(Of String, String()) From {
		{"Weight", {"oz", "lb", "t"}},
		{"Liquid Volume", {"fl oz", "c", "pt", "qt", "gal"}},
		{"Dry Volume", {"pt", "qt", "pk", "bu"}},
		{"Linear", {"in", "ft", "yd", "rd", "mi"}},
		{"Cooking", {"drop", "pinch", "ds", "tsp", "tbsp", "fl oz", "gi", "c", "pt", "qt", "gal"}}}

	Private _category As USMeasureCategoryEnumeration = USMeasureCategoryEnumeration.Weight
	<Browsable(True)>
	<PropertyValueDisplayedAs("Weight", "Liquid Volume", "Dry Volume", "Linear", "Cooking", "Mixed")>
	Public Property Category As USMeasureCategoryEnumeration
		Get
			Return _category
		End Get
		Set(value As USMeasureCategoryEnumeration)
			_category = value
		End Set
	End Property

	''' <summary>
	''' The setters store any integer. The 1 to 9999 limit comes only from the validator attribute
	''' that the property grid applies.
	''' </summary>
	Private _rangeHigh As Integer = 99
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
	Public Property RangeHigh As Integer
		Get
			Return _rangeHigh
		End Get
		Set(value As Integer)
			_rangeHigh = value
		End Set
	End Property

	Private _rangeLow As Integer = 1
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
	Public Property RangeLow As Integer
		Get
			Return _rangeLow
		End Get
		Set(value As Integer)
			_rangeLow = value
		End Set
	End Property

	Private _remainders As USMeasureRemaindersEnumeration = USMeasureRemaindersEnumeration.Remainders
	<Browsable(True)>
	<PropertyValueDisplayedAs("Decimals", "No Remainders", "Remainders")>
	Public Property Remainders As USMeasureRemaindersEnumeration
		Get
			Return _remainders
		End Get
		Set(value As USMeasureRemaindersEnumeration)
			_remainders = value
		End Set
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		Dim pe As PropertyEnumerator

		pe = propGrid.AppendProperty(pec, 3, "Units of Measure", Me, "Category", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		' Gives one row per displayed choice, so Category's six radio buttons make its property
		' six rows tall.
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Selects the kind of US units to convert."

		' Built from the same bounds as the validator attributes on RangeHigh and RangeLow, so
		' change them together. In en-US it reads "1 to 9,999".
		Dim range As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", CultureInfo.CurrentCulture)
		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 3, "Remainders", Me, "Remainders", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets how a part of the larger unit is shown in the answer."

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "USMeasure"
		Name = "US Weights and Measures"
		Instructions.Text = "Convert the given measures to new units."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' Two different units of one category; the units and value are redrawn until the answer has
	''' a whole part, and with NoRemainders until nothing is left over.
	''' </summary>
	Protected Overrides Function CreateValueSet() As Object
		' E.g. Category LiquidVolume is 1, so ElementAt(1) gives "Liquid Volume". Mixed instead
		' draws a random key index.
		Dim categoryName As String = CategoryUnits.Keys.ElementAt(If(Category = USMeasureCategoryEnumeration.Mixed, Utilities.GetRandomInteger(0, CategoryUnits.Count), CInt(Category)))
		Dim units() As String = CategoryUnits(categoryName)
		Dim valueSet As New USMeasureValueSet
		' Set before any CalculateSolution call, so the loop below tests answers formatted under
		' the current option.
		valueSet.RemainderOptions = Remainders
		valueSet.OriginalUnit.Category = categoryName
		valueSet.ConvertedUnit.Category = categoryName
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		' Allows up to 101 draws. When none passes the test, the last draw is returned as it
		' stands.
		For attempt As Integer = 0 To 100
			Dim first As Integer = Utilities.GetRandomInteger(0, units.Length)
			' Wrapping first plus the offset with Mod keeps the index inside the table. E.g.
			' Weight with first 2 and offset 2 gives (2 + 2) Mod 3 = 1, converting t to lb.
			Dim second As Integer = (first + Utilities.GetRandomInteger(1, units.Length)) Mod units.Length
			valueSet.OriginalUnit.Abbreviation = units(first)
			valueSet.ConvertedUnit.Abbreviation = units(second)
			valueSet.OriginalUnit.Value = Utilities.GetRandomInteger(low, RangeHigh + 1)
			valueSet.CalculateSolution()
			' With Decimals or Remainders, any non-zero converted value is kept. With
			' NoRemainders, a draw is kept only when the formatted answer ends in a space and the
			' target abbreviation.
			If (Remainders <> USMeasureRemaindersEnumeration.NoRemainders AndAlso valueSet.ConvertedUnit.Value <> 0) OrElse valueSet.FormattedSolution.EndsWith(" " & units(second)) Then Exit For
		Next
		Return valueSet
	End Function

	Protected Overrides Function ReadValueSet(ByVal iterator As XPathNodeIterator) As Object
		Dim valueSet As New USMeasureValueSet
		' The remainder option comes from the current setting, not the file. The solution is
		' recomputed after reading, so a reloaded set follows the option as it is now.
		valueSet.RemainderOptions = Remainders
		valueSet.ReadXml(iterator.Current.SelectChildren(XPathNodeType.Element))
		valueSet.CalculateSolution()
		Return valueSet
	End Function

End Class
