' Builds and maintains a set of circle-drill division exercises, each pairing one target number
' with a ring of ten generated numbers. ExerciseSetGenerate runs the full pipeline.
' GenerateNewData fills ValueSets from the target and ring settings, SetSolutions marks each value
' set as division and has it compute its answers, CreateExercises wraps each value set in an
' exercise item, and CreateStructure builds each item. After a file is read, SetupAfterOpen
' replays the same steps without generating data, then applies appearance. ValueSets and the
' inherited Items list stay in the same order, index for index, and Shuffle keeps that pairing.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills
	Public Class CircleDrillDivision : Inherits ExerciseSet

#Region "Variables"

#Region "Data"

		''' <summary>
		''' Holds one value set per drill, with its target and ring numbers. WriteElement persists
		''' this collection, while the exercise items are rebuilt from it.
		''' </summary>
		Private _valueSets As TCollection(Of CircleDrillValueSet)

#End Region

#Region "Properties"

#Region "General"

		''' <summary>
		''' When True, GenerateNewData keeps the existing targets and only draws targets for any
		''' extra exercises. Ring numbers are still regenerated for every drill.
		''' </summary>
		Private _lockEdit As Boolean

		''' <summary>
		''' The setters do not enforce low &lt;= high. GenerateNewData passes each low/high pair
		''' through Utilities.CheckMinValue before drawing.
		''' </summary>
		Private _targetRangeHigh As Integer

		Private _targetRangeLow As Integer

		Private _targetDistribution As DistributionEnumeration

		''' <summary>
		''' Decimal places are held as text and handed to Utilities.AcquireDecimalMultipliers. The
		''' constructor stores "0".
		''' </summary>
		Private _targetDecimals As String



		Private _rangeHigh As Integer

		Private _rangeLow As Integer

		Private _distribution As DistributionEnumeration

		Private _decimals As String

		''' <summary>
		''' RefreshStructure passes this value to every exercise. The grid validator limits it to
		''' 100 through 700.
		''' </summary>
		Private _circleDrillDisplaySize As Integer

#End Region

#End Region

#End Region

#Region "Properties"

#Region "Data"

		''' <summary>
		''' The property is read-only, so callers change the collection's contents but never replace
		''' it. Clone is the only place that swaps the backing field.
		''' </summary>
		Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
			Get
				Return _valueSets
			End Get
		End Property

#End Region

#Region "General"

		<Browsable(True)> <PropertyValueDisplayedAs("", "")> _
		Public Property LockEdit() As Boolean
			Get
				Return _lockEdit
			End Get
			Set(ByVal value As Boolean)
				_lockEdit = value
			End Set
		End Property

#Region "Target"

		<Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
		Public Property TargetRangeHigh() As Integer
			Get
				Return _targetRangeHigh
			End Get
			Set(ByVal value As Integer)
				_targetRangeHigh = value
			End Set
		End Property

		<Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
		Public Property TargetRangeLow() As Integer
			Get
				Return _targetRangeLow
			End Get
			Set(ByVal value As Integer)
				_targetRangeLow = value
			End Set
		End Property

		<Browsable(True)> <PropertyValueDisplayedAs("Normal", "Balanced")> _
		Public Property TargetDistribution() As DistributionEnumeration
			Get
				Return _targetDistribution
			End Get
			Set(ByVal value As DistributionEnumeration)
				_targetDistribution = value
			End Set
		End Property

		<Browsable(True)> <TypeConverter(GetType(ConverterGeneric))> <Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
		Public Property TargetDecimals() As String
			Get
				Return _targetDecimals
			End Get
			Set(ByVal value As String)
				_targetDecimals = value
			End Set
		End Property

#End Region

