Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Three counting numbers in a row; the number before, after or between is asked for.
''' </summary>
Public Class BeforeAfterBetween
	Inherits GeneralOperations

	''' <summary>
	''' One value set per exercise. GenerateNewData and ReadElement fill it, and CreateExercises,
	''' Shuffle and WriteElement read it.
	''' </summary>
	Private _valueSets As New TCollection(Of BeforeAfterBetweenValueSet)

	''' <summary>
	''' Both bounds are validated to 1 through 9999 in the grid.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999), Browsable(True)>
	Public Property RangeHigh As Integer = 100

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999), Browsable(True)>
	Public Property RangeLow As Integer = 1

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property Before As Boolean = True

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property After As Boolean = True

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property BeforeAfter As Boolean = True

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property Between As Boolean = True

	Public Sub New()
		ElementName = "BeforeAfterBetween"
		Name = "Before After Between"
		Instructions.Text = "Write the missing numbers."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 9999)
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Before", "Before", "Sets whether the number before is asked for.")
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "After", "After", "Sets whether the number after is asked for.")
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Before and After", "BeforeAfter", "Sets whether the numbers before and after are asked for.")
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Between", "Between", "Sets whether the number between is asked for.")
		GetFinalProperties(propGrid)
	End Sub

	Public Overrides Sub GenerateNewData()
		' Draws use the low bound that CheckMinValue returns for the pair, not RangeLow directly.
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		_valueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			For attempt As Integer = 0 To 1000
				Dim vs As New BeforeAfterBetweenValueSet
				' The three values are consecutive, so a draw of 41 gives 41, 42 and 43, and
				' Value3 is always Value1 + 2.
				vs.Value1 = Utilities.GetRandomInteger(low, RangeHigh + 1)
				vs.Value2 = vs.Value1 + 1
				vs.Value3 = vs.Value1 + 2
				' The question kind is chosen from the checked kinds before the duplicate check,
				' because one set repeats another only when both its first value and its kind
				' match.
				vs.SetActivityType(ActivityTypes())
				' After 1001 attempts, the last set is kept even though it repeats, and it is
				' counted so that ShowDuplicates is turned on.
				If Not IsDuplicate(vs) OrElse attempt = 1000 Then
					If attempt = 1000 Then DuplicateCount += 1
					_valueSets.Add(vs)
					Exit For
				End If
			Next
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary> The chosen kinds of question, or all four when none is chosen. </summary>
	Private Function ActivityTypes() As ArrayList
		' With only Before and Between checked, the list is before and between. With none checked,
		' all four kinds are used, so the list is never empty.
		Dim types As New ArrayList
		If Before Then types.Add("before")
		If After Then types.Add("after")
		If BeforeAfter Then types.Add("beforeAfter")
		If Between Then types.Add("between")
		If types.Count = 0 Then types.AddRange({"before", "after", "beforeAfter", "between"})
		Return types
	End Function

	''' <summary>
	''' The same first value with a different kind, such as 41 asked for before and 41 asked for
	''' between, is not a duplicate.
	''' </summary>
	Private Function IsDuplicate(ByVal vs As BeforeAfterBetweenValueSet) As Boolean
		For Each other As BeforeAfterBetweenValueSet In _valueSets
			If other.Value1 = vs.Value1 AndAlso other.ActivityType = vs.ActivityType Then Return True
		Next
		Return False
	End Function

	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New BeforeAfterBetweenExercise(_valueSets(i))
			' ExerciseIndex follows the position in _valueSets.
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	Public Overrides Sub Shuffle()
		' Exercises and their layout are rebuilt after the reorder, so each index follows the new
		' order.
		NumerationProperties.Shuffle(_valueSets)
		CreateExercises()
		CreateStructure()
	End Sub

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		' The element holds the General properties, then the base element's content, then a
		' ValueSets element with one child per set. ReadElement reads them back in the same order.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As BeforeAfterBetweenValueSet In _valueSets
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

	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		' Each value set node found under the element becomes a new set appended to _valueSets.
		For Each valueIterator As XPathNodeIterator In NumerationProperties.ValueSetNodes(iterator)
			Dim vs As New BeforeAfterBetweenValueSet
			vs.ReadXml(valueIterator)
			_valueSets.Add(vs)
		Next
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

	Public Overrides Function Clone() As Object
		Dim t As BeforeAfterBetween = DirectCast(MemberwiseClone(), BeforeAfterBetween)
		' The collection is cloned so the copy holds its own list of value sets instead of sharing
		' this one's.
		t._valueSets = DirectCast(_valueSets.Clone, TCollection(Of BeforeAfterBetweenValueSet))
		Return Clone(t)
	End Function

End Class
