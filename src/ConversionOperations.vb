Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Base of the unit conversion sets (Time Conversions, Temperature Conversion, Metric Conversion):
''' one value set per ConversionExercise, "question = answer".
''' </summary>
Public MustInherit Class ConversionOperations
	Inherits GeneralOperations

	''' <summary>
	''' The value sets are kept in the same order as the exercises CreateExercises builds. Position
	''' i becomes ExerciseIndex i.
	''' </summary>
	Private _valueSets As New TCollection(Of Object)
	Public ReadOnly Property ValueSets As TCollection(Of Object)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>A new value set with its solution calculated, or Nothing when no conversion is selected.</summary>
	Protected MustOverride Function CreateValueSet() As Object
	''' <summary>Reads one saved value set; the iterator is on its valueSet element.</summary>
	Protected MustOverride Function ReadValueSet(ByVal iterator As XPathNodeIterator) As Object
	''' <summary>
	''' Derived sets write and read their own settings here. These hooks run for both the full
	''' element and the options only, so those settings travel with either.
	''' </summary>
	Protected Overridable Sub WriteSettings(ByVal writer As XmlWriter)
	End Sub
	Protected Overridable Sub ReadSettings(ByVal iterator As XPathNodeIterator)
	End Sub

	''' <summary>A repeated question is drawn again up to 1,000 times, then kept and counted.</summary>
	Public Overrides Sub GenerateNewData()
		' The loop from 0 to 1000 gives each exercise 1,001 draws, and a duplicate is accepted
		' only on the last draw. When CreateValueSet returns Nothing, the Sub exits at once,
		' leaving fewer value sets than NumberOfExercises, possibly none, and ShowDuplicates
		' untouched.
		Dim valueSet As Object
		ValueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			For counter As Integer = 0 To 1000
				valueSet = CreateValueSet()
				If valueSet Is Nothing Then Exit Sub
				Dim question As String = valueSet.FormattedQuestion
				' Duplicates are judged by identical question text among the value sets already
				' accepted.
				If Not ValueSets.Any(Function(v) v.FormattedQuestion = question) Then
					ValueSets.Add(valueSet)
					Exit For
				ElseIf counter = 1000 Then
					ValueSets.Add(valueSet)
					DuplicateCount += 1
				End If
			Next
		Next
		' This line only ever sets ShowDuplicates to True; it never clears it.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Derived sets override this to build a ConversionExercise subclass for each value set.
	''' </summary>
	Protected Overridable Function NewExercise(ByVal valueSet As Object) As ConversionExercise
		Return New ConversionExercise(valueSet)
	End Function

	''' <summary>
	''' ExerciseIndex is the value set's position, and EditItem uses it to find the matching answer
	''' bank entry.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To ValueSets.Count - 1
			Dim exercise As ConversionExercise = NewExercise(ValueSets(i))
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' The writing order is General properties, base data, derived settings, then an Exercises
	''' element holding one entry per item. ReadElement reads these parts back in the same order.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		WriteSettings(writer)
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		For Each exercise As ConversionExercise In Items
			writer = exercise.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Options are the element's content without the exercises.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		WriteSettings(writer)
		Return writer
	End Function

	''' <summary>
	''' This fills ValueSets only and does not rebuild Items, which CreateExercises does from
	''' ValueSets.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		ReadSettings(iterator)
		Dim exercisesNode As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
		exercisesNode.MoveNext()
		Dim listOfExercises As XPathNodeIterator = exercisesNode.Current.SelectChildren(XPathNodeType.Element)
		ValueSets.Clear()
		While listOfExercises.MoveNext
			' Each exercise holds one value set element, read from its own iterator.
			Dim nodeValueSet As XPathNodeIterator = listOfExercises.Current.SelectChildren(XPathNodeType.Element)
			' An exercise with no child element is skipped, so every value set read after it moves
			' up one index.
			If nodeValueSet.MoveNext() Then
				ValueSets.Add(ReadValueSet(nodeValueSet))
			End If
		End While
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
		ReadSettings(iterator)
	End Sub

	''' <summary>
	''' A plain ConversionExercise always returns False from Edit, so it never reaches the answer
	''' bank. Exercise types made by NewExercise can return True instead.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
		Dim x As ConversionExercise = TryCast(item, ConversionExercise)
		If x IsNot Nothing AndAlso x.Edit() Then
			AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.AcquireStringSolution)
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' The clone gets its own value set collection, so GenerateNewData on one copy does not clear
	''' the other's.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As ConversionOperations = DirectCast(MemberwiseClone(), ConversionOperations)
		t._valueSets = DirectCast(ValueSets.Clone, TCollection(Of Object))
		Return Clone(t)
	End Function

End Class
