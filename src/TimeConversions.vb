Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties

''' <summary>Converts times between seconds, minutes, hours, days, weeks and years.</summary>
Public Class TimeConversions
	Inherits ConversionOperations

	''' <summary>
	''' Unit pairs that value sets are drawn from. The property is read-only but the collection is
	''' not: ReadSettings clears and refills it, and the selector dialog receives it.
	''' </summary>
	Private _conversionPairs As New TCollection(Of TimeConversionUnit)
	Public ReadOnly Property ConversionPairs As TCollection(Of TimeConversionUnit)
		Get
			Return _conversionPairs
		End Get
	End Property

	''' <summary>
	''' The setter discards value and stores the empty string, so this row carries no data; it
	''' exists as the Conversions button row in GetProperties.
	''' </summary>
	Private _selectConversions As String = String.Empty
	<TypeConverter(GetType(TypeConverters.ConverterGeneric))>
	Public Property SelectConversions As String
		Get
			Return _selectConversions
		End Get
		Set(value As String)
			_selectConversions = String.Empty
		End Set
	End Property

	''' <summary>
	''' The grid limits each bound to 1 through 9999 on its own; the defaults give 1 to 99.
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

	''' <summary>
	''' Chooses how CreateValueSet and each value set treat a leftover part of the larger unit.
	''' </summary>
	Private _remainders As TimeConversionRemaindersEnumeration = TimeConversionRemaindersEnumeration.Remainders
	<Browsable(True)>
	<PropertyValueDisplayedAs("Decimals", "No Remainders", "Remainders")>
	Public Property Remainders As TimeConversionRemaindersEnumeration
		Get
			Return _remainders
		End Get
		Set(value As TimeConversionRemaindersEnumeration)
			_remainders = value
		End Set
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		' Rows go between GetInitialProperties and GetFinalProperties, under the category that the
		' first returns.
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		Dim pe As PropertyEnumerator

		pe = propGrid.AppendProperty(pec, PropertyIdEnumeration.ButtonEditElement1, "Conversions", Me, "SelectConversions", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		pe.Property.ImageIndex = 0
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Selects the time units to convert."

		Dim range As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 3, "Remainders", Me, "Remainders", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		' The row is as tall as the number of displayed values, three here, giving one line per
		' radio button.
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets how a part of the larger unit is shown in the answer."

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "TimeConversions"
		Name = "Time Conversions"
		Instructions.Text = "Convert the given times to new units."
		Title.Text = Name
		HasAnswerBank = True
		' Four default pairs; ReadSettings replaces them when saved settings contain a
		' ConversionPairs element.
		For Each pairName As String In {"Minutes to Seconds", "Seconds to Minutes", "Hours to Minutes", "Minutes to Hours"}
			ConversionPairs.Add(New TimeConversionUnit With {.Name = pairName})
		Next
	End Sub

	''' <summary>
	''' With NoRemainders, a pair going to a larger unit takes a whole number of that unit, so
	''' nothing is left over: the reverse pair of 1 gives the factor, e.g. 2 becomes 120 sec.
	''' </summary>
	Protected Overrides Function CreateValueSet() As Object
		' With no pairs there is nothing to pick, so no value set is made.
		If ConversionPairs.Count = 0 Then Return Nothing
		Dim valueSet As New TimeConversionValueSet
		' Count is passed as the upper limit the same way RangeHigh + 1 is below, which treats
		' that limit as exclusive.
		valueSet.UnitPairName = ConversionPairs(Utilities.GetRandomInteger(0, ConversionPairs.Count)).Name
		valueSet.RemainderOptions = Remainders
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		valueSet.OriginalValue = Utilities.GetRandomInteger(low, RangeHigh + 1)
		If Remainders = TimeConversionRemaindersEnumeration.NoRemainders Then
			' The pair name must contain " to ", or units(1) throws. E.g. "Minutes to Hours" gives
			' a reverse pair "Hours to Minutes" of 1; if that yields 60, an original 3 becomes 180
			' minutes, exactly 3 hours. A reverse result of 1 or less leaves the value unchanged.
			Dim units() As String = valueSet.UnitPairName.Split(New String() {" to "}, StringSplitOptions.None)
			Dim reverse As New TimeConversionValueSet With {.UnitPairName = units(1) & " to " & units(0), .OriginalValue = 1, .RemainderOptions = Remainders}
			reverse.CalculateSolution()
			If reverse.ConvertedValue > 1 Then valueSet.OriginalValue *= reverse.ConvertedValue
		End If
		' The solution is computed only after any scaling above, so it matches the final original
		' value.
		valueSet.CalculateSolution()
		Return valueSet
	End Function

	Protected Overrides Function ReadValueSet(ByVal iterator As XPathNodeIterator) As Object
		Dim valueSet As New TimeConversionValueSet
		valueSet.ReadXml(iterator)
		Return valueSet
	End Function

	''' <summary>
	''' The element name and namespace here must match what ReadSettings searches for.
	''' </summary>
	Protected Overrides Sub WriteSettings(ByVal writer As XmlWriter)
		writer.WriteStartElement("ConversionPairs", "http://www.zallalor.com")
		For Each pair As TimeConversionUnit In ConversionPairs
			pair.WriteXml(writer)
		Next
		writer.WriteEndElement()
	End Sub

	Protected Overrides Sub ReadSettings(ByVal iterator As XPathNodeIterator)
		' matchSelf True also accepts the current node itself. With no ConversionPairs element the
		' current pairs are kept; with one, the list is cleared first, so an empty element leaves
		' no pairs and CreateValueSet returns Nothing.
		Dim pairsNode As XPathNodeIterator = iterator.Current.SelectDescendants("ConversionPairs", "http://www.zallalor.com", True)
		If Not pairsNode.MoveNext() Then Return
		Dim pairNodes As XPathNodeIterator = pairsNode.Current.SelectChildren(XPathNodeType.Element)
		ConversionPairs.Clear()
		While pairNodes.MoveNext()
			Dim pair As New TimeConversionUnit
			pair.ReadXml(pairNodes.Current.Select("."))
			ConversionPairs.Add(pair)
		End While
	End Sub

	''' <summary>Opens the selector of unit pairs; OK makes a new set.</summary>
	Public Overrides Function EditElement1() As Boolean
		' The Using block disposes the dialog on both returns; only OK generates a new exercise
		' set and reports True.
		Using selector As New TimeConversionSelector(ConversionPairs)
		If selector.ShowDialog() = Windows.Forms.DialogResult.OK Then
			ExerciseSetGenerate()
			Return True
		End If
		Return False
		End Using
	End Function

	''' <summary>
	''' The copy gets its own clone of the pairs collection, so it does not hold the same collection
	''' object as the original.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As TimeConversions = DirectCast(MyBase.Clone(), TimeConversions)
		t._conversionPairs = DirectCast(ConversionPairs.Clone, TCollection(Of TimeConversionUnit))
		Return t
	End Function

End Class
