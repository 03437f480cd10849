Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Two values in both orders, "a + b = b + a", with one of the four left out.
''' </summary>
Public Class CommutativeProperty
	Inherits GeneralOperations

	''' <summary>
	''' Holds one value set per exercise. GenerateNewData fills it, CreateExercises turns it into
	''' Items in the same order, WriteElement and ReadElement carry it through XML, and Clone gives
	''' the copy its own collection.
	''' </summary>
	Private _valueSets As New TCollection(Of CommutativePropertyValueSet)

	''' <summary>
	''' RangeHigh is passed to GetRandomInteger as RangeHigh + 1. The validator and the 999 passed
	''' to AppendRange in GetProperties set the same cap.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)>
	Public Property RangeHigh As Integer = 20

	''' <summary>
	''' RangeLow is never used directly. GenerateNewData passes it through CheckMinValue with
	''' RangeHigh, and draws values from that result.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999), Browsable(True)>
	Public Property RangeLow As Integer = 1

	''' <summary>
	''' Each value set's Operation comes from PickOperation, which receives this flag and
	''' Multiplication.
	''' </summary>
	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property Addition As Boolean = True

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property Multiplication As Boolean = True

	''' <summary>
	''' ElementName becomes the XML element name that WriteElement writes, and Title starts as the
	''' same text as Name.
	''' </summary>
	Public Sub New()
		ElementName = "CommutativeProperty"
		Name = "Commutative Property"
		Instructions.Text = "Fill in the missing numbers."
		Title.Text = Name
		HasAnswerBank = False
		HasExercisesPerRowLimited4 = True
	End Sub

	''' <summary>
	''' Builds the grid in this order: the shared initial rows, the range rows, two operation
	''' checkboxes, then the shared final rows.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		NumerationProperties.AppendRange(propGrid, pec, Me, 999)
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Addition", "Addition", "Sets whether exercises use addition.")
		NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Multiplication", "Multiplication", "Sets whether exercises use multiplication.")
		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' Each exercise gets up to 1001 draws, for attempt 0 to 1000. Value3 and Value4 mirror Value2
	''' and Value1, so the four positions read a, b, b, a. Answer1 is drawn from GetRandomInteger(0,
	''' 4).
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		_valueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			For attempt As Integer = 0 To 1000
				Dim vs As New CommutativePropertyValueSet
				vs.Value1 = Utilities.GetRandomInteger(low, RangeHigh + 1)
				vs.Value2 = Utilities.GetRandomInteger(low, RangeHigh + 1)
				vs.Value3 = vs.Value2
				vs.Value4 = vs.Value1
				vs.Operation = NumerationProperties.PickOperation(Addition, Multiplication)
				vs.Answer1 = Utilities.GetRandomInteger(0, 4)
				' The last attempt is kept even if it is a duplicate, so _valueSets always ends
				' with NumberOfExercises sets. If the range and operations allow fewer distinct
				' Value1, Value2 and Operation triples than there are exercises, the extra
				' exercises repeat earlier ones and each adds one to DuplicateCount.
				If Not IsDuplicate(vs) OrElse attempt = 1000 Then
					If attempt = 1000 Then DuplicateCount += 1
					_valueSets.Add(vs)
					Exit For
				End If
			Next
		Next
		' This line only ever turns ShowDuplicates on.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Compares only Value1, Value2 and Operation, so Answer1 is ignored. The same pair with a
	''' different blank counts as a duplicate, while 3 and 5 versus 5 and 3 counts as different.
	''' </summary>
	Private Function IsDuplicate(ByVal vs As CommutativePropertyValueSet) As Boolean
		For Each other As CommutativePropertyValueSet In _valueSets
			If other.Value1 = vs.Value1 AndAlso other.Value2 = vs.Value2 AndAlso other.Operation = vs.Operation Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Rebuilds Items from scratch, so each ExerciseIndex equals the value set's position in
	''' _valueSets.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New CommutativePropertyExercise(_valueSets(i))
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' The value sets are reordered first. Exercises and structure are then rebuilt from them, so
	''' indexes follow the new order.
	''' </summary>
	Public Overrides Sub Shuffle()
		NumerationProperties.Shuffle(_valueSets)
		CreateExercises()
		CreateStructure()
	End Sub

	''' <summary>
	''' Writes the activity element with the General properties, then the base content, then a
	''' ValueSets element holding one child per set.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As CommutativePropertyValueSet In _valueSets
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
	''' Reads the layout WriteElement writes and adds each value set node as a new
	''' CommutativePropertyValueSet.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		For Each valueIterator As XPathNodeIterator In NumerationProperties.ValueSetNodes(iterator)
			Dim vs As New CommutativePropertyValueSet
			vs.ReadXml(valueIterator)
			_valueSets.Add(vs)
		Next
	End Sub

	''' <summary>
	''' Reads settings only; no value sets are read here.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

	''' <summary>
	''' MemberwiseClone would leave both objects pointing at one _valueSets. The field is replaced
	''' with the result of _valueSets.Clone before the base Clone(t) completes the copy.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As CommutativeProperty = DirectCast(MemberwiseClone(), CommutativeProperty)
		t._valueSets = DirectCast(_valueSets.Clone, TCollection(Of CommutativePropertyValueSet))
		Return Clone(t)
	End Function

End Class
