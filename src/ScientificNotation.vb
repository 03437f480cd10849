Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' StandardToScientific and ScientificToStandard fix the direction for every problem, while Mixed
''' picks a direction for each problem.
''' </summary>
Public Enum ScientificNotationConversionType
	StandardToScientific
	ScientificToStandard
	Mixed
End Enum

''' <summary>
''' Numbers written with powers of ten: 4,520,000 = 4.52 × 10⁶ and 0.0031 = 3.1 × 10⁻³, to be
''' converted one way or the other.
''' </summary>
Public Class ScientificNotation
	Inherits GeneralOperations

#Region "Fields and Properties"

	''' <summary>
	''' These are the generated problems, saved by WriteElement. CreateExercises wraps these same
	''' objects, so an edit changes what is saved.
	''' </summary>
	Private _valueSets As New TCollection(Of ScientificNotationValueSet)
	Public ReadOnly Property ValueSets As TCollection(Of ScientificNotationValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	<Browsable(True), PropertyValueDisplayedAs("Standard to Scientific", "Scientific to Standard", "Mixed")>
	Public Property Conversion As ScientificNotationConversionType = ScientificNotationConversionType.StandardToScientific

	''' <summary>
	''' ExponentLow and ExponentHigh bound the power of ten, and GenerateNewData puts them in order.
	''' Negative exponents give values below 1, such as 3.1 with −3 giving 0.0031.
	''' </summary>
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9, 12)>
	Public Property ExponentLow As Integer = 1

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9, 12)>
	Public Property ExponentHigh As Integer = 6

	''' <summary>
	''' Even at 4 digits the coefficient has three decimals (x.xxx), which ScientificText's "0.###"
	''' still shows in full.
	''' </summary>
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
	Public Property SignificantDigits As Integer = 3

#End Region

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec, pe As PropertyEnumerator
		pec = GetInitialProperties(propGrid)

		pe = propGrid.AppendProperty(pec, 3, "Conversion", Me, "Conversion", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		' HeightMultiplier equals the three displayed choices, so every radio button shows.
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets the conversion type."

		pe = propGrid.AppendProperty(pec, 1, "Lowest Power of Ten", Me, "ExponentLow", "")
		pe.Property.Comment = "Sets the lowest exponent of ten. Valid values: -9 to 12."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Highest Power of Ten", Me, "ExponentHigh", "")
		pe.Property.Comment = "Sets the highest exponent of ten. Valid values: -9 to 12."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 2, "Significant Digits", Me, "SignificantDigits", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		pe.Property.Comment = "Sets the number of significant digits of each number. Valid values: 1 to 4."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "ScientificNotation"
		Name = "Scientific Notation"
		Instructions.Text = "Convert the values."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' The significant digits are a whole number whose last digit is not 0 (e.g. 452), shifted
	''' to one digit before the point (4.52). Repeats are redrawn up to 1,000 times, then kept.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(ExponentLow, ExponentHigh)
		Dim high As Integer = Math.Max(ExponentLow, ExponentHigh)
		' scale is 10 to the power (SignificantDigits − 1), so 3 digits gives 100 and 1 digit
		' gives 1.
		Dim scale As Integer = CInt(10 ^ (SignificantDigits - 1))
		ValueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			Dim vs As New ScientificNotationValueSet
			For counter As Integer = 0 To 1000
				Dim digits As Integer
				' digits is drawn with GetRandomInteger(scale, scale * 10), for example 100 to 999
				' for 3 digits. A draw ending in 0, such as 450, is redrawn, because it would
				' print as 4.5 with fewer significant digits. With scale 1 the test is skipped.
				Do
					digits = Utilities.GetRandomInteger(scale, scale * 10)
				Loop While scale > 1 AndAlso digits Mod 10 = 0
				' For example, 452 / 100 gives 4.52, computed in Decimal so it is exact.
				vs.Coefficient = CDec(digits) / scale
				vs.Exponent = Utilities.GetRandomInteger(low, high + 1)
				' This sets the problem's direction: always True for StandardToScientific, always
				' False for ScientificToStandard, and decided by GetRandomInteger(0, 2) for Mixed.
				vs.ToScientific = Conversion = ScientificNotationConversionType.StandardToScientific OrElse
					(Conversion = ScientificNotationConversionType.Mixed AndAlso Utilities.GetRandomInteger(0, 2) = 0)
				' A repeat means the same coefficient and exponent; the direction is not compared,
				' so the same number is not drawn again in the other direction.
				If Not ValueSets.Any(Function(v) v.Coefficient = vs.Coefficient AndAlso v.Exponent = vs.Exponent) Then Exit For
				' This is reached only when the final draw is still a repeat. The loop ends, and
				' that repeat is added and counted.
				If counter = 1000 Then DuplicateCount += 1
			Next
			ValueSets.Add(vs)
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	Public Overrides Sub ExerciseSetUpdate()
		CalculateSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary> The value sets, which are saved, take the shuffled order; the exercises are rebuilt from them. </summary>
	Public Overrides Sub Shuffle()
		NumerationProperties.Shuffle(ValueSets)
		CreateExercises()
		CreateStructure()
		CalculateSolutions()
	End Sub

	''' <summary>
	''' The exercises hold these same value set objects, and their texts are built from them
	''' whenever they are asked for.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To ValueSets.Count - 1
			Items.Add(New ScientificNotationExercise(ValueSets(i)) With {.ExerciseIndex = i})
		Next
	End Sub

#Region "XML"

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As ScientificNotationValueSet In ValueSets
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
		' The first ValueSets element is used, and the current node itself can match. If there is
		' none, the set stays empty.
		Dim node As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		If Not node.MoveNext() Then Return
		Dim children As XPathNodeIterator = node.Current.SelectChildren(XPathNodeType.Element)
		While children.MoveNext()
			Dim vs As New ScientificNotationValueSet
			' Decimal.Parse with the invariant culture reads the coefficient exactly as WriteXml
			' wrote it, whatever the current culture's decimal separator is.
			vs.Coefficient = Decimal.Parse(children.Current.GetAttribute("coefficient", String.Empty), CultureInfo.InvariantCulture)
			vs.Exponent = CInt(children.Current.GetAttribute("exponent", String.Empty))
			' CBool reads the "True" or "False" text that Boolean.ToString wrote.
			vs.ToScientific = CBool(children.Current.GetAttribute("toScientific", String.Empty))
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
		' When Edit succeeds, the answer bank entry at the exercise's index takes its new answer
		' string.
		If x IsNot Nothing AndAlso x.ItemType = ItemTypeEnumeration.Exercise AndAlso x.Edit() Then
			AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.AcquireStringSolution)
			Return True
		End If
		Return False
	End Function

	Public Overrides Function Clone() As Object
		Dim t As ScientificNotation = DirectCast(MemberwiseClone(), ScientificNotation)
		t._valueSets = DirectCast(ValueSets.Clone, TCollection(Of ScientificNotationValueSet))
		' The copy gets a collection from ValueSets.Clone in place of the one MemberwiseClone left
		' shared.
		Return DirectCast(Clone(t), ScientificNotation)
	End Function

