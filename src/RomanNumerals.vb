' Generates and stores Roman numeral conversion exercises. The range, conversion type and
' distribution are edited in a property grid. GenerateNewData then draws numbers in the range,
' avoiding repeats where it can, and fills each value set's question and answer; CreateExercises
' wraps each value set in an exercise item. WriteElement and ReadElement persist settings and
' value sets in the same XML layout, WriteOptions and ReadOptions persist settings only, and
' EditItem edits one exercise and updates its answer bank entry.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid


Public Class RomanNumerals
	Inherits GeneralOperations

#Region "Fields and Properties"

	'Properties.
	Private _valueSets As New TCollection(Of RomanNumeralsValueSet)
	''' <summary>
	''' Holds one entry per exercise; filled by GenerateValues or ReadElement and turned into
	''' exercise items by CreateExercises.
	''' </summary>
	Public ReadOnly Property ValueSets As TCollection(Of RomanNumeralsValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	Private _conversion As RomanNumeralsConversionType = RomanNumeralsConversionType.ArabicToRoman
	<Browsable(True)>
	<PropertyValueDisplayedAs("Arabic to Roman", "Roman to Arabic", "Mixed")>
	Public Property Conversion As RomanNumeralsConversionType
		Get
			Return _conversion
		End Get
		Set(value As RomanNumeralsConversionType)
			_conversion = value
		End Set
	End Property

	''' <summary>
	''' The 1 to 4999 limit comes from the grid validator attribute; the setter itself accepts any
	''' value.
	''' </summary>
	Private _rangeHigh As Integer = 99
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)>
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
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)>
	Public Property RangeLow As Integer
		Get
			Return _rangeLow
		End Get
		Set(value As Integer)
			_rangeLow = value
		End Set
	End Property

	Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
	<Browsable(True)>
	<PropertyValueDisplayedAs("Normal", "Balanced")>
	Public Property Distribution As DistributionEnumeration
		Get
			Return _distribution
		End Get
		Set(value As DistributionEnumeration)
			_distribution = value
		End Set
	End Property

#End Region

