' Generates, rounds, formats, saves and loads a set of division exercises whose divisors are
' picked from a user-entered list. GenerateNewData fills NumberSet with two-number groups,
' dividend first and divisor second, and IsDuplicate, SetDecimalPlaces, SetRounding and
' SetFormatting all rely on those positions. CreateExercises turns each group into an
' AdvancedDivisionDivisorsExercise whose index ties it to the answer bank entry that EditItem
' updates. Settings and groups travel to and from XML through WriteElement and ReadElement, with
' WriteOptions and ReadOptions covering settings only. The Currency flag, read by most steps,
' fixes the dividend at two decimal places and the answer rounding at RoundTo3.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports MyMath = ZallaLor.MathResourceStudio7.MyMath

Public Class AdvancedDivisionDivisors
	Inherits AdvancedOperations


#Region "Private Variables"

	''' <summary>
	''' Range, distribution, decimals and rounding settings for the dividend; GenerateNewData reads
	''' its range, distribution and decimals, and SetRounding reads its Round flag.
	''' </summary>
	Private _dividend As New DividendProperties
	''' <summary>
	''' A '|'-separated list of divisors, passed with the count 100 to GetRandomIntegerArray in
	''' GenerateNewData, which then picks entries from the returned array at random.
	''' </summary>
	Private _divisor As String = "2|5|10|100"
	Private _nonFractionalAnswers As Boolean
	Private _currency As Boolean
	''' <summary>
	''' Ignored when Currency is set, because CreateExercises then uses RoundTo3 regardless of this
	''' value.
	''' </summary>
	Private _roundAnswers As DecimalRoundingEnumeration = DecimalRoundingEnumeration.RoundTo3

#End Region


#Region "Public Properties"

	Public Property Dividend() As DividendProperties
		Get
			Return _dividend
		End Get
		Set(ByVal value As DividendProperties)
			_dividend = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
	<System.ComponentModel.Editor(GetType(Properties.Editors.EditorMultipliers), GetType(Drawing.Design.UITypeEditor))>
	Public Property Divisor() As String
		Get
			Return _divisor
		End Get
		Set(ByVal value As String)
			_divisor = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True)>
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
	Public Property NonFractionalAnswers() As Boolean
		Get
			Return _nonFractionalAnswers
		End Get
		Set(ByVal value As Boolean)
			_nonFractionalAnswers = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True)>
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
	Public Property Currency() As Boolean
		Get
			Return _currency
		End Get
		Set(ByVal value As Boolean)
			_currency = value
		End Set
	End Property

	<System.ComponentModel.Browsable(True)>
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals")>
	Public Property RoundAnswers() As DecimalRoundingEnumeration
		Get
			Return _roundAnswers
		End Get
		Set(ByVal value As DecimalRoundingEnumeration)
			_roundAnswers = value
		End Set
	End Property

#End Region


#Region "Property Grid"

	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

		Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		category = GetSecondaryProperties(propGrid)

		propEnum = propGrid.AppendProperty(category, 6, "Currency", Me, "Currency", "")
		propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		propEnum.Property.Comment = "Determines whether exercises are formatted as currency."

		propEnum = propGrid.AppendProperty(category, 1, "Round Answers", Me, "RoundAnswers", "")
		propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
		propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		propEnum.Property.Comment = "Determines how many decimal places the answers are rounded to."

		' Divisor and NonFractionalAnswers are read only in GenerateNewData, and they carry
		' ExerciseSetGenerate where the two options above carry ExerciseSetUpdate.
		propEnum = propGrid.AppendProperty(category, 1, "Divisor", Me, "Divisor", "")
		propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnum.Property.Comment = "Specifies the divisors."

		propEnum = propGrid.AppendProperty(category, 6, "Non-Fractional Answers", Me, "NonFractionalAnswers", "")
		propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		propEnum.Property.Comment = "Determines whether answers (quotients) will be non-fractional. Only possible if dividend settings permit."

		' The dividend's options go into the same category and are built with the Currency value
		' current at this call.
		Dividend.GetProperties(propGrid, category, "Dividend", Currency)
		GetFinalProperties(propGrid)
	End Sub

