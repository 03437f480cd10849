Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' A Roman numeral and an Arabic number side by side, to be compared with &gt;, &lt; or =.
''' </summary>
Public Class RomanArabic
	Inherits GeneralOperations

#Region "Fields and Properties"

	''' <summary>
	''' The value sets are what is saved and read back. The exercises in Items are rebuilt from them
	''' by CreateExercises.
	''' </summary>
	Private _valueSets As New TCollection(Of RomanArabicValueSet)
	Public ReadOnly Property ValueSets As TCollection(Of RomanArabicValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' Both range ends accept 1 to 4,999, and GenerateNewData works out which end is lower.
	''' </summary>
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)>
	Public Property RangeHigh As Integer = 99

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)>
	Public Property RangeLow As Integer = 1

	<Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
	Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced

#End Region

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec, pe As PropertyEnumerator
		pec = GetInitialProperties(propGrid)

		' Both range comments show the same limits, formatted for the current culture.
		Dim high As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (4999).ToString("N0", CultureInfo.CurrentCulture)
		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & high
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & high
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 3, "Distribution", Me, "Distribution", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		' Gives one row per displayed option, so both radio buttons show.
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "RomanArabic"
		Name = "Roman Arabic Comparison"
		Instructions.Text = "Compare the values. Write >, < or =."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' The left value is drawn from the range; a third of the time the right one equals it,
	''' otherwise it is drawn again. Which side is Roman is random. Repeated pairs are redrawn up
	''' to 1,000 times, then kept and counted.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		' The two ends may be given in either order. high is always the larger one, and low comes
		' from Utilities.CheckMinValue.
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		' Worked out once from the range and passed to every draw below.
		Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
		ValueSets.Clear()
		' Reset for each set. It counts exercises that were kept after all 1,001 draws repeated an
		' earlier pair.
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			Dim vs As New RomanArabicValueSet
			For counter As Integer = 0 To 1000
				vs.LeftValue = Utilities.GetDistributedRandomInteger(low, high, Distribution, digitRanges)
				vs.RightValue = If(Utilities.GetRandomInteger(0, 3) = 0, vs.LeftValue, Utilities.GetDistributedRandomInteger(low, high, Distribution, digitRanges))
				vs.LeftIsRoman = Utilities.GetRandomInteger(0, 2) = 0
				' Only the two values are compared, not which side is Roman. So 14 and 15 repeats
				' an earlier 14 and 15 even with the Roman side switched, while 15 and 14 does
				' not.
				If Not ValueSets.Any(Function(v) v.LeftValue = vs.LeftValue AndAlso v.RightValue = vs.RightValue) Then Exit For
				If counter = 1000 Then DuplicateCount += 1
			Next
			ValueSets.Add(vs)
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	Public Overrides Sub ExerciseSetUpdate()
		' Solutions are worked out first, so the answers are current before the base update runs.
		CalculateSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary> The value sets, which are saved, take the shuffled order; the exercises are rebuilt from them. </summary>
	Public Overrides Sub Shuffle()
		' The sets are shuffled first. The exercises are then rebuilt so each ExerciseIndex
		' follows the new order, and only after that come the structure and the solutions.
		NumerationProperties.Shuffle(ValueSets)
		CreateExercises()
		CreateStructure()
		CalculateSolutions()
	End Sub

	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To ValueSets.Count - 1
			' Each answer is computed before its exercise is made, so the answer label has text
			' from the start. The exercise's ExerciseIndex is its position, which EditItem uses to
			' pick the answer-bank entry.
			ValueSets(i).CalculateSolution()
			Items.Add(New RomanArabicExercise(ValueSets(i)) With {.ExerciseIndex = i})
		Next
	End Sub

#Region "XML"

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		' Written after the general properties and the base element, inside the activity element.
		' Answer is not written, because CreateExercises computes it again.
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As RomanArabicValueSet In ValueSets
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
		ValueSets.Clear()
		' Only the first ValueSets element found is read; without one, the list stays empty.
		Dim node As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		If Not node.MoveNext() Then Return
		Dim children As XPathNodeIterator = node.Current.SelectChildren(XPathNodeType.Element)
		While children.MoveNext()
			Dim vs As New RomanArabicValueSet
			' Each child element becomes one value set, read with the attributes in the invariant
			' forms that WriteXml writes. Answer stays empty until CalculateSolution runs.
			vs.LeftValue = CInt(children.Current.GetAttribute("leftValue", String.Empty))
			vs.RightValue = CInt(children.Current.GetAttribute("rightValue", String.Empty))
			vs.LeftIsRoman = CBool(children.Current.GetAttribute("leftIsRoman", String.Empty))
			ValueSets.Add(vs)
		End While
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

