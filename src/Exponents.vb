Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Powers to evaluate: a base from the range raised to one of the chosen exponents; negative
''' exponents give a unit fraction.
''' </summary>
Public Class Exponents
	Inherits GeneralOperations

#Region "Fields and Properties"

	''' <summary>
	''' The generated base/exponent pairs. Each exercise in Items holds a reference to one of these
	''' objects, the XML element saves them, and Clone gives the copy its own collection.
	''' </summary>
	Private _valueSets As New TCollection(Of ExponentsValueSet)
	Public ReadOnly Property ValueSets As TCollection(Of ExponentsValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' Either bound may be the larger; GenerateNewData takes the larger of the two as the top of
	''' the base range, so RangeLow 10 with RangeHigh -3 still gives a high of 10.
	''' </summary>
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -20, 20)>
	Public Property RangeLow As Integer = 1

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -20, 20)>
	Public Property RangeHigh As Integer = 10

	''' <summary> The exponents to use, e.g. "2|3", edited as check boxes 1 to 4. </summary>
	<Browsable(True), Editor(GetType(EditorExponents), GetType(System.Drawing.Design.UITypeEditor)),
	 TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
	Public Property ExponentValues As String = "2|3"

	<Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property NegativeExponents As Boolean

	<Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property EncloseNegativeValues As Boolean = True

#End Region

	''' <summary>
	''' Rows are appended between GetInitialProperties and GetFinalProperties. The first four rows
	''' are tagged ExerciseSetGenerate because GenerateNewData reads them. The enclose option is
	''' tagged ExerciseSetUpdate because CreateExercises copies it onto the existing value sets, so
	''' nothing needs to be redrawn.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec, pe As PropertyEnumerator
		pec = GetInitialProperties(propGrid)

		pe = propGrid.AppendProperty(pec, 1, "Base Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the range of bases. Valid values: -20 to 20."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Base Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the range of bases. Valid values: -20 to 20."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 2, "Exponents", Me, "ExponentValues", "")
		pe.Property.Comment = "Sets the exponents used. Press the button to select them."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 3, "Negative Exponents", Me, "NegativeExponents", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe.Property.Value.Look = New PropertyCheckboxLook
		pe.Property.Comment = "Determines whether some exponents are negative. Their answers are fractions."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 4, "Enclose Negative Bases", Me, "EncloseNegativeValues", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe.Property.Value.Look = New PropertyCheckboxLook
		pe.Property.Comment = "Determines whether negative bases are written in parentheses, so that the sign is raised to the power too."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' HasAnswerBank is set because EditItem writes edited answers into the answer bank by exercise
	''' index.
	''' </summary>
	Public Sub New()
		ElementName = "Exponents"
		Name = "Exponents"
		Instructions.Text = "Find the value of each power."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' Each base/exponent pair is redrawn up to 1,000 times while it repeats an earlier one; the
	''' last repeat is kept and counted.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		' With the default "2|3" this is {"2", "3"}; each piece is later passed to CInt, so
		' ExponentValues must hold only integers between the bars, and a non-numeric piece throws.
		Dim exponentList As String() = ExponentValues.Split("|"c)
		ValueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			Dim vs As New ExponentsValueSet
			' Duplicates are checked only against earlier exercises in ValueSets, so when
			' NumberOfExercises exceeds the distinct pairs the settings allow, each extra exercise
			' runs the full loop and adds to DuplicateCount.
			For counter As Integer = 0 To 1000
				vs.Base = Utilities.GetRandomInteger(low, high + 1)
				vs.Exponent = CInt(exponentList(Utilities.GetRandomInteger(0, exponentList.Length)))
				' The check below compares the signed exponent, so 2 with exponent 3 and 2 with
				' exponent -3 count as different pairs.
				If NegativeExponents AndAlso Utilities.GetRandomInteger(0, 2) = 0 Then vs.Exponent = -vs.Exponent
				If Not ValueSets.Any(Function(v) v.Base = vs.Base AndAlso v.Exponent = vs.Exponent) Then Exit For
				If counter = 1000 Then DuplicateCount += 1
			Next
			ValueSets.Add(vs)
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Items are rebuilt from ValueSets first, so the structure and solution steps that follow work
	''' on the current exercises. The value sets themselves are kept, which is why display-only
	''' options are applied here rather than in GenerateNewData.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		CreateExercises()
		CreateStructure()
		CalculateSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary> The value sets, which are saved, take the shuffled order; the exercises are rebuilt from them. </summary>
	Public Overrides Sub Shuffle()
		' CreateExercises renumbers ExerciseIndex from the new order; unlike ExerciseSetUpdate,
		' this does not call the base class afterwards.
		NumerationProperties.Shuffle(ValueSets)
		CreateExercises()
		CreateStructure()
		CalculateSolutions()
	End Sub

	''' <summary>
	''' Each value set gets the current enclose option and its solution before it is wrapped;
	''' ExerciseIndex is the set's position, which EditItem uses to find its answer bank entry.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To ValueSets.Count - 1
			ValueSets(i).EncloseNegativeValues = EncloseNegativeValues
			ValueSets(i).CalculateSolution()
			Items.Add(New ExponentsExercise(ValueSets(i)) With {.ExerciseIndex = i})
		Next
	End Sub

#Region "XML"

	''' <summary>
	''' The element named ElementName holds the General properties, then the base class content,
	''' then a ValueSets child with one entry per value set. The two WriteEndElement calls close
	''' ValueSets and then the element; ReadElement expects this shape.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As ExponentsValueSet In ValueSets
			writer = vs.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Options carry settings only, with no value sets.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		Return MyBase.WriteOptions(writer)
	End Function

	''' <summary>
	''' ValueSets is cleared before the ValueSets node is looked up, so an element without one
	''' leaves the collection empty; Items are not rebuilt here. Each child is cloned so that
	''' ReadXml can move its own iterator without disturbing the loop.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		ValueSets.Clear()
		Dim node As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		If Not node.MoveNext() Then Return
		Dim children As XPathNodeIterator = node.Current.SelectChildren(XPathNodeType.Element)
		While children.MoveNext()
			Dim vs As New ExponentsValueSet
			vs.ReadXml(children.Clone())
			ValueSets.Add(vs)
		End While
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub

#End Region

	''' <summary>
	''' Only Exercise items whose Edit returns True update the answer bank, at the exercise's
	''' ExerciseIndex and with its new string solution; every other item returns False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		Dim x As Items.Exercise = TryCast(item, Items.Exercise)
		If x IsNot Nothing AndAlso x.ItemType = ItemTypeEnumeration.Exercise AndAlso x.Edit() Then
			AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.AcquireStringSolution)
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' MemberwiseClone would leave both objects sharing one value set collection, so the copy gets
	''' a cloned collection before the base Clone(t) finishes it.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As Exponents = DirectCast(MemberwiseClone(), Exponents)
		t._valueSets = DirectCast(ValueSets.Clone, TCollection(Of ExponentsValueSet))
		Return DirectCast(Clone(t), Exponents)
	End Function

End Class

''' <summary> "base^exponent = answer"; a negative base is in parentheses when enclosed. </summary>
Public Class ExponentsExercise
	Inherits QuestionAnswerExercise

	''' <summary>
	''' This is the same object as the matching entry in Exponents.ValueSets, not a copy, so
	''' CalculateSolution here updates the saved set.
	''' </summary>
	Friend Property ValueSet As ExponentsValueSet

	Public Sub New(ByVal myValueSet As ExponentsValueSet)
		ValueSet = myValueSet
	End Sub

	Protected Overrides ReadOnly Property LabelKeys As String() = {"question", "equals", "answer"}

	''' <summary>
	''' Example: Base -2, Exponent 3 and enclosing on give "(-2)" followed by Superscript(3); with
	''' enclosing off, the base is written "-2". The answer uses the fraction form whenever
	''' Numerator is not "0", and WholeNumber otherwise.
	''' </summary>
	Protected Overrides Function LabelText(key As String) As String
		Select Case key
			Case "question"
				Dim b As String = CStr(ValueSet.Base)
				If ValueSet.Base < 0 AndAlso ValueSet.EncloseNegativeValues Then b = "(" & b & ")"
				Return b & Superscript(ValueSet.Exponent)
			Case "equals"
				Return My.Resources.SymbolEquivalent
			Case Else
				If ValueSet.Numerator <> CStr(0) Then Return ValueSet.Numerator & My.Resources.SymbolSolidus & ValueSet.Denominator
				Return ValueSet.WholeNumber
		End Select
	End Function

	Public Overrides Sub CalculateSolution()
		ValueSet.CalculateSolution()
	End Sub

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	''' <summary>
	''' The exercise gets its own cloned value set, so changing the copy does not reach the
	''' original's.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim exercise As ExponentsExercise = DirectCast(MemberwiseClone(), ExponentsExercise)
		exercise.ValueSet = DirectCast(ValueSet.Clone(), ExponentsValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class
