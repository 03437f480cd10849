Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Rounds a number to the nearest ten, hundred, tenth and so on, chosen among the places ticked.
''' </summary>
Public Class RoundingNumbers
	Inherits GeneralOperations

	''' <summary>
	''' These are the generated problems, saved by WriteElement. CreateExercises hands these same
	''' objects to the exercises, so an Edit changes what is saved.
	''' </summary>
	Private _valueSets As New TCollection(Of RoundingNumbersValueSet)

	''' <summary>
	''' RangeLow and RangeHigh bound the whole-number part. GenerateNewData puts them in order.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999999), Browsable(True)>
	Public Property RangeHigh As Integer = 9999

	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999999999), Browsable(True)>
	Public Property RangeLow As Integer = 100

	''' <summary>
	''' This is the number of digits after the point that each generated value gets.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 3), Browsable(True)>
	Public Property DecimalPlaces As Integer = 0

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property RoundToTens As Boolean = True

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property RoundToHundreds As Boolean = True

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property RoundToThousands As Boolean = False

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property RoundToOnes As Boolean = False

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property RoundToTenths As Boolean = False

	<PropertyValueDisplayedAs("", ""), Browsable(True)>
	Public Property RoundToHundredths As Boolean = False

	Public Sub New()
		ElementName = "RoundingNumbers"
		Name = "Rounding Numbers"
		Instructions.Text = "Round each number to the place shown."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		' AppendRange adds the range properties with a maximum of 999,999,999. The loop then adds
		' one checkbox per place, bound to the property named "RoundTo" plus the place.
		NumerationProperties.AppendRange(propGrid, pec, Me, 999999999)
		Dim pe As PropertyEnumerator = propGrid.AppendProperty(pec, 3, "Decimal Places", Me, "DecimalPlaces", "")
		pe.Property.Comment = "Sets the number of decimal places of the numbers. Valid values: 0 to 3"
		pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		For Each place As String In {"Thousands", "Hundreds", "Tens", "Ones", "Tenths", "Hundredths"}
			NumerationProperties.AppendCheckbox(propGrid, pec, Me, "Round to " & place, "RoundTo" & place, "Sets whether numbers are rounded to the " & place.ToLowerInvariant() & ".")
		Next
		GetFinalProperties(propGrid)
	End Sub

	''' <summary> The places ticked, by their singular names; tens when none is ticked. </summary>
	Private Function SelectedPlaces() As ArrayList
		' Places are listed from largest to smallest, each ticked place once.
		Dim places As New ArrayList
		If RoundToThousands Then places.Add("thousand")
		If RoundToHundreds Then places.Add("hundred")
		If RoundToTens Then places.Add("ten")
		If RoundToOnes Then places.Add("one")
		If RoundToTenths Then places.Add("tenth")
		If RoundToHundredths Then places.Add("hundredth")
		' This guarantees at least one place, so SetRoundToPoint always has a choice.
		If places.Count = 0 Then places.Add("ten")
		Return places
	End Function

	Public Overrides Sub GenerateNewData()
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		' scale is 10 to the power DecimalPlaces, so 0 places gives 1 and 2 places gives 100.
		Dim scale As Integer = CInt(10 ^ DecimalPlaces)
		Dim places As ArrayList = SelectedPlaces()
		_valueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			' A fresh value set is built on each of up to 1,001 attempts.
			For attempt As Integer = 0 To 1000
				Dim vs As New RoundingNumbersValueSet
				' For example, with DecimalPlaces 2 (scale 100), draws of 1234 and 57 give 1234 +
				' 57/100 = 1234.57. Doing the division in Decimal keeps the fraction exact.
				vs.DecimalValue = Utilities.GetRandomInteger(low, high + 1) + CDec(Utilities.GetRandomInteger(0, scale)) / scale
				vs.DecimalPlaces = DecimalPlaces
				' Order matters here. SetDigits reads the value and DecimalPlaces, SetRoundToPoint
				' then picks a place from places, and RoundValue comes last.
				vs.RoundingMethod = "Common"
				SetDigits(vs)
				vs.SetRoundToPoint(places)
				vs.RoundValue()
				' A number without the chosen place (45 to the nearest hundred) is drawn again.
				If (vs.CanBeRounded AndAlso Not IsDuplicate(vs)) OrElse attempt = 1000 Then
					' On the final attempt the set is kept whatever made it fail, whether it could
					' not be rounded or was a repeat, and it is counted in DuplicateCount.
					If attempt = 1000 Then DuplicateCount += 1
					_valueSets.Add(vs)
					Exit For
				End If
			Next
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Gives each digit its place name and the rounding decimals RoundValue expects (ones -1,
	''' tens -2, tenths 1, hundredths 2).
	''' </summary>
	Friend Shared Sub SetDigits(ByVal vs As RoundingNumbersValueSet)
		' Place names come from the default table, indexed by each digit's PlaceValueIndex.
		Dim names As TCollection(Of PlaceValueName) = PlaceValueUtilities.GetDefaultPlaceValueNames()
		vs.DigitizedNumber.NumberToDigits(vs.FormattedValue(), vs.DecimalPlaces)
		For Each myDigit As Digit In vs.DigitizedNumber.Digits
			If myDigit.NumericValue Then
				myDigit.PlaceValue = names(myDigit.PlaceValueIndex).Singular
				' Indexes of 5 and up give 4 − index (5 → −1, 6 → −2), and lower ones give 5 −
				' index (4 → 1, 3 → 2), so no digit gets 0.
				myDigit.RoundingDecimals = If(myDigit.PlaceValueIndex >= 5, 4 - myDigit.PlaceValueIndex, 5 - myDigit.PlaceValueIndex)
			End If
		Next
	End Sub

	Private Function IsDuplicate(ByVal vs As RoundingNumbersValueSet) As Boolean
		For Each other As RoundingNumbersValueSet In _valueSets
			' The same value rounded to a different place is not a repeat.
			If other.DecimalValue = vs.DecimalValue AndAlso other.RoundTo = vs.RoundTo Then Return True
		Next
		Return False
	End Function

	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To _valueSets.Count - 1
			Dim exercise As New RoundingNumbersExercise(_valueSets(i))
			exercise.ExerciseIndex = i
			Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' After opening, each value set's digits, rounding point and rounded value are rebuilt from
	''' its value and RoundTo. This follows the same order GenerateNewData uses and runs before the
	''' base setup.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		For Each vs As RoundingNumbersValueSet In _valueSets
			SetDigits(vs)
			' Here the stored RoundTo is passed, whereas GenerateNewData passes the list of ticked
			' places.
			vs.SetRoundToPoint(vs.RoundTo)
			vs.RoundValue()
		Next
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Shuffle()
		' The value sets are shuffled first, and the exercises are rebuilt in the new order, so
		' each ExerciseIndex matches its position.
		NumerationProperties.Shuffle(_valueSets)
		CreateExercises()
		CreateStructure()
	End Sub

	Public Overrides Function EditItem(ByVal selectedItem As Items.Item) As Boolean
		Dim exercise As RoundingNumbersExercise = TryCast(selectedItem, RoundingNumbersExercise)
		' When Edit succeeds, the answer bank entry at this exercise's index takes the new rounded
		' answer.
		If exercise IsNot Nothing AndAlso exercise.ItemType = Enumerations.ItemTypeEnumeration.Exercise AndAlso exercise.Edit() Then
			AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
			Return True
		End If
		Return False
	End Function

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As RoundingNumbersValueSet In _valueSets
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
		' ValueSetNodes supplies one iterator per saved value set, and ReadXml fills each set from
		' its own node. Digits and rounding are rebuilt later in SetupAfterOpen.
		For Each valueIterator As XPathNodeIterator In NumerationProperties.ValueSetNodes(iterator)
			Dim vs As New RoundingNumbersValueSet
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
		Dim t As RoundingNumbers = DirectCast(MemberwiseClone(), RoundingNumbers)
		' The copy gets a collection from _valueSets.Clone in place of the one MemberwiseClone
		' left shared.
		t._valueSets = DirectCast(_valueSets.Clone, TCollection(Of RoundingNumbersValueSet))
		Return Clone(t)
	End Function

End Class

''' <summary>
''' "Round 1,234 to the nearest ten:" with the rounded number on the answer line.
''' </summary>
Public Class RoundingNumbersExercise
	Inherits GeneralExercise

	''' <summary>
	''' This is the same object held in the owner's _valueSets.
	''' </summary>
	Friend Property ValueSet As RoundingNumbersValueSet

	Public Sub New(ByVal myValueSet As RoundingNumbersValueSet)
		ValueSet = myValueSet
	End Sub

	''' <summary>
	''' There are two labels, question then answer, plus one answer line.
	''' </summary>
	Public Overrides Sub CreateStructure()
		Labels.Clear()
		Lines.Clear()
		Labels.Add(New XLabel, "question")
		Labels.Add(New XLabel, "answer")
		Lines.Add(New XLine, "answerLine")
	End Sub

	Public Overrides Sub CalculateSolution()
		' This only rounds again. The digits and rounding point must already be set, as
		' GenerateNewData, SetupAfterOpen and Edit arrange before calling it.
		ValueSet.RoundValue()
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		' RoundTo is used as the place word, such as "ten" from SelectedPlaces.
		Labels("question").Text = "Round " & ValueSet.FormattedValue() & " to the nearest " & ValueSet.RoundTo & ":"
		Labels("answer").Text = ValueSet.GetFormattedAnswer()
		For Each label As XLabel In Labels
			label.Font = font
			label.Color = If(label.Key = "answer", keyColor, color)
			label.CalculateDimensions()
		Next
		Lines("answerLine").Color = color
	End Sub

	Public Overrides Sub CalculateDimensions()
		' The width is the question, a 4-unit gap, and an answer area at least AnswerLineWidth
		' wide. SetLocationLeft uses the same gap and width.
		InnerWidth = Labels("question").Width + 4 + Math.Max(Labels("answer").Width, AnswerLineWidth)
		InnerHeight = Math.Max(Labels("question").Height, Labels("answer").Height)
		OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Labels("question").Left = left + ExerciseNumberingAreaWidth
		Labels("answer").Left = Labels("question").Left + Labels("question").Width + 4
		Lines("answerLine").X1 = Labels("answer").Left
		Lines("answerLine").X2 = Labels("answer").Left + Math.Max(Labels("answer").Width, AnswerLineWidth)
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As XLabel In Labels
			label.Top = top
		Next
		' The line is flat and sits at the bottom of the answer label.
		Lines("answerLine").Y1 = top + Labels("answer").Height
		Lines("answerLine").Y2 = Lines("answerLine").Y1
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		Labels("answer").Color = keyColor
	End Sub

	Public Overrides Function AcquireStringSolution() As String
		Return ValueSet.GetFormattedAnswer()
	End Function

	''' <summary> A new value keeps the place it is rounded to, when it has that place. </summary>
	Public Overrides Function Edit() As Boolean
		Using editor As New PlaceValueEditor
		editor.GroupBox1.Text = ExerciseNumber.Text
		' The current value is shown for editing. If OK is pressed, the typed text replaces it.
		editor.TextBox1.Text = CStr(ValueSet.DecimalValue)
		If editor.ShowDialog() = DialogResult.OK Then
			ValueSet.DecimalValue = CDec(editor.TextBox1.Text)
			' DecimalPlaces is taken from the typed number, so SetDigits splits it at its own
			' precision. The place it is rounded to stays RoundTo.
			ValueSet.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(ValueSet.DecimalValue)
			RoundingNumbers.SetDigits(ValueSet)
			ValueSet.SetRoundToPoint(ValueSet.RoundTo)
			CalculateSolution()
			Return True
		End If
		Return False
		End Using
	End Function

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As RoundingNumbersExercise = DirectCast(MemberwiseClone(), RoundingNumbersExercise)
		' The copy gets a value set from ValueSet.Clone rather than sharing this exercise's.
		exercise.ValueSet = DirectCast(ValueSet.Clone(), RoundingNumbersValueSet)
		Return MyBase.Clone(exercise)
	End Function

End Class
