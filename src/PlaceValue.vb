Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Names the place value of the underlined digit of a number.
''' </summary>
Public Class PlaceValue
	Inherits GeneralOperations

	''' <summary>
	''' One value set per exercise; filled by GenerateNewData or ReadElement and turned into
	''' exercises by CreateExercises.
	''' </summary>
	Private _valueSets As New TCollection(Of PlaceValueValueSet)

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999999), Browsable(True)>
	Public Property RangeHigh As Integer = 99999

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999999), Browsable(True)>
	Public Property RangeLow As Integer = 1000

	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 5), Browsable(True)>
	Public Property DecimalPlaces As Integer = 0

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property IncludeNumberValue As Boolean = False

	Public Sub New()
		ElementName = "PlaceValue"
		Name = "Place Value"
		Instructions.Text = "Write the place value of the underlined digit."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 999999999)
		Dim pe As PropertyEnumerator = propGrid.AppendProperty(pec, 3, "Decimal Places", Me, "DecimalPlaces", "")
		pe.Property.Comment = "Sets the number of decimal places of the numbers. Valid values: 0 to 5"
		pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Include Number Value", "IncludeNumberValue", "Sets whether the answer names the digit with its place value, e.g. 3 thousands.")
		GetFinalProperties(propGrid)
	End Sub

	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		' The larger bound is always used as the top, so a reversed range still works.
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		' With 2 decimal places the scale is 100, so fractions are drawn in hundredths.
		Dim scale As Decimal = CDec(10 ^ DecimalPlaces)
		_valueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			' Up to 1001 tries per exercise to find a value not already used.
			For attempt As Integer = 0 To 1000
				' A whole number from the range plus a random fraction over the scale: with 2
				' places, 4821 and 37 give 4821.37.
				Dim vs As PlaceValueValueSet = NewValueSet(Utilities.GetRandomInteger(low, high + 1) + Utilities.GetRandomInteger(0, CInt(scale)) / scale)
				vs.DetermineSelectedDigitIndex()
				' On the last try a duplicate is kept anyway and counted, so the set always has
				' NumberOfExercises entries.
				If Not IsDuplicate(vs) OrElse attempt = 1000 Then
					If attempt = 1000 Then DuplicateCount += 1
					_valueSets.Add(vs)
					Exit For
				End If
			Next
		Next
		' Any forced duplicate makes the set report them.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Builds the digits from the value with the current IncludeNumberValue; the underlined digit
	''' is not chosen here, so callers either call DetermineSelectedDigitIndex or set
	''' SelectedDigitIndex.
	''' </summary>
	Private Function NewValueSet(ByVal value As Decimal) As PlaceValueValueSet
		Dim vs As New PlaceValueValueSet
		vs.DecimalValue = value
		vs.PlaceValueNames = PlaceValueUtilities.GetDefaultPlaceValueNames()
		vs.IncludeNumberValue = IncludeNumberValue
		vs.ValueToDigits()
		Return vs
	End Function

	Private Function IsDuplicate(ByVal vs As PlaceValueValueSet) As Boolean
		For Each other As PlaceValueValueSet In _valueSets
			' Values alone are compared, so the same number with a different underlined digit
			' still counts as a duplicate.
			If other.DecimalValue = vs.DecimalValue Then Return True
		Next
		Return False
	End Function

	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New PlaceValueExercise(_valueSets(i))
			' The index matches the position in _valueSets; EditItem uses it to update the right
			' answer bank entry.
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		For Each vs As PlaceValueValueSet In _valueSets
			' Solutions are worked out for every set before the base setup, including sets just
			' read from a file.
			vs.SelectPlaceValue()
		Next
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Shuffle()
		' Exercises are rebuilt after the shuffle so their indexes follow the new order.
		NumerationProperties.Shuffle(_valueSets)
		CreateExercises()
		CreateStructure()
	End Sub

	Public Overrides Function EditItem(ByVal selectedItem As Items.Item) As Boolean
		Dim exercise As PlaceValueExercise = TryCast(selectedItem, PlaceValueExercise)
		' Only real exercises whose edit dialog was accepted update the answer bank.
		If exercise IsNot Nothing AndAlso exercise.ItemType = Enumerations.ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
			AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
			Return True
		End If
		Return False
	End Function

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		' Layout is general properties, base content, then a ValueSets element holding each set;
		' ReadElement reads it back in this order.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As PlaceValueValueSet In _valueSets
			writer = vs.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		Return MyBase.WriteOptions(writer)
	End Function

	''' <summary> The digits are rebuilt from each value; the selected digit is the one saved. </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		' Properties are read first so IncludeNumberValue is set before NewValueSet uses it below.
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		For Each valueIterator As XPathNodeIterator In NumerationProperties.ValueSetNodes(iterator)
			Dim vs As New PlaceValueValueSet
			vs.ReadXml(valueIterator)
			Dim selected As Integer = vs.SelectedDigitIndex
			' The rebuilt set takes its digits and place names from the value and the current
			' options, rather than from what ReadXml filled in.
			vs = NewValueSet(vs.DecimalValue)
			vs.SelectedDigitIndex = selected
			_valueSets.Add(vs)
		Next
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

	Public Overrides Function Clone() As Object
		Dim t As PlaceValue = DirectCast(MemberwiseClone(), PlaceValue)
		' MemberwiseClone would leave the copy sharing this collection, so it gets its own.
		t._valueSets = DirectCast(_valueSets.Clone, TCollection(Of PlaceValueValueSet))
		Return Clone(t)
	End Function

End Class
