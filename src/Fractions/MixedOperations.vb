' Generates, stores and lays out a set of fraction exercises, each pairing two mixed numbers with
' one of four operations chosen by bit flags. ExerciseSetGenerate drives the main path:
' GenerateNewData fills ValueSets with random, mostly unique fraction pairs, and UpdateValueSets
' computes each solution. CreateExercises then wraps every value set in an exercise item at the
' same index, and CreateStructure builds their layout. ValueSets and Items are kept parallel by
' index, which CreateExercises and Shuffle preserve. Saving writes settings, base data and value
' sets to XML; after ReadElement restores the value sets, SetupAfterOpen rebuilds the items and
' formats them.
Imports SysXml = System.Xml
Imports SysXPath = System.Xml.XPath
Imports VHPropertyGrid = VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports PropertyTagEnumeration = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration
Imports ItemTypeEnumeration = ZallaLor.MathResourceStudio7.Enumerations.ItemTypeEnumeration
Namespace Fractions
Public Class MixedOperations
	Inherits DocData.ExerciseSet
	''' <summary>
	''' Generated fraction pairs with their operation; after CreateExercises, index v here matches
	''' the exercise at Items(v).
	''' </summary>
	Private _valueSets As New MyCollections.TCollection(Of MixedOperationsValueSet)
	Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MixedOperationsValueSet)
		Get
			Return Me._valueSets
		End Get
	End Property
	''' <summary>
	''' Bit flags decoded by GetSelectedOperationsArray: 1 addition, 2 subtraction, 4
	''' multiplication, 8 division, combined by adding.
	''' </summary>
	Private _operations As OperationEnumerations = OperationEnumerations.Addition
	<ComponentModel.Browsable(True)>
	<VHPropertyGrid.PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")>
	Public Property Operations() As OperationEnumerations
		Get
			Return Me._operations
		End Get
		Set(ByVal value As OperationEnumerations)
			Me._operations = value
		End Set
	End Property
	''' <summary>
	''' Pipe-separated list of candidate denominators, turned into an integer array by
	''' GetRandomIntegerArray when data is generated.
	''' </summary>
	Private _denominators As String = "3|4|5|6|8"
	<ComponentModel.Browsable(True)>
	<ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
	<ComponentModel.Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))>
	Public Property Denominators() As String
		Get
			Return Me._denominators
		End Get
		Set(ByVal value As String)
			Me._denominators = value
		End Set
	End Property
	''' <summary>
	''' When True, both fractions in an exercise share one randomly drawn denominator.
	''' </summary>
	Private _commonDenominators As Boolean = True
	<ComponentModel.Browsable(True)>
	<VHPropertyGrid.PropertyValueDisplayedAs("", "")>
	Public Property CommonDenominators() As Boolean
		Get
			Return Me._commonDenominators
		End Get
		Set(ByVal value As Boolean)
			Me._commonDenominators = value
		End Set
	End Property
	''' <summary>
	''' Upper bound of the whole-number part of each mixed number, inclusive in GenerateNewData; the
	''' grid validator limits it to 0..99.
	''' </summary>
	Private _rangeHigh As Integer = 9
	<ComponentModel.Browsable(True)>
	<VHPropertyGrid.PropertyValidator(GetType(VHPropertyGrid.PropertyValidatorMinMax), 0, 99)>
	Public Property RangeHigh() As Integer
		Get
			Return Me._rangeHigh
		End Get
		Set(ByVal value As Integer)
			Me._rangeHigh = value
		End Set
	End Property
	''' <summary>
	''' Lower bound of the whole-number part; GenerateNewData passes it through CheckMinValue
	''' against RangeHigh before use.
	''' </summary>
	Private _rangeLow As Integer = 1
	<ComponentModel.Browsable(True)>
	<VHPropertyGrid.PropertyValidator(GetType(VHPropertyGrid.PropertyValidatorMinMax), 0, 99)>
	Public Property RangeLow() As Integer
		Get
			Return Me._rangeLow
		End Get
		Set(ByVal value As Integer)
			Me._rangeLow = value
		End Set
	End Property

	''' <summary>
	''' Loads the PropertyGrid with available properties.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VHPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim rootEnum As VHPropertyGrid.PropertyEnumerator = Nothing
		Dim subEnum As VHPropertyGrid.PropertyEnumerator = Nothing
		Dim intEnum As VHPropertyGrid.PropertyEnumerator = Nothing

		' Base-class rows come first, so these set-specific rows are appended under the same root
		' before GetFinalProperties adds its rows.
		rootEnum = Me.GetInitialProperties(propGrid)

		subEnum = propGrid.AppendProperty(rootEnum, 2, "Operations",
		  Me, "Operations", "")
		subEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		subEnum.Property.Value.Look = New VHPropertyGrid.PropertyCheckboxLook
		' Makes the checkbox row tall enough for one line per displayed operation, four with the
		' current attribute.
		subEnum.Property.HeightMultiplier = subEnum.Property.Value.GetDisplayedValues.Length
		subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		subEnum.Property.Comment = "Selects the operations for the activity. NOTE: If no operation is selected, the activity will default to addition."

		subEnum = propGrid.AppendProperty(rootEnum, 1, "Denominators",
		  Me, "Denominators", "")
		subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		subEnum.Property.Comment = "Sets the possible denominator values."

		subEnum = propGrid.AppendProperty(rootEnum, 2, "Common Denominators",
		  Me, "CommonDenominators", "")
		subEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		subEnum.Property.Value.Look = New VHPropertyGrid.PropertyCheckboxLook
		subEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		subEnum.Property.Comment = "Specifies whether denominators are common in each exercise."

		' The two range properties go under their own sub-category rather than directly under the
		' root.
		subEnum = propGrid.AppendSubCategory(rootEnum, 1, "Cardinal Numbers")
		intEnum = propGrid.AppendProperty(subEnum, 1, "Range High",
		  Me, "RangeHigh", "")
		intEnum.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
		intEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		intEnum = propGrid.AppendProperty(subEnum, 1, "Range Low",
		  Me, "RangeLow", "")
		intEnum.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
		intEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		Me.GetFinalProperties(propGrid)
	End Sub
#Region "  Constructors  "
	Public Sub New()
		Me.ElementName = "Fractions.MixedOperations"
		Me.Name = "Mixed Operations with Fractions"
		Me.Instructions.Text = "Calculate."
		Me.Title.Text = Me.Name
		Me.HasAnswerBank = True
	End Sub
#End Region
#Region "  Methods  "
	''' <summary>
	''' Order matters: solutions need ValueSets filled, exercises are built from those value sets,
	''' and structure is built on the exercises before the base class finishes.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		Me.GenerateNewData()
		Me.UpdateValueSets()
		Me.CreateExercises()
		Me.CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub
	''' <summary>
	''' Recomputes solutions for the existing value sets without drawing new numbers.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		Me.UpdateValueSets()
		MyBase.ExerciseSetUpdate()
	End Sub
	''' <summary>
	''' Called after loading: ReadElement has restored ValueSets, so items and their structure are
	''' rebuilt from them and then formatted with the current appearance.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		Me.CreateExercises()
		Me.CreateStructure()
		Me.RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		Me.RefreshStructure()
	End Sub
	Public Overrides Sub GenerateNewData()
		Dim mov As MixedOperationsValueSet
		Dim n1, n2, dnm1, dnm2, r1, r2, opIndex As Integer
		Dim f1 As Fraction = Nothing, f2 As Fraction = Nothing
		Dim duplicate As Boolean
		Dim selectedOperations As New ArrayList
		selectedOperations = Me.GetSelectedOperationsArray
		If selectedOperations.Count = 0 Then Exit Sub
		Dim currentOperation As String = String.Empty
		Dim a() As Integer = Utilities.GetRandomIntegerArray(Me.Denominators, 200)
		Dim r1min As Integer = Me.RangeLow
		Dim r1max As Integer = Me.RangeHigh
		r1min = Utilities.CheckMinValue(r1min, r1max)
		' Clearing before the loop means the duplicate search over indexes 0..p-1 sees only value
		' sets from this run.
		Me.ValueSets.Clear()
		Me.DuplicateCount = 0
		' Each exercise gets up to 1001 attempts; a unique combination is added at once, and on
		' attempt 1000 a duplicate is accepted and counted so the set still reaches
		' NumberOfExercises entries.
		For p As Integer = 0 To Me.NumberOfExercises - 1
			Dim loopCount As Integer = 0
			Do
				opIndex = Utilities.GetRandomInteger(0, selectedOperations.Count)
				currentOperation = selectedOperations(opIndex).ToString()
				Select Case currentOperation
					Case "addition", "multiplication", "division"
						' Random.Next excludes its upper bound, hence the +1: with RangeLow 1 and
						' RangeHigh 9 the whole part is 1..9.
						r1 = My.Forms.FormWorkspace.MyRandom.Next(r1min, r1max + 1)
						r2 = My.Forms.FormWorkspace.MyRandom.Next(r1min, r1max + 1)
						dnm1 = a(Utilities.GetRandomCounter200)
						If Me.CommonDenominators = False Then
							dnm2 = a(Utilities.GetRandomCounter200)
						Else
							dnm2 = dnm1
						End If
						' A numerator from 1 to the denominator minus 1 keeps the fractional part
						' proper; a denominator of 4 gives 1, 2 or 3.
						n1 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm1)
						n2 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm2)
						f1 = New Fraction(n1, dnm1, r1)
						f2 = New Fraction(n2, dnm2, r2)
					Case "subtraction"
						' For subtraction the second whole part is drawn below RangeHigh and the
						' first from r2 up to RangeHigh, so r1 >= r2; a range of 1..9 gives r2 in
						' 1..8 and r1 in r2..9.
						r2 = My.Forms.FormWorkspace.MyRandom.Next(r1min, r1max)
						Dim r1count As Integer = 0
						' If r1 equals r2, one more draw is taken, and then whatever value r1 has
						' is kept.
						Do
							r1 = My.Forms.FormWorkspace.MyRandom.Next(r2, r1max + 1)
							If r1 <> r2 Then Exit Do
							r1count += 1
							If r1count > 1 Then Exit Do
						Loop
						Dim d2count As Integer = 0
						' Redraws denominators and numerators until the first fraction is larger
						' than the second, so the difference is positive; after 201 failed tries
						' the last pair is kept.
						Do
							dnm1 = a(Utilities.GetRandomCounter200)
							If Me.CommonDenominators = False Then
								dnm2 = a(Utilities.GetRandomCounter200)
							Else
								dnm2 = dnm1
							End If
							' With equal whole parts and common denominators, n1 is forced above
							' n2; denominator 5 gives n2 in 1..3 and n1 from n2+1 to 4.
							If r1 = r2 Then
								If Me.CommonDenominators Then
									' A denominator of 2 allows only numerator 1, so both
									' fractions come out equal here and the f2 < f1 test sends the
									' loop round again.
									If dnm2 = 2 Then
										n1 = 1
										n2 = 1
									Else
										n2 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm2 - 1)
										n1 = My.Forms.FormWorkspace.MyRandom.Next(n2 + 1, dnm1)
									End If
								Else
									n1 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm1)
									n2 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm2)
								End If
							Else
								' Here r1 > r2, and each fractional part is below 1, so f1 exceeds
								' f2 whatever numerators are drawn.
								If Me.CommonDenominators Then
									If dnm2 = 2 Then
										n1 = 1
										n2 = 1
									Else
										n1 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm2 - 1)
										n2 = My.Forms.FormWorkspace.MyRandom.Next(n1 + 1, dnm1)
									End If
								Else
									n1 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm1)
									n2 = My.Forms.FormWorkspace.MyRandom.Next(1, dnm2)
								End If
							End If
							f1 = New Fraction(n1, dnm1, r1)
							f2 = New Fraction(n2, dnm2, r2)
							If f2 < f1 Then Exit Do
							d2count += 1
							If d2count > 200 Then Exit Do
						Loop
				End Select
				'Search for current combination in value set.
				For q As Integer = 0 To p - 1
					If f1 = Me.ValueSets(q).Fraction1 And f2 = Me.ValueSets(q).Fraction2 And currentOperation = Me.ValueSets(q).Operation Then
						duplicate = True
						Exit For
					Else
						duplicate = False
					End If
				Next
				'Verify uniqueness of combination.
				If duplicate = False Then
					mov = New MixedOperationsValueSet
					mov.Fraction1 = f1
					mov.Fraction2 = f2
					mov.Operation = currentOperation
					Me.ValueSets.Add(mov)
					Exit Do
				Else
					If loopCount = 1000 Then
						mov = New MixedOperationsValueSet
						mov.Fraction1 = f1
						mov.Fraction2 = f2
						mov.Operation = currentOperation
						Me.ValueSets.Add(mov)
						Me.DuplicateCount += 1
					End If
				End If
				loopCount += 1
			Loop Until loopCount > 1000
		Next
		'Turn on Show Duplicate option if duplicates detected.
		If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
	End Sub
	''' <summary>
	''' Returns ArrayList of selected operations.
	''' </summary>
	Private Function GetSelectedOperationsArray() As ArrayList
		' Each Select Case tests one bit of Operations by listing every value from 0 to 15 that
		' has that bit set; 5 yields addition and multiplication, and 0 falls back to addition.
		Dim selectedOperations As New ArrayList
		Select Case CInt(Me.Operations)
			Case 1, 3, 5, 7, 9, 11, 13, 15
				selectedOperations.Add("addition")
		End Select
		Select Case CInt(Me.Operations)
			Case 2, 3, 6, 7, 10, 11, 14, 15
				selectedOperations.Add("subtraction")
		End Select
		Select Case CInt(Me.Operations)
			Case 4, 5, 6, 7, 12, 13, 14, 15
				selectedOperations.Add("multiplication")
		End Select
		Select Case CInt(Me.Operations)
			Case 8, 9, 10, 11, 12, 13, 14, 15
				selectedOperations.Add("division")
		End Select
		If selectedOperations.Count = 0 Then selectedOperations.Add("addition")
		Return selectedOperations
	End Function
	''' <summary>
	''' Updates solutions in each value set.
	''' </summary>
	Private Sub UpdateValueSets()
		For Each valueSet As MixedOperationsValueSet In Me.ValueSets
			' Each value set computes its own solution from its fractions and operation.
			valueSet.CalculateSolution()
		Next
	End Sub
	''' <summary>
	''' Creates exercises (used in both Generate and Open methods).
	''' </summary>
	Public Sub CreateExercises()
		Dim v As Integer
		Dim ex As MixedOperationsExercise
		' Items are rebuilt from scratch so that item v wraps ValueSets(v) and carries v as
		' ExerciseIndex, which EditItem uses to address the answer bank.
		Me.Items.Clear()
		For v = 0 To Me.ValueSets.Count - 1
			ex = New MixedOperationsExercise(Me.ValueSets(v))
			ex.ExerciseIndex = v
			Me.Items.Add(ex)
		Next
	End Sub
	''' <summary>
	''' Creates Exercise structures.
	''' </summary>
	Private Sub CreateStructure()
		Dim exercise As Items.Exercise
		For Each exercise In Me.Items
			exercise.CreateStructure()
		Next
	End Sub
	''' <summary>
	''' Refreshes Exercise structures.
	''' </summary>
	Private Sub RefreshStructure()
		Dim exercise As MixedOperationsExercise
		Dim f As Drawing.Font = Me.Appearance.MyFont
		' The secondary font is 70% of the main size, so 20 pt gives 14 pt; it is created here and
		' disposed at the end, while the main font is not disposed here.
		Dim size As Single = CSng(f.Size * 0.7)
		Dim fsub As New Drawing.Font(f.FontFamily, size, f.Style)

		For Each exercise In Me.Items
			exercise.RefreshStructureFormat(f, fsub, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
			exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next

		' Runs between formatting and CalculateDimensions, so each exercise has its shared
		' answer-line width set before its dimensions are computed.
		Me.SetAnswerLines()

		For Each exercise In Me.Items
			exercise.CalculateDimensions()
		Next

		fsub.Dispose()
	End Sub
	Private Sub SetAnswerLines()
		Dim exercise As Items.Exercise
		Dim maxWidth As Integer
		' Two passes: first find the widest answer label, then give every exercise that width so
		' the answer lines align. Labels of 40, 55 and 30 give 55 to all; with no items the width
		' stays 0.
		For Each exercise In Me.Items
			Dim width As Integer = exercise.AcquireAnswerLabelWidth
			If width > maxWidth Then maxWidth = width
		Next
		For Each exercise In Me.Items
			exercise.AnswerLineWidth = maxWidth
			exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
		Next
	End Sub
	Public Overrides Sub Shuffle()
		Dim newValueSets As New MyCollections.TCollection(Of MixedOperationsValueSet)
		Dim newItems As New Items.ItemCollection
		' One scrambled index list drives both collections, so after shuffling ValueSets(i) still
		' matches Items(i).
		Dim newIndices As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		For v As Integer = 0 To Me.ValueSets.Count - 1
			newValueSets.Add(Me.ValueSets(newIndices(v)))
			newItems.Add(Me.Items(newIndices(v)))
		Next
		' The originals are emptied and refilled rather than replaced, so the same collection
		' objects are kept.
		Me.ValueSets.Clear()
		Me.Items.Clear()
		For Each mov As MixedOperationsValueSet In newValueSets
			Me.ValueSets.Add(mov)
		Next
		For Each exercise As Items.Exercise In newItems
			Me.Items.Add(exercise)
		Next
	End Sub
	Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' Layout: the set element holds the General properties, then the base data, then a
		' ValueSets element with one child per value set; ReadElement reads the same parts back.
		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each mov As MixedOperationsValueSet In Me.ValueSets
			writer = mov.WriteXml(writer)
		Next
		writer.WriteEndElement() '___ValueSets
		writer.WriteEndElement() '___Set
		Return writer
	End Function
	Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' Writes only the settings and the base options, with no generated value sets.
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function
	Public Overrides Sub ReadElement(ByVal iterator As SysXPath.XPathNodeIterator)
		If iterator Is Nothing Then Return

		Dim iInner As SysXPath.XPathNodeIterator
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		' Takes the first ValueSets element below the current node; each of its child elements
		' becomes one value set, read from that child's own elements and added to ValueSets. Items
		' are built from them later by SetupAfterOpen.
		iInner = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		iInner.MoveNext()
		iInner = iInner.Current.SelectChildren(SysXPath.XPathNodeType.Element)
		If iInner.Count > 0 Then
			Dim mov As MixedOperationsValueSet
			Do While iInner.MoveNext
				Dim iInnerValueSet As SysXPath.XPathNodeIterator
				mov = New MixedOperationsValueSet
				iInnerValueSet = iInner.Current.SelectChildren(SysXPath.XPathNodeType.Element)
				mov.ReadXml(iInnerValueSet)
				Me.ValueSets.Add(mov)
			Loop
		End If
	End Sub
	Public Overrides Sub ReadOptions(ByVal iterator As SysXPath.XPathNodeIterator)
		If iterator Is Nothing Then Return

		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		' Returns True only when the item is a mixed-operations exercise and its Edit returns
		' True; the answer bank entry at that exercise's index then gets the new solution text.
		If item IsNot Nothing Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				Dim e As MixedOperationsExercise = TryCast(item, MixedOperationsExercise)
				If e IsNot Nothing Then
					If e.Edit() Then
						Me.AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.AcquireStringSolution)
						Return True
					End If
				End If
			End If
		End If
		Return False
	End Function
	Public Overrides Function Clone() As Object
		' MemberwiseClone copies the _valueSets reference, so the copy is given the result of
		' ValueSets.Clone instead before the base class finishes cloning.
		Dim copy As MixedOperations = CType(Me.MemberwiseClone, MixedOperations)
		copy._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of MixedOperationsValueSet))
		copy = CType(MyBase.Clone(copy), MixedOperations)
		Return copy
	End Function
#End Region
End Class
End Namespace