#End Region

	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		Dim x As Items.Exercise = TryCast(item, Items.Exercise)
		' The answer bank changes only for an exercise item whose editor reports a change, and
		' only at the entry given by its ExerciseIndex.
		If x IsNot Nothing AndAlso x.ItemType = ItemTypeEnumeration.Exercise AndAlso x.Edit() Then
			AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.AcquireStringSolution)
			Return True
		End If
		Return False
	End Function

	Public Overrides Function Clone() As Object
		Dim t As RomanArabic = DirectCast(MemberwiseClone(), RomanArabic)
		' MemberwiseClone alone would share the value-set collection, so the copy gets its own
		' before the base Clone finishes it.
		t._valueSets = DirectCast(ValueSets.Clone, TCollection(Of RomanArabicValueSet))
		Return DirectCast(Clone(t), RomanArabic)
	End Function

End Class

''' <summary>
''' Holds one exercise's saved data: the two values, which side is shown in Roman numerals, and the
''' computed comparison symbol.
''' </summary>
Public Class RomanArabicValueSet
	Implements ICloneable

	Public Property LeftValue As Integer
	Public Property RightValue As Integer
	Public Property LeftIsRoman As Boolean
	''' <summary>
	''' Empty until CalculateSolution runs, and WriteXml does not save it.
	''' </summary>
	Public Property Answer As String = String.Empty

	Public ReadOnly Property LeftText As String
		Get
			' Exactly one side is Roman. True makes the left value Roman and the right one plain,
			' and False does the opposite.
			Return If(LeftIsRoman, Utilities.ConvertToRoman(LeftValue), CStr(LeftValue))
		End Get
	End Property

	Public ReadOnly Property RightText As String
		Get
			Return If(LeftIsRoman, CStr(RightValue), Utilities.ConvertToRoman(RightValue))
		End Get
	End Property

	''' <summary> Reads left to right: a greater left value gives "&gt;". </summary>
	Public Sub CalculateSolution()
		' For example, 14 and 15 give "<", and equal values give "=".
		If LeftValue > RightValue Then
			Answer = ">"
		ElseIf LeftValue < RightValue Then
			Answer = "<"
		Else
			Answer = "="
		End If
	End Sub

	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		' Invariant culture keeps group separators out of the numbers, so ReadElement's CInt can
		' read them back. The Boolean is written as True or False.
		writer.WriteAttributeString("leftValue", LeftValue.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("rightValue", RightValue.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("leftIsRoman", LeftIsRoman.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		Return writer
	End Function

	Public Function Clone() As Object Implements ICloneable.Clone
		Return MemberwiseClone()
	End Function

End Class

''' <summary> "XIV __ 15", the comparison symbol on the line between the two values. </summary>
Public Class RomanArabicExercise
	Inherits QuestionAnswerExercise

	''' <summary>
	''' Refers to the same value set that the activity holds in ValueSets, as passed in by
	''' CreateExercises, so a solution calculated here shows in both.
	''' </summary>
	Friend Property ValueSet As RomanArabicValueSet

	Public Sub New(ByVal myValueSet As RomanArabicValueSet)
		ValueSet = myValueSet
	End Sub

	''' <summary>
	''' The comparison symbol's slot sits between the two values.
	''' </summary>
	Protected Overrides ReadOnly Property LabelKeys As String() = {"left", "answer", "right"}

	Protected Overrides Function LabelText(key As String) As String
		Select Case key
			Case "left"
				Return ValueSet.LeftText
			Case "right"
				Return ValueSet.RightText
			Case Else
				' Any other key, that is "answer", gives the comparison symbol.
				Return ValueSet.Answer
		End Select
	End Function

	Public Overrides Sub CalculateSolution()
		ValueSet.CalculateSolution()
	End Sub

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As RomanArabicExercise = DirectCast(MemberwiseClone(), RomanArabicExercise)
		' The copy gets its own value set, so it no longer shares one with the activity or with
		' the original exercise.
		exercise.ValueSet = DirectCast(ValueSet.Clone(), RomanArabicValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class
