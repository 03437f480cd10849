Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Measurement
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties

Namespace MetricConversion
''' <summary>Converts lengths, masses and volumes between metric and US customary or imperial units.</summary>
Public Class MetricConversion
	Inherits ConversionOperations

	''' <summary>
	''' The unit pairs that exercises draw from. The constructor fills four defaults, ReadSettings
	''' may replace them, and Clone copies them item by item.
	''' </summary>
	Private _conversions As New TCollection(Of ConversionItem)
	Public ReadOnly Property Conversions As TCollection(Of ConversionItem)
		Get
			Return _conversions
		End Get
	End Property

	Private _selectConversions As String = String.Empty
	<TypeConverter(GetType(TypeConverters.ConverterGeneric))>
	Public Property SelectConversions As String
		Get
			Return _selectConversions
		End Get
		Set(value As String)
			' Any value the grid writes is discarded, so the "Units of Measure" row always holds
			' empty text.
			_selectConversions = String.Empty
		End Set
	End Property

	Private _conversionDirection As ConversionDirectionEnumeration = ConversionDirectionEnumeration.MetricToUs
	<Browsable(True)>
	<PropertyValueDisplayedAs("Metric to US", "US to Metric")>
	Public Property ConversionDirection As ConversionDirectionEnumeration
		Get
			Return _conversionDirection
		End Get
		Set(value As ConversionDirectionEnumeration)
			_conversionDirection = value
		End Set
	End Property

	Private _conversionType As ConversionTypeEnumeration = ConversionTypeEnumeration.USCustomary
	<Browsable(True)>
	<PropertyValueDisplayedAs("US Customary", "Imperial")>
	Public Property ConversionType As ConversionTypeEnumeration
		Get
			Return _conversionType
		End Get
		Set(value As ConversionTypeEnumeration)
			_conversionType = value
		End Set
	End Property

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

	Private _maxDecimalPlaces As Integer = 2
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

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		Dim pe As PropertyEnumerator

		' An edit-button row under the ButtonEditElement1 id, with no value of its own.
		pe = propGrid.AppendProperty(pec, PropertyIdEnumeration.ButtonEditElement1, "Units of Measure", Me, "SelectConversions", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
		pe.Property.ImageIndex = 0
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Selects the metric and US units to convert."

		pe = propGrid.AppendProperty(pec, 3, "Conversion Direction", Me, "ConversionDirection", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets the direction of the conversion."

		pe = propGrid.AppendProperty(pec, 3, "Volume Units", Me, "ConversionType", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets whether volumes use US customary or imperial units."

		Dim range As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Decimal Places", Me, "MaxDecimalPlaces", "")
		pe.Property.Comment = "Sets the largest number of decimal places in the answers. Valid values: 0 to 6"
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "MetricConversion.MetricConversion"
		Name = "Metric Conversion"
		Instructions.Text = "Convert the given measures to new units."
		Title.Text = Name
		HasAnswerBank = True
		' Default pairs: cm/in, m/ft, km/mi and kg/lb.
		For Each pair As String() In {New String() {"cm", "in"}, New String() {"m", "ft"}, New String() {"km", "mi"}, New String() {"kg", "lb"}}
			Conversions.Add(New ConversionItem With {.UnitMetric = pair(0), .UnitUS = pair(1)})
		Next
	End Sub

	Protected Overrides Function CreateValueSet() As Object
		' With no pairs selected, no value set can be made.
		If Conversions.Count = 0 Then Return Nothing
		' The index runs from 0 to Count − 1, so each pair is equally likely.
		Dim item As ConversionItem = Conversions(Utilities.GetRandomInteger(0, Conversions.Count))
		Dim valueSet As New MetricConversionValueSet
		valueSet.UnitMetric = item.UnitMetric
		valueSet.UnitUS = item.UnitUS
		' A whole-number value taken from the Range Low to Range High settings.
		valueSet.ValueConvert = Utilities.GetRandomInteger(Utilities.CheckMinValue(RangeLow, RangeHigh), RangeHigh + 1)
		CompleteValueSet(valueSet)
		Return valueSet
	End Function

	Protected Overrides Function ReadValueSet(ByVal iterator As XPathNodeIterator) As Object
		Dim valueSet As New MetricConversionValueSet
		valueSet.ReadXml(iterator)
		CompleteValueSet(valueSet)
		Return valueSet
	End Function

	''' <summary>The value set saves only its units and value; the settings give the rest.</summary>
	Private Sub CompleteValueSet(ByVal valueSet As Object)
		Dim vs As MetricConversionValueSet = DirectCast(valueSet, MetricConversionValueSet)
		' Direction, volume units and decimal places always come from the current settings, so
		' changing them re-converts saved values when the sheet is read back.
		vs.ConversionDirection = ConversionDirection
		vs.ConversionType = ConversionType
		vs.MaxDecimalPlaces = MaxDecimalPlaces
		vs.CalculateSolution()
	End Sub

	Protected Overrides Sub WriteSettings(ByVal writer As XmlWriter)
		' Written under the same element name and namespace that ReadSettings searches for.
		writer.WriteStartElement("Conversions", "http://www.zallalor.com")
		For Each item As ConversionItem In Conversions
			item.WriteXml(writer)
		Next
		writer.WriteEndElement()
	End Sub

	Protected Overrides Sub ReadSettings(ByVal iterator As XPathNodeIterator)
		' Searches from the current node, including itself. Only the first match is used.
		Dim node As XPathNodeIterator = iterator.Current.SelectDescendants("Conversions", "http://www.zallalor.com", True)
		' If there is no Conversions element, the pairs already in place are kept.
		If Not node.MoveNext() Then Return
		Dim items As XPathNodeIterator = node.Current.SelectChildren(XPathNodeType.Element)
		' The list is cleared only after the element is found. An empty element leaves no pairs,
		' and CreateValueSet then returns Nothing.
		Conversions.Clear()
		While items.MoveNext()
			Dim item As New ConversionItem
			' Passes an iterator over just this child element.
			item.ReadXml(items.Current.Select("."))
			Conversions.Add(item)
		End While
	End Sub

	Public Overrides Function EditElement1() As Boolean
		Using selector As New MetricConversionSelector(Conversions)
		' Only OK regenerates the set and returns True. Any other result returns False without
		' regenerating.
		If selector.ShowDialog() = Windows.Forms.DialogResult.OK Then
			ExerciseSetGenerate()
			Return True
		End If
		Return False
		End Using
	End Function

	Public Overrides Function Clone() As Object
		Dim t As MetricConversion = DirectCast(MyBase.Clone(), MetricConversion)
		' The base clone would share the list, so the copy gets a new list of new items holding
		' the same unit names.
		t._conversions = New TCollection(Of ConversionItem)
		For Each item As ConversionItem In Conversions
			t._conversions.Add(New ConversionItem With {.UnitMetric = item.UnitMetric, .UnitUS = item.UnitUS})
		Next
		Return t
	End Function

End Class
End Namespace
