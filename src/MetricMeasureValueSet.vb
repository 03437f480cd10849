Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>A metric unit: Level is its power of ten above the smallest unit of its category.</summary>
Public Class MetricMeasuresUnit
	Implements ICloneable
	''' <summary>
	''' Name is shown in the selector tree, and Abbreviation is appended to the number in
	''' FormatValues. Neither is saved by MetricMeasureValueSet.WriteXml for Name; only
	''' Abbreviation, Level and Value are written.
	''' </summary>
	<Browsable(True)> Public Property Name As String = String.Empty
	<Browsable(True)> Public Property Abbreviation As String = String.Empty
	''' <summary>
	''' Only the difference between two units' levels matters to CalculateSolution. It gives the
	''' number of factors of ten between them, so levels within one category must be consistent with
	''' one another.
	''' </summary>
	<Browsable(True)> Public Property Level As Integer
	<Browsable(True)> Public Property Checked As Boolean
	''' <summary>
	''' On OriginalUnit this holds the quantity to convert; on ConvertedUnit it holds the answer
	''' that CalculateSolution writes.
	''' </summary>
	<Browsable(True)> Public Property Value As Decimal

	''' <summary>
	''' A shallow copy is enough here because every property is a value type or an immutable String.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return MemberwiseClone()
	End Function
End Class

Public Class MetricUnitPair
	Public Property OriginalUnit As New MetricMeasuresUnit
	Public Property ConvertedUnit As New MetricMeasuresUnit
End Class