#Region "Initialize Properties"

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = Nothing, pe As PropertyEnumerator = Nothing

		pec = GetInitialProperties(propGrid)

		' Radio buttons get one row of height per displayed value, three here and two for
		' Distribution.
		pe = propGrid.AppendProperty(pec, 3, "Conversion", Me, "Conversion", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets the conversion type."

		' Builds the range text shared by both range comments, for example 1 to 4,999 in an
		' English culture.
		Dim high As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (4999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & high
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & high
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 3, "Distribution", Me, "Distribution", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

#End Region

#Region "Constructor"

	Public Sub New()
		ElementName = "RomanNumerals"
		Name = "Roman Numerals"
		Instructions.Text = "Convert the values."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

#End Region

#Region "Generate New Data"

	''' <summary>
	''' Values must exist before questions and answers are filled, so these calls run in this order.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		GenerateValues()
		SetQuestionsAnswers()
	End Sub

#End Region

#Region "Update Data"

	Public Overrides Sub ExerciseSetUpdate()
		CalculateSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

#End Region

#Region "Generate Values"

	Private Sub GenerateValues()
		Dim theNumber As Integer
		Dim low As Integer = RangeLow
		Dim high As Integer = RangeHigh

		' low is adjusted against high by the utility before the ranges and the draws use it.
		low = Utilities.CheckMinValue(low, high)

		' Each exercise gets up to 1001 draws (counter 0 to 1000). If the last draw is still a
		' duplicate it is kept anyway and counted in DuplicateCount, so each exercise adds exactly
		' one value set.
		Dim dupeLimit As Integer = 1000
		Dim counter As Integer
		Dim isDuplicate As Boolean

		Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

		ValueSets.Clear()
		DuplicateCount = 0

		For i As Integer = 0 To NumberOfExercises - 1
			counter = 0
			Do
				theNumber = Utilities.GetDistributedRandomInteger(low, high, Distribution, digitRanges)
				' Compares only with values already picked in this run; for the first exercise the
				' loop is empty and isDuplicate keeps its initial False.
				For j As Integer = 0 To i - 1
					If theNumber = ValueSets(j).NumericValue Then
						isDuplicate = True
						Exit For
					Else
						isDuplicate = False
					End If
				Next

				If Not isDuplicate Then
					Dim vs As New RomanNumeralsValueSet
					vs.NumericValue = theNumber
					ValueSets.Add(vs)
					Exit Do
				ElseIf counter = dupeLimit Then
					Dim vs As New RomanNumeralsValueSet
					vs.NumericValue = theNumber
					ValueSets.Add(vs)
					DuplicateCount += 1
				End If
				counter += 1
			Loop While counter <= dupeLimit
		Next

		' The flag is set here but not reset, so it stays on once any forced duplicate occurs.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	Private Sub SetQuestionsAnswers()
		' Arabic to Roman: the question is the digits, for example 14, and the answer comes from
		' ConvertToRoman; the flag records the direction for each set.
		If Conversion = RomanNumeralsConversionType.ArabicToRoman Then
			For Each vs In ValueSets
				vs.Question = CStr(vs.NumericValue)
				vs.Answer = Utilities.ConvertToRoman(vs.NumericValue)
				vs.ArabicToRoman = True
			Next
		End If

		If Conversion = RomanNumeralsConversionType.RomanToArabic Then
			For Each vs In ValueSets
				vs.Question = Utilities.ConvertToRoman(vs.NumericValue)
				vs.Answer = CStr(vs.NumericValue)
				vs.ArabicToRoman = False
			Next
		End If

		' Each value set picks its own direction: a choice of 0 asks Roman to Arabic, and any
		' other value asks Arabic to Roman.
		If Conversion = RomanNumeralsConversionType.Mixed Then
			Dim choice As Integer
			For Each vs In ValueSets
				choice = Utilities.GetRandomInteger(0, 2)
				If choice = 0 Then
					vs.Question = Utilities.ConvertToRoman(vs.NumericValue)
					vs.Answer = CStr(vs.NumericValue)
					vs.ArabicToRoman = False
				Else
					vs.Question = CStr(vs.NumericValue)
					vs.Answer = Utilities.ConvertToRoman(vs.NumericValue)
					vs.ArabicToRoman = True
				End If
			Next
		End If
	End Sub

#End Region

#Region "Create Exercises"

	Public Overrides Sub CreateExercises()
		Items.Clear()
		Dim exercise As RomanNumeralsExercise
		For i = 0 To ValueSets.Count - 1
			exercise = New RomanNumeralsExercise(ValueSets(i))
			' The index ties the exercise to its value set and to the answer bank slot that
			' EditItem updates.
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

#End Region

#Region "Write XML"

	''' <summary>
	''' Writes general properties, base properties, then one child per exercise under Exercises, the
	''' layout ReadElement reads back. Every item must be a RomanNumeralsExercise or the DirectCast
	''' throws.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		'ElementName root.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")

		'General properties.
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'Base properties.
		writer = MyBase.WriteElement(writer)

		'Exercises.
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		Dim exercise As RomanNumeralsExercise
		For Each item As Items.Item In Items
			exercise = DirectCast(item, RomanNumeralsExercise)
			writer = exercise.WriteXml(writer)
		Next
		writer.WriteEndElement()  'End Exercises.

		writer.WriteEndElement()  'End root.
		Return writer
	End Function

	''' <summary>
	''' Saves settings only, without any exercises.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		'General properties.
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		'Base properties.
		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

#End Region

#Region "Read XML"

	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return

		'General properties.
		XmlUtilities.ReadProperties(iterator, Me, "General", False)

		'Base properties.
		MyBase.ReadElement(iterator)

		'Exercises.
		Dim exercisesNode As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
		exercisesNode.MoveNext()
		Dim listOfExercises As XPathNodeIterator = exercisesNode.Current.SelectChildren(XPathNodeType.Element)
		If listOfExercises.Count > 0 Then
			Dim nodesExercise As XPathNodeIterator
			Dim nodesProperty As XPathNodeIterator
			Dim valueSet As RomanNumeralsValueSet
			While listOfExercises.MoveNext
				nodesExercise = listOfExercises.Current.SelectChildren(XPathNodeType.Element)
				nodesExercise.MoveNext()
				valueSet = New RomanNumeralsValueSet
				nodesProperty = nodesExercise.Current.SelectChildren(XPathNodeType.Element)
				' Attributes are read by position: numeric value (parsed with the invariant
				' culture), question, answer, then the ArabicToRoman flag, so the written
				' attribute order must match.
				nodesProperty.Current.MoveToFirstAttribute()
				valueSet.NumericValue = Integer.Parse(nodesProperty.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
				nodesProperty.Current.MoveToNextAttribute()
				valueSet.Question = nodesProperty.Current.Value
				nodesProperty.Current.MoveToNextAttribute()
				valueSet.Answer = nodesProperty.Current.Value
				nodesProperty.Current.MoveToNextAttribute()
				valueSet.ArabicToRoman = CBool(nodesProperty.Current.Value)
				' Entries are added to whatever ValueSets already holds.
				ValueSets.Add(valueSet)
			End While
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		'General properties.
		XmlUtilities.ReadProperties(iterator, Me, "General", False)

		'Base properties.
		MyBase.ReadOptions(iterator)
	End Sub

#End Region

#Region "Edit Exercise"

	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If item Is Nothing Then Return False
		If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
			Dim x As RomanNumeralsExercise = TryCast(item, RomanNumeralsExercise)
			If x IsNot Nothing Then
				If x.Edit() Then
					' Keeps the answer bank in step with the edited exercise at the same index.
					AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.AcquireStringSolution)
					Return True
				End If
			End If
		End If
		Return False
	End Function

#End Region

#Region "Clone"

	Public Overrides Function Clone() As Object
		Dim t As RomanNumerals = DirectCast(MemberwiseClone(), RomanNumerals)
		' The value-set collection is cloned so the copy does not share it with this instance; the
		' remaining members are finished through the Clone(t) overload.
		t._valueSets = DirectCast(ValueSets.Clone, TCollection(Of RomanNumeralsValueSet))
		t = DirectCast(Clone(t), RomanNumerals)
		Return t
	End Function

#End Region

End Class
