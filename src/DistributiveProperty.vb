Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' A multiplier over a sum, "a × (b + c) = a × b + a × c", with one value left out on each side.
''' </summary>
Public Class DistributiveProperty
	Inherits GeneralOperations

	''' <summary>
	''' Value sets from which exercises are built; filled by GenerateNewData or ReadElement,
	''' reordered by Shuffle, and given its own copy in Clone.
	''' </summary>
	Private _valueSets As New TCollection(Of DistributivePropertyValueSet)

	''' <summary>
	''' The grid validator keeps each range end within 1 to 99.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99), Browsable(True)>
	Public Property RangeHigh As Integer = 10

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99), Browsable(True)>
	Public Property RangeLow As Integer = 1

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property MultiplierFirst As Boolean = True

	Public Sub New()
		ElementName = "DistributiveProperty"
		Name = "Distributive Property"
		Instructions.Text = "Fill in the missing numbers."
		Title.Text = Name
		HasAnswerBank = False
		HasExercisesPerRowLimited2 = True
	End Sub

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 99)
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Multiplier First", "MultiplierFirst", "Sets whether the multiplier comes before the parentheses; otherwise after them.")
		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' Builds exactly one value set per exercise: the multiplier and both addends each come from
	''' GetRandomInteger(low, RangeHigh + 1), and MultiplierFirst is copied into every set.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		_valueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			' Up to 1001 attempts are made per exercise; on the last one a duplicate is accepted
			' and counted, so even a narrow range still yields NumberOfExercises sets.
			For attempt As Integer = 0 To 1000
				Dim vs As New DistributivePropertyValueSet
				vs.Multiplier = Utilities.GetRandomInteger(low, RangeHigh + 1)
				vs.FirstAddend = Utilities.GetRandomInteger(low, RangeHigh + 1)
				vs.SecondAddend = Utilities.GetRandomInteger(low, RangeHigh + 1)
				vs.MultiplicationFirst = MultiplierFirst
				' Answer1 is drawn with bounds 0 and 3 and Answer2 with bounds 3 and 7, choosing
				' the blank on the left and the right side respectively.
				vs.Answer1 = Utilities.GetRandomInteger(0, 3)
				' The right side's blank never hides the only other copy of the left side's blank.
				Do
					' Redraws only for the pairs (1, 4) and (2, 6); any other pair is kept on the
					' first draw.
					vs.Answer2 = Utilities.GetRandomInteger(3, 7)
				Loop While (vs.Answer1 = 1 AndAlso vs.Answer2 = 4) OrElse (vs.Answer1 = 2 AndAlso vs.Answer2 = 6)
				If Not IsDuplicate(vs) OrElse attempt = 1000 Then
					If attempt = 1000 Then DuplicateCount += 1
					_valueSets.Add(vs)
					Exit For
				End If
			Next
		Next
		' ShowDuplicates is set here but not cleared.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Compares only the multiplier and the two addends, so the same three numbers with different
	''' blanks or a different multiplier position still count as a duplicate.
	''' </summary>
	Private Function IsDuplicate(ByVal vs As DistributivePropertyValueSet) As Boolean
		For Each other As DistributivePropertyValueSet In _valueSets
			If other.Multiplier = vs.Multiplier AndAlso other.FirstAddend = vs.FirstAddend AndAlso other.SecondAddend = vs.SecondAddend Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Rebuilds Items from scratch, one exercise per value set, with ExerciseIndex matching the
	''' set's position.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New DistributivePropertyExercise(_valueSets(i))
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' Reorders the value sets, then rebuilds the exercises from them, and only then the structure.
	''' </summary>
	Public Overrides Sub Shuffle()
		NumerationProperties.Shuffle(_valueSets)
		CreateExercises()
		CreateStructure()
	End Sub

	''' <summary>
	''' Writes the element in its namespace, then the General properties, the base content and a
	''' ValueSets child holding each set; the two closing calls end ValueSets and then the outer
	''' element.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As DistributivePropertyValueSet In _valueSets
			writer = vs.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Options carry the settings alone, without the value sets.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		Return MyBase.WriteOptions(writer)
	End Function

	''' <summary>
	''' A missing iterator is ignored; otherwise the properties are read, then the base content, and
	''' each stored value set is appended to _valueSets.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		For Each valueIterator As XPathNodeIterator In NumerationProperties.ValueSetNodes(iterator)
			Dim vs As New DistributivePropertyValueSet
			vs.ReadXml(valueIterator)
			_valueSets.Add(vs)
		Next
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>
	''' MemberwiseClone would leave both objects sharing one _valueSets, so the copy gets its own
	''' cloned collection before the base Clone(t) finishes it.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As DistributiveProperty = DirectCast(MemberwiseClone(), DistributiveProperty)
		t._valueSets = DirectCast(_valueSets.Clone, TCollection(Of DistributivePropertyValueSet))
		Return Clone(t)
	End Function

End Class
