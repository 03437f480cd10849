Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' The numeration activities whose exercises are NumberQuestionExercise: each makes its value sets
''' in GenerateNewData; the exercises, shuffle, XML and clone are shared here.
''' </summary>
Public MustInherit Class NumberQuestionActivity
	Inherits GeneralOperations

	''' <summary>
	''' One value set per exercise; CreateExercises pairs set i with exercise i.
	''' </summary>
	Protected _valueSets As New TCollection(Of NumberQuestionValueSet)

	Public ReadOnly Property ValueSets As TCollection(Of NumberQuestionValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' Each subclass names its kind, and every value set created here, whether generated or read,
	''' is stamped with it.
	''' </summary>
	Protected MustOverride ReadOnly Property Kind As NumberQuestionKind

	''' <summary> Adds the value set unless it repeats one, retrying up to 1000 times through makeValues. </summary>
	Protected Sub GenerateValueSets(ByVal makeValues As Action(Of NumberQuestionValueSet))
		' makeValues fills a fresh set on each attempt. Attempts 0 to 1000 give 1001 tries, and
		' the last set is kept even when it repeats, so each exercise gets exactly one set.
		_valueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			For attempt As Integer = 0 To 1000
				Dim vs As New NumberQuestionValueSet With {.Kind = Kind}
				makeValues(vs)
				If Not IsDuplicate(vs) OrElse attempt = 1000 Then
					If attempt = 1000 Then DuplicateCount += 1
					_valueSets.Add(vs)
					Exit For
				End If
			Next
		Next
		' Only ever turned on here, never cleared.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Two sets count as repeats when both Value1 and Value2 match; Count is not compared.
	''' </summary>
	Private Function IsDuplicate(ByVal vs As NumberQuestionValueSet) As Boolean
		For Each other As NumberQuestionValueSet In _valueSets
			If other.Value1 = vs.Value1 AndAlso other.Value2 = vs.Value2 Then Return True
		Next
		Return False
	End Function

	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New NumberQuestionExercise(_valueSets(i))
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' Question and answer texts are rebuilt from the values and count read from the file before
	''' the base setup runs.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		For Each vs As NumberQuestionValueSet In _valueSets
			vs.CalculateSolution()
		Next
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Shuffle()
		' Only the value sets are shuffled; the exercises and structure are then rebuilt from
		' them.
		NumerationProperties.Shuffle(_valueSets)
		CreateExercises()
		CreateStructure()
	End Sub

	''' <summary>
	''' Returns True only for an accepted edit on an exercise item. In that case the answer bank
	''' entry at the exercise's index takes the new answer.
	''' </summary>
	Public Overrides Function EditItem(ByVal selectedItem As Items.Item) As Boolean
		Dim exercise As NumberQuestionExercise = TryCast(selectedItem, NumberQuestionExercise)
		If exercise IsNot Nothing AndAlso exercise.ItemType = Enumerations.ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
			AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
			Return True
		End If
		Return False
	End Function

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		' The nesting is this element, then the general properties, then the base element data,
		' then a ValueSets element with one child per set.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As NumberQuestionValueSet In _valueSets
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

	''' <summary>
	''' Sets are appended to _valueSets without clearing it. Each set gets the activity's Kind,
	''' since the XML holds only the values and the count.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		For Each valueIterator As XPathNodeIterator In NumerationProperties.ValueSetNodes(iterator)
			Dim vs As New NumberQuestionValueSet With {.Kind = Kind}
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
	''' The list is replaced before the base Clone(t) step, so the copy does not share it.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As NumberQuestionActivity = DirectCast(MemberwiseClone(), NumberQuestionActivity)
		t._valueSets = DirectCast(_valueSets.Clone, TCollection(Of NumberQuestionValueSet))
		Return Clone(t)
	End Function

End Class