#Region "Ring Numbers"

		<Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
		Public Property RangeHigh() As Integer
			Get
				Return _rangeHigh
			End Get
			Set(ByVal value As Integer)
				_rangeHigh = value
			End Set
		End Property

		<Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)> _
		Public Property RangeLow() As Integer
			Get
				Return _rangeLow
			End Get
			Set(ByVal value As Integer)
				_rangeLow = value
			End Set
		End Property

		<Browsable(True)> <PropertyValueDisplayedAs("Normal", "Balanced")> _
		Public Property Distribution() As DistributionEnumeration
			Get
				Return _distribution
			End Get
			Set(ByVal value As DistributionEnumeration)
				_distribution = value
			End Set
		End Property

		<Browsable(True)> <TypeConverter(GetType(ConverterGeneric))> <Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
		Public Property Decimals() As String
			Get
				Return _decimals
			End Get
			Set(ByVal value As String)
				_decimals = value
			End Set
		End Property

#End Region

		<Browsable(True)> <PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)> _
		Public Property CircleDrillDisplaySize() As Integer
			Get
				Return _circleDrillDisplaySize
			End Get
			Set(ByVal value As Integer)
				_circleDrillDisplaySize = value
			End Set
		End Property

#End Region

#End Region

#Region "Methods"

		''' <summary>
		''' Lays out the property grid in this order: inherited entries, a diameter entry, a Target
		''' Number subcategory, a Ring Numbers subcategory, then the inherited closing entries.
		''' Every range, distribution and decimals entry is tagged ExerciseSetGenerate. The diameter
		''' is tagged Refresh, and Locked carries no tag.
		''' </summary>
		Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
			If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

			Dim item As PropertyEnumerator = Nothing
			Dim subCatItem As PropertyEnumerator = Nothing
			Dim prop As PropertyEnumerator = Nothing

			item = GetInitialProperties(propGrid)

			' Builds the shared range text, formatted with the current culture's group separator
			' to match the -9999/9999 validators. For example, under en-US it reads "-9,999 to
			' 9,999".
			Dim rv As String = (-9999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", CultureInfo.CurrentCulture)

			subCatItem = propGrid.AppendProperty(item, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
			subCatItem.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
			subCatItem.Property.Tag = PropertyTagEnumeration.Refresh
			subCatItem.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

			subCatItem = propGrid.AppendSubCategory(item, 1, "Target Number")
			prop = propGrid.AppendProperty(subCatItem, 2, "Locked", Me, "LockEdit", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			prop.Property.Value.Look = New PropertyCheckboxLook()
			prop.Property.Comment = "Lock the target numbers at their current values. If locked, generating new values or changes to range or distribution will have no effect on the target numbers."

			prop = propGrid.AppendProperty(subCatItem, 1, "Range High", Me, "TargetRangeHigh", "")
			prop.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & rv
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(subCatItem, 1, "Range Low", Me, "TargetRangeLow", "")
			prop.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & rv
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(subCatItem, 3, "Distribution", Me, "TargetDistribution", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			prop.Property.Value.Look = New PropertyRadioButtonLook()
			' Sizes the row with one line per displayed value. That gives two lines here, for
			' Normal and Balanced.
			prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
			prop.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(subCatItem, 8001, "Decimals", Me, "TargetDecimals", "")
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			prop.Property.Comment = "Sets the number of decimal places in the target number."

			subCatItem = propGrid.AppendSubCategory(item, 1, "Ring Numbers")

			prop = propGrid.AppendProperty(subCatItem, 1, "Range High", Me, "RangeHigh", "")
			prop.Property.Comment = "Sets the high end of the value range. Valid range: " & rv
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(subCatItem, 1, "Range Low", Me, "RangeLow", "")
			prop.Property.Comment = "Sets the low end of the value range. Valid range: " & rv
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(subCatItem, 3, "Distribution", Me, "Distribution", "")
			prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
			prop.Property.Value.Look = New PropertyRadioButtonLook()
			prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
			prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

			prop = propGrid.AppendProperty(subCatItem, 8001, "Decimals", Me, "Decimals", "")
			prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			prop.Property.Comment = "Sets the number of decimal places in each number."

			GetFinalProperties(propGrid)
		End Sub

#Region "Constructors"

		''' <summary>
		''' The defaults give targets and ring numbers a balanced 1 to 10 range with no decimals,
		''' two exercises and a 300 diameter. ValueSets starts empty until data is generated or
		''' read.
		''' </summary>
		Public Sub New()
			_valueSets = New TCollection(Of CircleDrillValueSet)

			_targetRangeHigh = 10
			_targetRangeLow = 1
			_targetDistribution = DistributionEnumeration.Balanced
			_targetDecimals = CStr(0)
			_rangeHigh = 10
			_rangeLow = 1
			_distribution = DistributionEnumeration.Balanced
			_decimals = CStr(0)
			_circleDrillDisplaySize = 300

			ElementName = "CircleDrills.CircleDrillDivision"
			Name = "Circle Drills Division"
			NumberOfExercises = 2
			Instructions.Text = "Divide."
			Title.Text = Name
			Appearance.HasAnswerLines = False
			Appearance.HasBackgroundGrid = False
			HasAnswerBank = False
			HasDuplicateWarning = False
		End Sub

#End Region

#Region "Pure Virtuals"

		''' <summary>
		''' The order matters. Solutions are computed on the freshly generated value sets, exercises
		''' are then built from those sets, and structure can only be created once Items holds the
		''' exercises.
		''' </summary>
		Public Overrides Sub ExerciseSetGenerate()
			GenerateNewData()
			SetSolutions()
			CreateExercises()
			CreateStructure()
			MyBase.ExerciseSetGenerate()
		End Sub

		''' <summary>
		''' Runs the same chain as ExerciseSetGenerate but skips GenerateNewData, so value sets
		''' already read in are kept. RefreshStructure then applies fonts, colours and diameter
		''' before the base setup receives the width.
		''' </summary>
		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
			SetSolutions()
			CreateExercises()
			CreateStructure()
			RefreshStructure()
			MyBase.SetupAfterOpen(width)
		End Sub

		''' <summary>
		''' The base refresh runs first. Then each exercise's format, numbering and dimensions are
		''' reapplied.
		''' </summary>
		Public Overrides Sub Refresh()
			MyBase.Refresh()
			RefreshStructure()
		End Sub

		''' <summary>
		''' Recomputes solutions only and does not rebuild exercises or structure.
		''' </summary>
		Public Overrides Sub ExerciseSetUpdate()
			SetSolutions()
			MyBase.ExerciseSetUpdate()
		End Sub

		''' <summary>
		''' Draws all targets first, then rebuilds every value set from scratch with ten ring
		''' numbers each. Each number is a distributed random integer from its range multiplied by
		''' one entry of the multiplier array. The entry is indexed by
		''' Utilities.GetRandomCounter100, which is why both arrays are requested with 100 as the
		''' second argument.
		''' </summary>
		Public Overrides Sub GenerateNewData()
			Dim valueSet As CircleDrillValueSet
			Dim targetLow As Integer = TargetRangeLow
			Dim targetHigh As Integer = TargetRangeHigh
			Dim target As Decimal
			Dim targets As New List(Of Decimal)

			targetLow = Utilities.CheckMinValue(targetLow, targetHigh)
			Dim targetRanges As TCollection(Of DigitRange) = Utilities.SetRanges(targetLow, targetHigh)
			Dim targetMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

			Dim ringLow As Integer = RangeLow
			Dim ringHigh As Integer = RangeHigh
			Dim ringNumber As Decimal
			Dim ringNumbers As New List(Of Decimal)

			ringLow = Utilities.CheckMinValue(ringLow, ringHigh)
			Dim ringRanges As TCollection(Of DigitRange) = Utilities.SetRanges(ringLow, ringHigh)
			Dim ringMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

			Dim exerciseCount As Integer
			Dim loopVar As Integer

			' When unlocked, every target is new. When locked, the existing targets are carried
			' over in order and only the shortfall is drawn. For example, with 3 stored and
			' NumberOfExercises = 5, two more are drawn. With 6 stored and 5 wanted, none are
			' drawn and the sixth stored target goes unused.
			If Not LockEdit Then
				exerciseCount = NumberOfExercises
			Else
				exerciseCount = NumberOfExercises - ValueSets.Count
				If exerciseCount < 0 Then
					exerciseCount = 0
				End If
				For loopVar = 0 To ValueSets.Count - 1
					targets.Add(ValueSets(loopVar).Target)
				Next
			End If

			For loopVar = 0 To exerciseCount - 1
				Dim duplicateCounter As Integer = 0

				' Redraws a repeated target, but after 101 duplicate draws the last one is kept
				' anyway. This lets a narrow range such as 1 to 2 with five exercises still
				' finish, with repeated targets.
				Do
					target = CDec(Utilities.GetDistributedRandomInteger(targetLow, targetHigh, TargetDistribution, targetRanges))
					target = target * targetMultipliers(Utilities.GetRandomCounter100)
					If Not IsDuplicate(target, targets) Then
						Exit Do
					End If
					duplicateCounter += 1
					If duplicateCounter > 100 Then
						Exit Do
					End If
				Loop
				targets.Add(target)
			Next

			' Clearing must come after locked targets were copied into the targets list, or they
			' would be lost. DuplicateCount is zeroed here and never incremented by this method.
			ValueSets.Clear()
			DuplicateCount = 0

			' The targets list always has at least NumberOfExercises entries. Unlocked mode draws
			' exactly that many, and locked mode tops the carried-over count up to at least that
			' many, so targets(loopVar) is always in range.
			For loopVar = 0 To NumberOfExercises - 1
				valueSet = New CircleDrillValueSet()
				valueSet.Target = targets(loopVar)
				ringNumbers.Clear()

				Dim ringIndex As Integer = 0
				' Runs for ringIndex = 0 to 9, giving exactly ten ring numbers. Repeats are checked
				' only within this ring, not across drills. A range with fewer than ten distinct
				' values will still yield ten numbers, some repeated.
				Do
					Dim duplicateCounter As Integer = 0
					Do
						ringNumber = CDec(Utilities.GetDistributedRandomInteger(ringLow, ringHigh, Distribution, ringRanges))
						ringNumber = ringNumber * ringMultipliers(Utilities.GetRandomCounter100)
						If Not IsDuplicate(ringNumber, ringNumbers) Then
							Exit Do
						End If
						duplicateCounter += 1
						If duplicateCounter > 100 Then
							Exit Do
						End If
					Loop
					ringNumbers.Add(ringNumber)
					ringIndex += 1
				Loop While ringIndex <= 9
				valueSet.AddValues(ringNumbers)
				ValueSets.Add(valueSet)
			Next
		End Sub

		''' <summary>
		''' Performs a linear equality scan, and a Nothing list counts as no match. Decimal equality
		''' ignores scale, so 2 and 2.0 are treated as duplicates.
		''' </summary>
		Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values As List(Of Decimal)) As Boolean
			If values IsNot Nothing Then
				For loopVar As Integer = 0 To values.Count - 1
					If newValue = values(loopVar) Then
						Return True
					End If
				Next
			End If
			Return False
		End Function

		''' <summary>
		''' Sets the operation before calculating, so both newly drawn and loaded value sets are
		''' solved as division.
		''' </summary>
		Private Sub SetSolutions()
			For Each e As CircleDrillValueSet In ValueSets
				e.Operation = OperationType.Divide
				e.CalculateSolution()
			Next
		End Sub

#End Region

#Region "Exercises"

		''' <summary>
		''' Rebuilds Items from scratch, with one exercise per value set. Each ExerciseIndex matches
		''' its value set's position at the time of creation.
		''' </summary>
		Public Sub CreateExercises()
			Items.Clear()

			Dim loopVar As Integer
			Dim E As CircleDrillExercise

			For loopVar = 0 To ValueSets.Count - 1
				E = New CircleDrillExercise(ValueSets(loopVar), OperationType.Divide)
				E.ExerciseIndex = loopVar
				Items.Add(E)
			Next
		End Sub

		Public Sub CreateStructure()
			For Each Ex As Exercise In Items
				Ex.CreateStructure()
			Next
		End Sub

		''' <summary>
		''' The loop casts every item to CircleDrillExercise, so Items must hold only exercises
		''' built by CreateExercises. CalculateDimensions runs last, after the font and numbering
		''' changes it depends on.
		''' </summary>
		Public Sub RefreshStructure()
			For Each E As CircleDrillExercise In Items
				E.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
				E.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
				E.CalculateDimensions()
			Next
		End Sub

#End Region

#Region "Shuffle"

		''' <summary>
		''' Applies one scrambled index list to both ValueSets and Items, so exercise i still wraps
		''' value set i afterwards. This assumes Items has at least ValueSets.Count entries.
		''' </summary>
		Public Overrides Sub Shuffle()
			Dim v As New TCollection(Of CircleDrillValueSet)
			Dim exerciseSet As New ItemCollection()

			Dim s As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

			For loopVar As Integer = 0 To ValueSets.Count - 1
				'collect info
				v.Add(ValueSets(s(loopVar)))
				exerciseSet.Add(Items(s(loopVar)))
			Next

			'clear everything
			ValueSets.Clear()
			Items.Clear()

			'copy objects back in
			For Each newV As CircleDrillValueSet In v
				ValueSets.Add(newV)
			Next
			For Each newItem As Exercise In exerciseSet
				Items.Add(newItem)
			Next
		End Sub

#End Region

#Region "Read/Write XML"

		''' <summary>
		''' Writes the exercise set's properties and its value sets
		''' To write out only the persisting options
		''' Then use WriteOptions
		''' </summary>
		''' <param name="writer">XmlWriter pointing to a file</param>
		''' <returns>XmlWriter pointing to the same file for writing to by calling object</returns>
		Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")
			' Writes the set element with the General properties, then the base class content,
			' then a ValueSets element with one child per value set. ReadElement expects this
			' shape.
			writer.WriteStartElement(ElementName, "http://www.zallalor.com")

			' Properties
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			writer = MyBase.WriteElement(writer)

			'Write target data
			writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
			For Each v As CircleDrillValueSet In ValueSets
				writer = v.WriteXml(writer)
			Next
			writer.WriteEndElement()
			writer.WriteEndElement()

			Return writer
		End Function

		Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			'options need to be written to <Options> element
			'this is for properties persisting in the exercise set
			writer = XmlUtilities.WriteProperties(writer, Me, "General")
			' Writes no value sets, only the General properties plus whatever the base writes as
			' options.
			writer = MyBase.WriteOptions(writer)

			Return writer
		End Function

		Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
			Dim ni As XPathNodeIterator
			Dim v As CircleDrillValueSet

			If iterator Is Nothing Then Exit Sub
			XmlUtilities.ReadProperties(iterator, Me, "General", False)
			MyBase.ReadElement(iterator)

			'read in values
			ni = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			ni.MoveNext()
			ni = ni.Current.SelectChildren(XPathNodeType.Element)
			If ni.Count > 0 Then
				Do While ni.MoveNext
					v = New CircleDrillValueSet()
					Dim valuesIterator As XPathNodeIterator = ni.Current.SelectChildren(XPathNodeType.Element)
					v.ReadXml(valuesIterator)
					v.Operation = OperationType.Divide
					ValueSets.Add(v)
				Loop
			End If
		End Sub

		Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub
			XmlUtilities.ReadProperties(iterator, Me, "General", False)
			' Reads the same General properties that WriteOptions writes, then lets the base read
			' its own options.
			MyBase.ReadOptions(iterator)
		End Sub

#End Region

#Region "Edit"

		''' <summary>
		''' Edits only Exercise-type items that are CircleDrillExercise instances and returns their
		''' Edit result. Any other item yields False.
		''' </summary>
		Public Overrides Function EditItem(ByVal item As Item) As Boolean
			If item Is Nothing Then Return False
			If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

			Dim e As CircleDrillExercise = TryCast(item, CircleDrillExercise)

			If e IsNot Nothing Then Return e.Edit()
			Return False
		End Function

#End Region

#Region "Clone"

		''' <summary>
		''' MemberwiseClone would share the collection reference, so the copy gets its own
		''' collection from ValueSets.Clone. The copy is then passed to the one-argument Clone
		''' overload, and that result is returned.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim c As CircleDrillDivision = CType(MemberwiseClone(), CircleDrillDivision)
			c._valueSets = CType(ValueSets.Clone(), TCollection(Of CircleDrillValueSet))
			c = CType(Clone(c), CircleDrillDivision)
			Return c
		End Function

#End Region

#End Region

	End Class
End Namespace
