' Builds a worksheet of conversion exercises between fractions and decimals. ExerciseSetGenerate
' draws random fractions from the configured denominators into myFractions. Each fraction is
' wrapped in a FractionsDecimalsValueSet that fixes its direction and rounding and computes its
' solution, and one FractionsDecimalsExercise is then built per value set along with its graphic.
' Only the value sets and the browsable options go to and from XML, and after opening,
' SetupAfterOpen rebuilds the exercises and their layout from the loaded value sets. Shuffle
' reorders value sets and exercises with one shared permutation, so they stay paired by position.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath.Arithmetic
Imports ZallaLor.MathResourceStudio7.TextLabels
Imports ZallaLor.MathResourceStudio7.Items
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Properties.Editors

Namespace Fractions

	Public Class FractionsDecimals
		Inherits ExerciseSet

		''' <summary>
		''' Working list filled by GenerateNewData and read by CreateValueSets. It is not
		''' serialized, so the XML holds only the value sets built from it.
		''' </summary>
		Private myFractions As New TCollection(Of Fraction)

		''' <summary>
		''' Holds one value set per exercise, in exercise order. CreateExercises builds Items from
		''' this list by index, and WriteElement and ReadElement persist it.
		''' </summary>
		Private _valueSets As New TCollection(Of FractionsDecimalsValueSet)
		Public ReadOnly Property ValueSets() As TCollection(Of FractionsDecimalsValueSet)
			Get
				Return _valueSets
			End Get
		End Property

		Private _conversion As ConversionType = ConversionType.FractionToDecimal
		<ComponentModel.Browsable(True)>
		<PropertyValueDisplayedAs("Fraction to Decimal", "Decimal to Fraction", "Mixed")>
		Public Property Conversion() As ConversionType
			Get
				Return _conversion
			End Get
			Set(ByVal Value As ConversionType)
				_conversion = Value
			End Set
		End Property

		''' <summary>
		''' Pipe-separated candidate denominators, handed to Utilities.GetRandomIntegerArray when
		''' data is generated.
		''' </summary>
		Private _denominators As String = "3|4|5|6|8"
		<ComponentModel.Browsable(True)>
		<ComponentModel.TypeConverter(GetType(ConverterGeneric))>
		<ComponentModel.Editor(GetType(EditorDenominators), GetType(Drawing.Design.UITypeEditor))>
		Public Property Denominators() As String
			Get
				Return _denominators
			End Get
			Set(ByVal Value As String)
				_denominators = Value
			End Set
		End Property

		''' <summary>
		''' Read only when Conversion is DecimalToFraction. In Mixed mode the generated fractions
		''' are left exactly as drawn.
		''' </summary>
		Private _lowestTerms As Boolean
		<ComponentModel.Browsable(True)>
		<PropertyValueDisplayedAs("", "")>
		Public Property LowestTerms() As Boolean
			Get
				Return _lowestTerms
			End Get
			Set(ByVal Value As Boolean)
				_lowestTerms = Value
			End Set
		End Property

		Private _roundDecimal As DecimalRoundingShortEnumeration = DecimalRoundingShortEnumeration.RoundTo3
		<ComponentModel.Browsable(True)>
		<PropertyValueDisplayedAs("2 Decimal Places", "3 Decimal Places", "4 Decimal Places")>
		Public Property RoundDecimal() As DecimalRoundingShortEnumeration
			Get
				Return _roundDecimal
			End Get
			Set(ByVal Value As DecimalRoundingShortEnumeration)
				_roundDecimal = Value
			End Set
		End Property

		''' <summary>
		''' When False, the whole-number part of every generated fraction is 0. When True, it is
		''' drawn from RangeLow to RangeHigh inclusive.
		''' </summary>
		Private _includeCardinal As Boolean
		<ComponentModel.Browsable(True)>
		<PropertyValueDisplayedAs("", "")>
		Public Property IncludeCardinal() As Boolean
			Get
				Return _includeCardinal
			End Get
			Set(ByVal Value As Boolean)
				_includeCardinal = Value
			End Set
		End Property

		Private _rangeHigh As Integer = 9
		<ComponentModel.Browsable(True)>
		<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
		Public Property RangeHigh() As Integer
			Get
				Return _rangeHigh
			End Get
			Set(ByVal Value As Integer)
				_rangeHigh = Value
			End Set
		End Property

		Private _rangeLow As Integer = 1
		<ComponentModel.Browsable(True)>
		<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
		Public Property RangeLow() As Integer
			Get
				Return _rangeLow
			End Get
			Set(ByVal Value As Integer)
				_rangeLow = Value
			End Set
		End Property

		Public Overrides Sub GetProperties(propGrid As PropertyGrid)
			If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

			Dim r As PropertyEnumerator = Nothing
			Dim S As PropertyEnumerator = Nothing
			Dim C As PropertyEnumerator = Nothing
			r = GetInitialProperties(propGrid)

			' Radio-button rows get a height multiplier equal to the count of displayed values, so
			' every option shows on its own line.
			S = propGrid.AppendProperty(r, 3, "Conversion", Me, "Conversion", "")
			S.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			S.Property.Value.Look = New PropertyRadioButtonLook()
			S.Property.HeightMultiplier = S.Property.Value.GetDisplayedValues.Length
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			S.Property.Comment = "Sets the conversion type."

			S = propGrid.AppendProperty(r, 1, "Denominators", Me, "Denominators", "")
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			S.Property.Comment = "Sets the possible denominator values."

			S = propGrid.AppendProperty(r, 2, "Answers in Lowest Terms", Me, "LowestTerms", "")
			S.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			S.Property.Value.Look = New PropertyCheckboxLook()
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			S.Property.Comment = "Specifies whether answers are in lowest terms when converting from decimals to fractions. Has no effect when task is converting fractions to decimals."

			S = propGrid.AppendProperty(r, 3, "Round Decimal Answers", Me, "RoundDecimal", "")
			S.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			S.Property.Value.Look = New PropertyRadioButtonLook()
			S.Property.HeightMultiplier = S.Property.Value.GetDisplayedValues.Length
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			S.Property.Comment = "Rounds decimal answers to the selected decimal place."

			' The cardinal options sit in their own subcategory, and the range properties are used
			' only when IncludeCardinal is True.
			C = propGrid.AppendSubCategory(r, 1, "Cardinal Numbers")

			S = propGrid.AppendProperty(C, 2, "Include Cardinal Numbers", Me, "IncludeCardinal", "")
			S.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			S.Property.Value.Look = New PropertyCheckboxLook()
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			S.Property.Comment = "Specifies whether cardinal (whole) numbers are included in the questions."

			S = propGrid.AppendProperty(C, 1, "Range High", Me, "RangeHigh", "")
			S.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			S = propGrid.AppendProperty(C, 1, "Range Low", Me, "RangeLow", "")
			S.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
			S.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			GetFinalProperties(propGrid)
		End Sub


		Public Sub New()
			MyBase.New()
			ElementName = "Fractions.FractionsDecimals"
			Name = "Fractions and Decimals"
			Instructions.Text = "Convert."
			Title.Text = Name
			HasAnswerBank = True
		End Sub

		''' <summary>
		''' Order matters because each step reads what the previous one produced: fractions, then
		''' value sets, then exercises, then their graphics, before the base class completes
		''' generation.
		''' </summary>
		Overrides Sub ExerciseSetGenerate()
			GenerateNewData()
			CreateValueSets()
			CreateExercises()
			CreateStructure()

			MyBase.ExerciseSetGenerate()
		End Sub

		''' <summary>
		''' No new data is generated here. Exercises are rebuilt from the value sets loaded by
		''' ReadElement and formatted before the base setup receives the width.
		''' </summary>
		Public Overrides Sub SetupAfterOpen(width As Integer)
			CreateExercises()
			CreateStructure()
			RefreshStructure()
			MyBase.SetupAfterOpen(width)
		End Sub

		Public Overrides Sub Refresh()
			MyBase.Refresh()
			RefreshStructure()
		End Sub

		Overrides Sub GenerateNewData()

			Dim iBottom, iTop, iCardinal As Integer
			Dim lowLimit As Integer = RangeLow
			Dim highLimit As Integer = RangeHigh
			Dim tmpFraction As Fraction

			' The low limit is passed through Utilities.CheckMinValue together with the high limit
			' before it serves as the lower bound for Random.Next.
			lowLimit = Utilities.CheckMinValue(lowLimit, highLimit)

			Dim denoms() As Integer = Utilities.GetRandomIntegerArray(Denominators, 200)

			myFractions.Clear()
			DuplicateCount = 0

			' Each exercise gets up to 1001 attempts (j from 0 to 1000) to find a fraction unequal
			' to every earlier one. The last attempt is kept even if it repeats, and it is counted
			' in DuplicateCount.
			For i As Integer = 0 To NumberOfExercises - 1
				For j As Integer = 0 To 1000

					'get the fraction
					iBottom = denoms(Utilities.GetRandomCounter200())

					If Conversion = ConversionType.FractionToDecimal Then
						' Random.Next excludes its upper bound, so the numerator runs from 1 to
						' one less than the denominator. With denominator 8, iTop is 1 to 7.
						iTop = My.Forms.FormWorkspace.MyRandom.Next(1, iBottom)
					Else
						iTop = My.Forms.FormWorkspace.MyRandom.Next(1, iBottom)
					End If

					'get a random cardinal number
					If IncludeCardinal Then
						' Adding 1 makes RangeHigh inclusive: with the defaults of 1 and 9, the
						' whole part is 1 to 9.
						iCardinal = My.Forms.FormWorkspace.MyRandom.Next(lowLimit, highLimit + 1)
					Else
						iCardinal = 0
					End If

					tmpFraction = New Fraction(iTop, iBottom, iCardinal)

					If Conversion = ConversionType.DecimalToFraction Then
						If LowestTerms Then
							' Normalization runs before the duplicate test, so candidates are
							' compared in their normalized form.
							tmpFraction.Normalize(True)
						End If
					End If

					Dim bUnique As Boolean
					Dim tmpFrac As Fraction
					' bUnique is set True when the candidate equals one of the i fractions already
					' stored, and the scan stops there. It is False when nothing matches. For the
					' first exercise the loop body does not run, so the first candidate is
					' accepted.
					For k As Integer = 0 To i - 1
						tmpFrac = myFractions.Item(k)
						If tmpFraction = tmpFrac Then
							bUnique = True
							Exit For
						Else
							bUnique = False
						End If
					Next

					' A candidate with no match is stored and ends the retries for this exercise.
					If Not bUnique Then
						myFractions.Add(tmpFraction)
						Exit For
					ElseIf j = 1000 Then
						myFractions.Add(tmpFraction)
						DuplicateCount += 1
					End If
				Next
			Next

			' This method only ever switches ShowDuplicates on; it never sets it back to False.
			If DuplicateCount > 0 Then
				ShowDuplicates = True
			End If
		End Sub

		Private Sub CreateValueSets()

			ValueSets.Clear()
			Dim tmpVS As FractionsDecimalsValueSet

			For Each tmpFraction As Fraction In myFractions
				tmpVS = New FractionsDecimalsValueSet
				tmpVS.Fraction = tmpFraction

				Select Case Conversion
					Case ConversionType.FractionToDecimal
						tmpVS.FractionToDecimal = True
					Case ConversionType.DecimalToFraction
						tmpVS.FractionToDecimal = False
					Case ConversionType.Mixed
						' Next(2) returns 0 or 1, so each mixed question goes fraction-to-decimal
						' when it returns 1, about half the time, independently of the others.
						tmpVS.FractionToDecimal = (My.Forms.FormWorkspace.MyRandom.Next(2) <> 0)
				End Select

				tmpVS.RoundDecimalAnswers = RoundDecimal
				' CalculateSolution runs after both the direction and the rounding are assigned,
				' so the solution reflects both.
				tmpVS.CalculateSolution()

				ValueSets.Add(tmpVS)
			Next
		End Sub

		Public Sub CreateExercises()
			Me.Items.Clear()
			Dim iCount As Integer
			Dim tmpEx As FractionsDecimalsExercise

			For iCount = 0 To ValueSets.Count - 1
				tmpEx = New FractionsDecimalsExercise(ValueSets.Item(iCount))
				' ExerciseIndex records the position in ValueSets, and EditItem uses it to update
				' the matching answer bank entry.
				tmpEx.ExerciseIndex = iCount
				Me.Items.Add(tmpEx)
			Next
		End Sub


		Private Sub CreateStructure()
			' create the exercise graphic
			For Each exercise As Exercise In Me.Items
				exercise.CreateStructure()
			Next
		End Sub


		Private Sub RefreshStructure()
			Dim tmpFont As Font = Appearance.MyFont
			' The script font is 70% of the exercise font, in the same family and style: a 12 pt
			' font gives 8.4 pt.
			Dim sngSize As Single = CSng(tmpFont.Size * 0.7)
			Dim scriptFont As New Font(tmpFont.FontFamily, sngSize, tmpFont.Style)

			' set the font for all the exercises in the set
			For Each tmpEx As FractionsDecimalsExercise In Me.Items
				tmpEx.RefreshStructureFormat(tmpFont, scriptFont, Appearance.MyColor, Appearance.MyKeyColor)
				tmpEx.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
			Next

			' set the lines in all exercises to match those of the longest exercise.
			SetAnswerLines()

			' calculate all the dimensions
			For Each tmpEx As FractionsDecimalsExercise In Me.Items
				' Dimensions are calculated only after SetAnswerLines has given every exercise the
				' shared answer line width.
				tmpEx.CalculateDimensions()
			Next

			' The script font is created anew on each refresh and disposed of once every exercise
			' has been formatted with it.
			scriptFont.Dispose()

		End Sub

		Private Sub SetAnswerLines()
			Dim tmpEx As Exercise
			Dim Max As Integer
			Dim temp As Integer

			' get the longest exercise in the set and set Max to its width
			For Each tmpEx In Me.Items
				' Max starts at 0, so with no items nothing is widened. Otherwise every exercise
				' takes the widest answer label: widths of 40, 65 and 50 give 65 for all three.
				temp = tmpEx.AcquireAnswerLabelWidth
				If temp > Max Then Max = temp
			Next

			' make all exercises in the set the width of the longest.
			For Each tmpEx In Me.Items
				tmpEx.AnswerLineWidth = Max
				tmpEx.SetAnswerLineOptions(Appearance.AnswerLines)
			Next

		End Sub

		Public Overrides Sub Shuffle()
			Dim tmpList As New TCollection(Of FractionsDecimalsValueSet)
			Dim tmpItems As New ItemCollection
			' One scrambled index list drives both collections, so the value set at position i
			' still backs the exercise at position i after shuffling.
			Dim tmpNumbers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

			For i As Integer = 0 To ValueSets.Count - 1
				tmpList.Add(ValueSets(tmpNumbers.Item(i)))
				tmpItems.Add(Items(tmpNumbers(i)))
			Next

			' The reordered copies are collected first because the originals are cleared before
			' being refilled.
			ValueSets.Clear()
			Items.Clear()

			For Each VS As FractionsDecimalsValueSet In tmpList
				ValueSets.Add(VS)
			Next

			For Each item As Exercise In tmpItems
				Items.Add(item)
			Next
		End Sub

		Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			' The element wraps the general properties, then the base class content, then a
			' ValueSets container with one child per value set. ReadElement expects this layout.
			writer.WriteStartElement(ElementName, "http://www.zallalor.com")

			writer = XmlUtilities.WriteProperties(writer, Me, "General")

			writer = MyBase.WriteElement(writer)

			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

			For Each item As FractionsDecimalsValueSet In ValueSets
				writer = item.WriteXml(writer)
			Next

			writer.WriteEndElement()

			writer.WriteEndElement()

			Return writer
		End Function

		Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")
			' Writes the general options and the base options without any value sets.
			writer = XmlUtilities.WriteProperties(writer, Me, "General")

			writer = MyBase.WriteOptions(writer)

			Return writer
		End Function

		Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
			Dim descendantIterator, tmpIterator As XPathNodeIterator
			Dim tmpValueSet As FractionsDecimalsValueSet

			If Not iterator Is Nothing Then
				XmlUtilities.ReadProperties(iterator, Me, "General", False)

				MyBase.ReadElement(iterator)

				' Only the first ValueSets descendant is read. Each of its child elements becomes
				' one value set, and that element's own children are handed to ReadXml. Loaded
				' sets are appended to ValueSets.
				descendantIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
				descendantIterator.MoveNext()

				descendantIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
				If descendantIterator.Count > 0 Then

					While descendantIterator.MoveNext()
						tmpValueSet = New FractionsDecimalsValueSet
						tmpIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)

						tmpValueSet.ReadXml(tmpIterator)

						ValueSets.Add(tmpValueSet)
					End While
				End If
			End If
		End Sub

		Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
			If Not iterator Is Nothing Then
				XmlUtilities.ReadProperties(iterator, Me, "General", False)

				MyBase.ReadOptions(iterator)
			End If
		End Sub

		Public Overrides Function EditItem(item As Item) As Boolean
			Dim tmpExercise As FractionsDecimalsExercise
			If Not item Is Nothing Then
				If item.ItemType = ItemTypeEnumeration.Exercise Then
					' Only exercises of this set's own type are edited. A null item, any other
					' item, or an edit that returns False makes the method return False.
					tmpExercise = TryCast(item, FractionsDecimalsExercise)
					If Not tmpExercise Is Nothing Then
						If tmpExercise.Edit() Then
							' After a successful edit, the answer bank entry at the exercise's
							' index receives its new solution string.
							AnswerBank.ChangeAnswerBank(tmpExercise.ExerciseIndex, tmpExercise.AcquireStringSolution())
							Return True
						End If
					End If
				End If
			End If

			Return False
		End Function

		Overrides Function Clone() As Object
			' MemberwiseClone copies field references, so the value set collection is replaced
			' with its own clone before the base Clone overload finishes the copy.
			Dim clonedItem As FractionsDecimals = CType(MemberwiseClone(), FractionsDecimals)

			clonedItem._valueSets = CType(ValueSets.Clone, TCollection(Of FractionsDecimalsValueSet))

			clonedItem = CType(Clone(clonedItem), FractionsDecimals)

			Return clonedItem
		End Function

	End Class
End Namespace