#End Region


#Region "Constructors"

	Public Sub New()
		' ElementName must be set before the workspace lookup below, which keys on it, and Name
		' before Title copies it.
		ElementName = "AdvancedDivisionDivisors"
		Name = "Advanced Division - Selected Divisors"
		IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
		Instructions.Text = My.Resources.Resources.InstructionsDivision
		Title.Text = Name
		HasAnswerBank = True
	End Sub

#End Region


#Region "Public Methods"

	Public Overrides Sub GenerateNewData()

		Dim rangeLow As Long = Dividend.RangeLow
		Dim rangeHigh As Long = Dividend.RangeHigh
		Dim distribution As DistributionEnumeration = Dividend.Distribution
		DuplicateCount = 0


		' The lower bound is checked against the upper bound before the pair feeds SetRanges and
		' every GetRandomLong call below.
		rangeLow = MyMath.NumberSet.CheckMinValue(rangeLow, rangeHigh)
		Dim digitRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(rangeLow, rangeHigh)
		Dim isDivisor As Boolean
		Dim group As MyMath.NumberGroup
		Dim newNumber, divisorNumber As MyMath.Number
		Dim randomInteger As Integer
		' 100 entries keep every index from MyRandom.Next(100), which yields 0 to 99, in range.
		Dim divisors() As Integer = MyMath.Utilities.GetRandomIntegerArray(Divisor, 100)
		Dim divisorValue As Decimal
		Dim remainder As Long
		' Also 100 entries, indexed by whatever GetDecimalCounter returns for each dividend.
		Dim decimalPlaces() As Integer = MyMath.Utilities.GetDecimalPlaces(Dividend.Decimals, 100)

		NumberSet.Groups.Clear()
		DuplicateCount = 0
		For Ctr As Integer = 0 To NumberOfExercises - 1

			' Up to 1001 attempts per exercise to find a group not already in the set.
			For loopCount As Integer = 0 To 1000

				group = New MyMath.NumberGroup
				newNumber = New MyMath.Number
				group.Numbers.Add(newNumber)
				divisorNumber = New MyMath.Number
				group.Numbers.Add(divisorNumber)

				randomInteger = FormWorkspace.MyRandom.Next(100)
				divisorNumber.GeneratedValue = divisors(randomInteger)
				' Draws up to 1001 dividends until one divides evenly by the chosen divisor; if
				' none does, the last draw is kept with its remainder. The test is on the unscaled
				' integer, before decimal places are applied: 350 with divisor 5 passes, and with
				' 2 decimal places it becomes the dividend 3.50.
				If NonFractionalAnswers = True Then
					For counter As Integer = 0 To 1000
						newNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(rangeLow, rangeHigh, distribution, digitRanges)
						remainder = newNumber.GeneratedValue Mod divisorNumber.GeneratedValue
						If remainder = 0 Then
							Exit For
						End If
					Next
				Else
					newNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(rangeLow, rangeHigh, distribution, digitRanges)
				End If
				' Currency fixes two decimal places; otherwise the place count comes from the
				' dividend's decimal settings.
				If Currency = False Then
					newNumber.DecimalPlaces = decimalPlaces(MyMath.Utilities.GetDecimalCounter)
				Else
					newNumber.DecimalPlaces = 2
				End If
				' Scale factor of ten to the minus places: with 2 places it is 0.01, so a
				' generated 1234 becomes 12.34 in both ModifiedValue and DecimalValue.
				divisorValue = 0.1 ^ newNumber.DecimalPlaces
				newNumber.ModifiedValue = newNumber.GeneratedValue * divisorValue
				newNumber.DecimalValue = newNumber.GeneratedValue * divisorValue
				' The divisor is always a whole number with zero decimal places.
				divisorNumber.ModifiedValue = CDec(divisorNumber.GeneratedValue)
				divisorNumber.DecimalValue = CDec(divisorNumber.GeneratedValue)
				divisorNumber.DecimalPlaces = 0

				' isDivisor is True when a group with equal values is already in the set.
				isDivisor = IsDuplicate(group)
				If isDivisor = False Then
					NumberSet.Groups.Add(group)
					Exit For
				Else
					' On the final attempt a duplicate is accepted anyway, so the set still
					' reaches NumberOfExercises, and it is counted so ShowDuplicates can be raised
					' after the loop.
					If loopCount = 1000 Then
						NumberSet.Groups.Add(group)
						DuplicateCount += 1
					End If
				End If

			Next

		Next


		If DuplicateCount > 0 Then ShowDuplicates = True

	End Sub

	''' <summary>
	''' Linear scan comparing both dividend and divisor DecimalValue with each stored group, so
	''' generation cost grows with the square of the exercise count. Scaled values are compared:
	''' 1234 at 2 places and 12340 at 3 places both give 12.34 and count as equal, while 12.34 with
	''' divisor 5 and 12.34 with divisor 10 are distinct.
	''' </summary>
	Private Function IsDuplicate(ByVal currentGroup As MyMath.NumberGroup) As Boolean
		For ctr As Integer = 0 To NumberSet.Groups.Count - 1
			If NumberSet.Groups(ctr).Numbers(0).DecimalValue = currentGroup.Numbers(0).DecimalValue And NumberSet.Groups(ctr).Numbers(1).DecimalValue = currentGroup.Numbers(1).DecimalValue Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Rebuilds Items from the current groups, one exercise per group; ExerciseIndex equals the
	''' group's position and is what EditItem uses to address the answer bank entry.
	''' </summary>
	Public Overrides Sub CreateExercises()

		Dim exercise As AdvancedDivisionDivisorsExercise
		Items.Clear()

		For counter As Integer = 0 To NumberSet.Groups.Count - 1
			exercise = New AdvancedDivisionDivisorsExercise(NumberSet.Groups(counter))
			If Currency = False Then
				exercise.RoundAnswer = RoundAnswers
			Else
				exercise.RoundAnswer = DecimalRoundingEnumeration.RoundTo3
			End If
			exercise.CalculateSolution()
			exercise.ExerciseIndex = counter
			Items.Add(exercise)
		Next

	End Sub

	''' <summary>
	''' Recomputes only the dividend's place count; its ModifiedValue and DecimalValue stay as they
	''' were, and the divisor's places are untouched.
	''' </summary>
	Public Overrides Sub SetDecimalPlaces()

		Dim decimalPlaces() As Integer = MyMath.Utilities.GetDecimalPlaces(Dividend.Decimals, 100)
		For Each group As MyMath.NumberGroup In NumberSet.Groups
			If Currency = False Then
				group.Numbers(0).DecimalPlaces = decimalPlaces(MyMath.Utilities.GetDecimalCounter)
			Else
				group.Numbers(0).DecimalPlaces = 2
			End If
		Next

	End Sub

	''' <summary>
	''' Both numbers' ModifiedValue is set from the unscaled GeneratedValue, rounded for the
	''' dividend only when Dividend.Round is on; the divisor is never rounded.
	''' </summary>
	Public Overrides Sub SetRounding()

		For Each group As MyMath.NumberGroup In NumberSet.Groups
			If Dividend.Round Then
				group.Numbers(0).ModifiedValue = MyMath.Utilities.RoundToHighestValue(group.Numbers(0).GeneratedValue)
				group.Numbers(0).Rounded = True
			Else
				group.Numbers(0).ModifiedValue = group.Numbers(0).GeneratedValue
				group.Numbers(0).Rounded = False
			End If
			group.Numbers(1).ModifiedValue = group.Numbers(1).GeneratedValue
			group.Numbers(1).Rounded = False
		Next

	End Sub

	''' <summary>
	''' Both numbers get decimal padding and only the dividend can be shown as currency; the flags
	''' must be set before SetDecimalFormatting, which is called last for each number.
	''' </summary>
	Public Overrides Sub SetFormatting()

		For Each group As MyMath.NumberGroup In NumberSet.Groups
			If Currency = False Then
				group.Numbers(0).DecimalPadding = True
				group.Numbers(0).Currency = False
				group.Numbers(0).SetDecimalFormatting()
			Else
				group.Numbers(0).DecimalPadding = True
				group.Numbers(0).Currency = True
				group.Numbers(0).SetDecimalFormatting()
			End If

			group.Numbers(1).DecimalPadding = True
			group.Numbers(1).Currency = False
			group.Numbers(1).SetDecimalFormatting()
		Next

	End Sub

	''' <summary>
	''' Output nests general options, the dividend options under the section name Multiplicand, base
	''' data, then an Exercises element with one child per exercise; ReadElement and ReadOptions
	''' look up the same section names, so both sides must change together.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		XmlUtilities.WriteProperties(writer, Dividend, "Multiplicand")
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		Dim exercise As AdvancedDivisionDivisorsExercise
		For Each exerciseItem As Item In Items
			' CType throws InvalidCastException if Items holds anything other than this exercise
			' type; CreateExercises only ever adds that type.
			exercise = CType(exerciseItem, AdvancedDivisionDivisorsExercise)
			writer = exercise.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Same settings sections as WriteElement without the exercises, for saving options alone.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		XmlUtilities.WriteProperties(writer, Dividend, "Multiplicand")
		writer = MyBase.WriteOptions(writer)

		Return writer
	End Function

	Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)

		If iterator Is Nothing = False Then
			XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
			XmlUtilities.ReadProperties(iterator, Dividend, "Multiplicand", "MultiplicandProperties")

			MyBase.ReadElement(iterator)

			' Only the first Exercises descendant is read; each of its child elements becomes one
			' group and each grandchild one number.
			Dim nodes As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
			nodes.MoveNext()
			nodes = nodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
			If nodes.Count > 0 Then
				Dim group As MyMath.NumberGroup
				Dim number As MyMath.Number
				Dim numbers As Xml.XPath.XPathNodeIterator
				Do While nodes.MoveNext
					group = New MyMath.NumberGroup
					numbers = nodes.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
					Do While numbers.MoveNext()
						number = New MyMath.Number
						' Attributes are read by position: the first is GeneratedValue and the
						' second DecimalPlaces, both parsed with the invariant culture; no other
						' number fields are restored here.
						numbers.Current.MoveToFirstAttribute()
						number.GeneratedValue = Long.Parse(numbers.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
						numbers.Current.MoveToNextAttribute()
						number.DecimalPlaces = Integer.Parse(numbers.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
						group.Numbers.Add(number)
						' Returns the navigator from the attribute to its element so the next
						' MoveNext steps to the following sibling.
						numbers.Current.MoveToParent()
					Loop
					' Groups are appended to NumberSet.Groups, which is not cleared here.
					NumberSet.Groups.Add(group)
				Loop
			End If
		End If

	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)

		If iterator Is Nothing = False Then
			XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
			XmlUtilities.ReadProperties(iterator, Dividend, "Multiplicand", "MultiplicandProperties")
			MyBase.ReadOptions(iterator)
		End If

	End Sub

	''' <summary>
	''' Returns True only when the item is an exercise of this type and its Edit reports a change;
	''' the answer bank entry at that exercise's index is then replaced with the new formatted
	''' solution.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If item IsNot Nothing Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				Dim exercise As AdvancedDivisionDivisorsExercise = TryCast(item, AdvancedDivisionDivisorsExercise)
				If exercise IsNot Nothing Then
					If exercise.Edit Then
						AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
						Return True
					End If
				End If
			End If
		End If
		Return False
	End Function

	Public Overrides Function Clone() As Object
		' MemberwiseClone shares reference fields with the original, so NumberSet and Dividend are
		' replaced with their own clones; editing the copy's groups or dividend settings then
		' leaves the original alone.
		Dim copy As AdvancedDivisionDivisors = CType(MyBase.MemberwiseClone(), AdvancedDivisionDivisors)
		copy = CType(MyBase.Clone(copy), AdvancedDivisionDivisors)
		copy.NumberSet = CType(NumberSet.Clone(), MyMath.NumberSet)
		copy.Dividend = CType(Dividend.Clone(), DividendProperties)
		Return copy
	End Function

#End Region


End Class