''' <summary>One category (Length, Mass, Capacity) of the unit tree, with its units in order.</summary>
Public Class MetricMeasuresCategory
	Public Property Name As String = String.Empty
	Public Property Checked As Boolean
	Public Property IsExpanded As Boolean
	''' <summary>
	''' Order matters: ReadMeasuresXml applies saved ticks by position. Inserting or reordering
	''' units therefore shifts which saved tick lands on which unit.
	''' </summary>
	Public ReadOnly Property Units As New TCollection(Of MetricMeasuresUnit)

	''' <summary>
	''' Only the category and unit ticks are written, not unit names or levels. The units must
	''' already exist when reading back. Boolean.ToString gives "True" or "False", which CBool
	''' parses back.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("category")
		writer.WriteAttributeString("name", Name)
		writer.WriteAttributeString("checked", Checked.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("isExpanded", IsExpanded.ToString(CultureInfo.InvariantCulture))
		For Each unit As MetricMeasuresUnit In Units
			writer.WriteStartElement("unit")
			writer.WriteAttributeString("checked", unit.Checked.ToString(CultureInfo.InvariantCulture))
			writer.WriteEndElement()
		Next
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>Reads the ticks saved by WriteXml; units are matched by position.</summary>
	Public Sub ReadMeasuresXml(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		' Current is used without calling MoveNext, so the caller must already have positioned the
		' iterator on the category element.
		Dim node As XPathNavigator = iterator.Current
		' GetAttribute returns an empty string when the attribute is missing. CBool of an empty
		' string throws InvalidCastException.
		Checked = CBool(node.GetAttribute("checked", String.Empty))
		IsExpanded = CBool(node.GetAttribute("isExpanded", String.Empty))
		Dim unitNodes As XPathNodeIterator = node.SelectChildren("unit", "http://www.worksheet-publisher.example")
		Dim i As Integer
		' The loop stops at whichever runs out first. Surplus saved unit elements are ignored, and
		' units beyond the saved count keep their current Checked value.
		While unitNodes.MoveNext() AndAlso i < Units.Count
			Units(i).Checked = CBool(unitNodes.Current.GetAttribute("checked", String.Empty))
			i += 1
		End While
	End Sub
End Class

''' <summary>One metric measure to convert: the value in OriginalUnit, the answer in ConvertedUnit.</summary>
Public Class MetricMeasureValueSet
	Implements ICloneable

	Public Property OriginalUnit As New MetricMeasuresUnit
	Public Property ConvertedUnit As New MetricMeasuresUnit
	Public Property FormattedQuestion As String = String.Empty
	Public Property FormattedSolution As String = String.Empty

	''' <summary>Each level is a factor of ten: 5 cm (level 1) to mm (level 0) gives 50 mm.</summary>
	Public Sub CalculateSolution()
		Dim value As Decimal = OriginalUnit.Value
		' The loop runs once per level of difference, and zero times for equal levels, so the
		' value is then unchanged. Example: 2500 at level 0 converted to level 3 is divided three
		' times, giving 2.5. Decimal keeps these tenths exact.
		For i As Integer = 1 To Math.Abs(OriginalUnit.Level - ConvertedUnit.Level)
			If OriginalUnit.Level > ConvertedUnit.Level Then value *= 10D Else value /= 10D
		Next
		ConvertedUnit.Value = value
		' Called here so both strings match the new answer. Any later change to a Value needs
		' another FormatValues call.
		FormatValues()
	End Sub

	Public Sub FormatValues()
		' Uses the current culture for display, while WriteXml saves values in invariant culture.
		FormattedQuestion = Utilities.NumberToCurrentCultureFormat(OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
		FormattedSolution = Utilities.NumberToCurrentCultureFormat(ConvertedUnit.Value) & " " & ConvertedUnit.Abbreviation
	End Sub

	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		' The element names "originalUnit" and "convertedUnit" are the ones ReadXml tests. Unit
		' names and Checked flags are not saved.
		For Each unit As KeyValuePair(Of String, MetricMeasuresUnit) In {New KeyValuePair(Of String, MetricMeasuresUnit)("originalUnit", OriginalUnit), New KeyValuePair(Of String, MetricMeasuresUnit)("convertedUnit", ConvertedUnit)}
			writer.WriteStartElement(unit.Key)
			writer.WriteAttributeString("value", unit.Value.Value.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("abbreviation", unit.Value.Abbreviation)
			writer.WriteAttributeString("level", unit.Value.Level.ToString(CultureInfo.InvariantCulture))
			writer.WriteEndElement()
		Next
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>The iterator runs over the child elements of one valueSet element.</summary>
	Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		While iterator.MoveNext()
			' Any child not named "originalUnit" is read into ConvertedUnit.
			Dim unit As MetricMeasuresUnit = If(iterator.Current.Name = "originalUnit", OriginalUnit, ConvertedUnit)
			' An empty or missing attribute makes Decimal.Parse throw FormatException.
			unit.Value = Decimal.Parse(iterator.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture)
			unit.Abbreviation = iterator.Current.GetAttribute("abbreviation", String.Empty)
			unit.Level = Integer.Parse(iterator.Current.GetAttribute("level", String.Empty), CultureInfo.InvariantCulture)
		End While
	End Sub

	Public Function Clone() As Object Implements ICloneable.Clone
		' MemberwiseClone alone would leave both copies sharing the same unit objects. Each unit
		' is cloned so that converting in the copy leaves the original untouched.
		Dim copy As MetricMeasureValueSet = DirectCast(MemberwiseClone(), MetricMeasureValueSet)
		copy.OriginalUnit = DirectCast(OriginalUnit.Clone(), MetricMeasuresUnit)
		copy.ConvertedUnit = DirectCast(ConvertedUnit.Clone(), MetricMeasuresUnit)
		Return copy
	End Function
End Class

''' <summary>"question = answer"; the answer shows its unit symbol only when ShowAnswerUnits is set.</summary>
Public Class MetricMeasureExercise
	Inherits ConversionExercise

	Public Property MaxWidth As Integer

	Public Sub New(ByVal myValueSet As MetricMeasureValueSet)
		MyBase.New(myValueSet)
	End Sub

	Public Overloads Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal showAnswerUnits As Boolean)
		' The base call builds every label, including the answer with its unit. Without units, the
		' answer text is then replaced by the bare number and re-measured so layout uses the
		' shorter width.
		RefreshStructureFormat(font, color, keyColor)
		If Not showAnswerUnits Then
			Labels("answer").Text = Utilities.NumberToCurrentCultureFormat(DirectCast(ValueSet, MetricMeasureValueSet).ConvertedUnit.Value)
			Labels("answer").CalculateDimensions()
		End If
	End Sub
End Class