End Class

Public Class ScientificNotationValueSet
	Implements ICloneable

	''' <summary> From 1 up to (not including) 10, e.g. 4.52. </summary>
	Public Property Coefficient As Decimal
	''' <summary>
	''' This is the power of ten. A positive exponent moves the point right and a negative one moves
	''' it left.
	''' </summary>
	Public Property Exponent As Integer
	''' <summary>
	''' When True, the standard form is the question and the scientific form is the answer.
	''' </summary>
	Public Property ToScientific As Boolean = True

	''' <summary> Coefficient × 10^Exponent written out: 4.52, 6 gives "4,520,000"; 3.1, -3 gives "0.0031". </summary>
	Public ReadOnly Property StandardText As String
		Get
			' The point is shifted by repeated ×10 or ÷10 in Decimal, so digits stay exact, and an
			' exponent of 0 leaves the coefficient unchanged. For example, 3.1 with −3 goes 0.31,
			' 0.031, 0.0031.
			Dim value As Decimal = Coefficient
			For i As Integer = 1 To Math.Abs(Exponent)
				value = If(Exponent > 0, value * 10D, value / 10D)
			Next
			' The format groups the whole part in threes, allows up to 19 decimals and drops
			' trailing zeros. For example, 4.52 shifted six times is 4520000.00, which prints as
			' "4,520,000".
			Return value.ToString("#,##0.###################", CultureInfo.InvariantCulture)
		End Get
	End Property

	Public ReadOnly Property ScientificText As String
		Get
			' "0.###" prints at most three decimals and drops trailing zeros, and
			' Superscript(Exponent) supplies the power after "10".
			Return Coefficient.ToString("0.###", CultureInfo.InvariantCulture) & " " & My.Resources.SymbolMultiplication & " 10" & QuestionAnswerExercise.Superscript(Exponent)
		End Get
	End Property

	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		' The coefficient is written with the invariant culture, which is the form ReadElement's
		' Decimal.Parse expects.
		writer.WriteAttributeString("coefficient", Coefficient.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("exponent", Exponent.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("toScientific", ToScientific.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Coefficient, Exponent and ToScientific are value types, so the memberwise copy is
	''' independent of the original.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return MemberwiseClone()
	End Function

End Class

''' <summary> "question = answer" in the direction of the value set. </summary>
Public Class ScientificNotationExercise
	Inherits QuestionAnswerExercise

	''' <summary>
	''' This is the same object held in the owner's ValueSets.
	''' </summary>
	Friend Property ValueSet As ScientificNotationValueSet

	Public Sub New(ByVal myValueSet As ScientificNotationValueSet)
		ValueSet = myValueSet
	End Sub

	''' <summary>
	''' The labels run in the order question, equals, answer.
	''' </summary>
	Protected Overrides ReadOnly Property LabelKeys As String() = {"question", "equals", "answer"}

	Protected Overrides Function LabelText(key As String) As String
		Select Case key
			Case "question"
				' The question is the standard form when ToScientific is True and the scientific
				' form otherwise. The answer takes the other form.
				Return If(ValueSet.ToScientific, ValueSet.StandardText, ValueSet.ScientificText)
			Case "equals"
				Return My.Resources.SymbolEquivalent
			Case Else
				Return If(ValueSet.ToScientific, ValueSet.ScientificText, ValueSet.StandardText)
		End Select
	End Function

	''' <summary>
	''' Nothing is stored here, because LabelText builds both sides from Coefficient and Exponent on
	''' every call.
	''' </summary>
	Public Overrides Sub CalculateSolution()
	End Sub

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As ScientificNotationExercise = DirectCast(MemberwiseClone(), ScientificNotationExercise)
		' The copy gets its own value set, so editing one exercise leaves the other unchanged.
		exercise.ValueSet = DirectCast(ValueSet.Clone(), ScientificNotationValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class
