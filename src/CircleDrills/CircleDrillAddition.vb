' Builds an addition circle drill exercise set in which each drill pairs a target number with ten
' ring numbers. Both kinds of number are drawn at random, each from its own range, distribution
' and decimals settings that the user edits in a property grid. GenerateNewData fills ValueSets,
' SetSolutions marks each set as addition and computes its answers, and CreateExercises turns each
' value set into one CircleDrillExercise in Items at the same index. CreateStructure and
' RefreshStructure then lay those exercises out. ValueSets and Items must stay index-aligned, and
' Shuffle keeps them so by reordering both with one permutation. Settings and value sets are saved
' to and restored from XML, and after a load the exercises are rebuilt from the saved sets rather
' than from new random data.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills
Public Class CircleDrillAddition
   Inherits ExerciseSet

   ''' <summary>
   ''' Source data for the drills; Items is rebuilt from it, so entry i here backs exercise i there.
   ''' </summary>
   Private _valueSets As TCollection(Of CircleDrillValueSet)
   ''' <summary>
   ''' When True, GenerateNewData keeps the targets already in ValueSets and draws only the missing
   ''' ones; ring numbers are regenerated either way.
   ''' </summary>
   Private _lockEdit As Boolean
   Private _targetRangeHigh As Integer
   Private _targetRangeLow As Integer
   Private _targetDistribution As DistributionEnumeration
   ''' <summary>
   ''' Decimal places are kept as text and turned into scaling multipliers by
   ''' Utilities.AcquireDecimalMultipliers at generation time; _decimals does the same for the ring
   ''' numbers.
   ''' </summary>
   Private _targetDecimals As String
   Private _rangeHigh As Integer
   Private _rangeLow As Integer
   Private _distribution As DistributionEnumeration
   Private _decimals As String
   ''' <summary>
   ''' Drill diameter in hundredths of an inch, passed to each exercise in RefreshStructure; the
   ''' grid limits it to 100 to 700.
   ''' </summary>
   Private _circleDrillDisplaySize As Integer

   Public ReadOnly Property ValueSets As TCollection(Of CircleDrillValueSet)
      Get
         Return _valueSets
      End Get
   End Property
   <Browsable(True), PropertyValueDisplayedAs("", "")>
   Public Property LockEdit As Boolean
      Get
         Return _lockEdit
      End Get
      Set(Value As Boolean)
         _lockEdit = Value
      End Set
   End Property
   ''' <summary>
   ''' The validator bounds of -9999 and 9999 match the range text built in GetProperties.
   ''' </summary>
   <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
   Public Property TargetRangeHigh As Integer
      Get
         Return _targetRangeHigh
      End Get
      Set(Value As Integer)
         _targetRangeHigh = Value
      End Set
   End Property
   <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
   Public Property TargetRangeLow As Integer
      Get
         Return _targetRangeLow
      End Get
      Set(Value As Integer)
         _targetRangeLow = Value
      End Set
   End Property
   <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
   Public Property TargetDistribution As DistributionEnumeration
      Get
         Return _targetDistribution
      End Get
      Set(Value As DistributionEnumeration)
         _targetDistribution = Value
      End Set
   End Property
   <Browsable(True),
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
   Public Property TargetDecimals As String
      Get
         Return _targetDecimals
      End Get
      Set(Value As String)
         _targetDecimals = Value
      End Set
   End Property
   <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
   Public Property RangeHigh As Integer
      Get
         Return _rangeHigh
      End Get
      Set(Value As Integer)
         _rangeHigh = Value
      End Set
   End Property
   <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
   Public Property RangeLow As Integer
      Get
         Return _rangeLow
      End Get
      Set(Value As Integer)
         _rangeLow = Value
      End Set
   End Property
   <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
   Public Property Distribution As DistributionEnumeration
      Get
         Return _distribution
      End Get
      Set(Value As DistributionEnumeration)
         _distribution = Value
      End Set
   End Property
   <Browsable(True),
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))>
   Public Property Decimals As String
      Get
         Return _decimals
      End Get
      Set(Value As String)
         _decimals = Value
      End Set
   End Property
   <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)>
   Public Property CircleDrillDisplaySize As Integer
      Get
         Return _circleDrillDisplaySize
      End Get
      Set(Value As Integer)
         _circleDrillDisplaySize = Value
      End Set
   End Property

   ''' <summary>
   ''' Fills the property grid between the base class's opening and closing entries: first the drill
   ''' diameter, then Target Number and Ring Numbers subcategories, each with range, distribution
   ''' and decimals. Entries that change generated values carry the ExerciseSetGenerate tag, while
   ''' the diameter carries Refresh, so the two kinds are marked apart; the lock checkbox carries no
   ''' tag.
   ''' </summary>
   Public Overrides Sub GetProperties(propGrid As PropertyGrid)
      If propGrid Is Nothing Then
         Throw New ArgumentNullException(NameOf(propGrid))
      End If
      Dim pe As PropertyEnumerator
      Dim subCat As PropertyEnumerator
      Dim pe2 As PropertyEnumerator
      Dim range As String
      pe = GetInitialProperties(propGrid)
      ' Culture-formatted bounds for the help text, for example "-9,999 to 9,999" under an English
      ' culture, matching the validator limits on the range properties.
      range = (-9999).ToString("N0", CultureInfo.CurrentCulture) + " to " + (9999).ToString("N0", CultureInfo.CurrentCulture)

      subCat = propGrid.AppendProperty(pe, 5, "Drill Diameter", Me, NameOf(CircleDrillDisplaySize), "")
      subCat.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      subCat.Property.Tag = PropertyTagEnumeration.Refresh
      subCat.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

      'Target Number-------------------------------------------------------------
      subCat = propGrid.AppendSubCategory(pe, 1, "Target Number")

      pe2 = propGrid.AppendProperty(subCat, 2, "Locked", Me, NameOf(LockEdit), "")
      pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      pe2.Property.Value.Look = New PropertyCheckboxLook
      pe2.Property.Comment = "Lock the target numbers at their current values. If locked, generating new values or changes to range or distribution will have no effect on the target numbers."
      '-----
      pe2 = propGrid.AppendProperty(subCat, 1, "Range High", Me, NameOf(TargetRangeHigh), "")
      pe2.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " + range
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      '-----
      pe2 = propGrid.AppendProperty(subCat, 1, "Range Low", Me, NameOf(TargetRangeLow), "")
      pe2.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " + range
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      '-----
      pe2 = propGrid.AppendProperty(subCat, 3, "Distribution", Me, NameOf(TargetDistribution), "")
      pe2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      pe2.Property.Value.Look = New PropertyRadioButtonLook
      ' Multiplies the row height by the number of displayed choices so the radio buttons fit; the
      ' ring distribution below is sized the same way.
      pe2.Property.HeightMultiplier = pe2.Property.Value.GetDisplayedValues().Length
      pe2.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      '-----
      pe2 = propGrid.AppendProperty(subCat, 8001, "Decimals", Me, NameOf(TargetDecimals), "")
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      pe2.Property.Comment = "Sets the number of decimal places in the target number."

      'Ring Numbers--------------------------------------------------------------
      subCat = propGrid.AppendSubCategory(pe, 1, "Ring Numbers")

      pe2 = propGrid.AppendProperty(subCat, 1, "Range High", Me, NameOf(RangeHigh), "")
      pe2.Property.Comment = "Sets the high end of the value range. Valid range: " + range
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      '-----
      pe2 = propGrid.AppendProperty(subCat, 1, "Range Low", Me, NameOf(RangeLow), "")
      pe2.Property.Comment = "Sets the low end of the value range. Valid range: " + range
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      '-----
      pe2 = propGrid.AppendProperty(subCat, 3, "Distribution", Me, NameOf(Distribution), "")
      pe2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      pe2.Property.Value.Look = New PropertyRadioButtonLook
      pe2.Property.HeightMultiplier = pe2.Property.Value.GetDisplayedValues().Length
      pe2.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      '-----
      pe2 = propGrid.AppendProperty(subCat, 8001, "Decimals", Me, NameOf(Decimals), "")
      pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      pe2.Property.Comment = "Sets the number of decimal places in each number."
      '--------------------------------------------------------------------------
      GetFinalProperties(propGrid)
   End Sub
   Public Sub New()
      MyBase.New()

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

      ' ElementName is the tag WriteElement writes for this set.
      ElementName = "CircleDrills.CircleDrillAddition"
      Name = "Circle Drills Addition"
      NumberOfExercises = 2

      Instructions.Text = "Add."
      Title.Text = Name

      Appearance.HasAnswerLines = False
      Appearance.HasBackgroundGrid = False
      HasAnswerBank = False
      HasDuplicateWarning = False
   End Sub
   ''' <summary>
   ''' Order matters: solutions need the new ValueSets, exercises are built from the solved sets,
   ''' and structure is created for the rebuilt Items before the base class finishes.
   ''' </summary>
   Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      SetSolutions()
      CreateExercises()
      CreateStructure()

      MyBase.ExerciseSetGenerate()
   End Sub
   ''' <summary>
   ''' Works on the ValueSets that ReadElement filled, so it skips GenerateNewData and rebuilds
   ''' exercises from the saved values; RefreshStructure then applies the current appearance and
   ''' diameter.
   ''' </summary>
   Public Overrides Sub SetupAfterOpen(width As Integer)
      SetSolutions()
      CreateExercises()
      CreateStructure()
      RefreshStructure()

      MyBase.SetupAfterOpen(width)
   End Sub
   ''' <summary>
   ''' Base refresh first, then the drill format and diameter are reapplied to each exercise.
   ''' </summary>
   Public Overrides Sub Refresh()
      MyBase.Refresh()
      RefreshStructure()
   End Sub
   ''' <summary>
   ''' Recomputes answers on the existing value sets only; Items are not rebuilt here.
   ''' </summary>
   Public Overrides Sub ExerciseSetUpdate()
      SetSolutions()

      MyBase.ExerciseSetUpdate()
   End Sub
   ''' <summary>
   ''' Draws the target list first, then rebuilds ValueSets with one target and ten ring numbers
   ''' each. Each number is a distributed random integer in its range, scaled by a multiplier picked
   ''' at a random index from GetRandomCounter100; this is how the decimals setting reaches the
   ''' values.
   ''' </summary>
   Public Overrides Sub GenerateNewData()
      Dim valueSet As CircleDrillValueSet
      Dim targetLow As Integer
      Dim targetHigh As Integer
      Dim targetRanges As TCollection(Of DigitRange)
      Dim targetNumber As Decimal
      Dim targetDecimalMultipliers As Decimal()
      Dim targetNumbers As List(Of Decimal) = New List(Of Decimal)
      Dim ringLow As Integer
      Dim ringHigh As Integer
      Dim ringRanges As TCollection(Of DigitRange)
      Dim ringNumber As Decimal
      Dim ringDecimalMultipliers As Decimal()
      Dim ringNumbers As List(Of Decimal) = New List(Of Decimal)
      Dim targetNeeded As Integer
      Dim j As Integer
      Dim k As Integer
      Dim index As Integer
      Dim attempt As Integer

      '-Target---------------------------------------------------------------------
      targetLow = TargetRangeLow
      targetHigh = TargetRangeHigh
      targetLow = Utilities.CheckMinValue(targetLow, targetHigh)
      targetRanges = Utilities.SetRanges(targetLow, targetHigh)
      targetDecimalMultipliers = Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)

      '-Ring Numbers---------------------------------------------------------------
      ringLow = RangeLow
      ringHigh = RangeHigh
      ringLow = Utilities.CheckMinValue(ringLow, ringHigh)
      ringRanges = Utilities.SetRanges(ringLow, ringHigh)
      ringDecimalMultipliers = Utilities.AcquireDecimalMultipliers(Decimals, 100)

      '-Target---------------------------------------------------------------------
      If Not LockEdit Then
         targetNeeded = NumberOfExercises
      Else
         targetNeeded = NumberOfExercises - ValueSets.Count
         If targetNeeded < 0 Then targetNeeded = 0
         For k = 0 To ValueSets.Count - 1
            targetNumbers.Add(ValueSets(k).Target)
         Next
      End If

      ' Each new target gets up to 101 draws. If every draw repeats an earlier target, the last
      ' one is kept anyway, so narrow ranges can still yield repeats.
      For index = 0 To targetNeeded - 1
         attempt = 0
         Do
            'Get a random integer.
            targetNumber = CType(Utilities.GetDistributedRandomInteger(targetLow, targetHigh, TargetDistribution, targetRanges), Decimal)
            'Adjust the integer by the appropriate number of decimal places.
            targetNumber = targetNumber * targetDecimalMultipliers(Utilities.GetRandomCounter100)
            If Not IsDuplicate(targetNumber, targetNumbers) Then
               Exit Do
            End If
            attempt += 1
         Loop While attempt <= 100
         targetNumbers.Add(targetNumber)
      Next

      '-Ring Numbers---------------------------------------------------------------
      ValueSets.Clear()
      DuplicateCount = 0
      For index = 0 To NumberOfExercises - 1
         valueSet = New CircleDrillValueSet
         '-Target------------------------------------------------------------------
         valueSet.Target = targetNumbers(index)

         '-Ring Numbers------------------------------------------------------------
         ringNumbers.Clear()
         ' Ten ring numbers per drill, each with the same 101-draw cap as the targets; a range
         ' with fewer than ten possible values forces repeats.
         For j = 0 To 9
            attempt = 0
            Do
               'Get a random integer.
               ringNumber = CType(Utilities.GetDistributedRandomInteger(ringLow, ringHigh, Distribution, ringRanges), Decimal)
               'Adjust the integer by the appropriate number of decimal places.
               ringNumber = ringNumber * ringDecimalMultipliers(Utilities.GetRandomCounter100)
               If Not IsDuplicate(ringNumber, ringNumbers) Then
                  Exit Do
               End If
               attempt += 1
            Loop While attempt <= 100
            ringNumbers.Add(ringNumber)
         Next
         valueSet.AddValues(ringNumbers)
         ValueSets.Add(valueSet)
      Next
   End Sub
   ''' <summary>
   ''' Linear scan using Decimal equality, which ignores trailing zeros, so 2.5 and 2.50 count as
   ''' the same; a Nothing list has no duplicates.
   ''' </summary>
   Private Shared Function IsDuplicate(newValue As Decimal, values As List(Of Decimal)) As Boolean
      If values IsNot Nothing Then
         For i As Integer = 0 To values.Count - 1
            If newValue = values(i) Then
               Return True
            End If
         Next
      End If
      Return False
   End Function
   ''' <summary>
   ''' Operation is set before CalculateSolution so every set is solved as addition, including sets
   ''' loaded from XML.
   ''' </summary>
   Private Sub SetSolutions()
      For Each valueSet As CircleDrillValueSet In ValueSets
         valueSet.Operation = OperationType.Add
         valueSet.CalculateSolution()
      Next
   End Sub
   ''' <summary>
   ''' Rebuilds Items from scratch, one exercise per value set in the same order, with ExerciseIndex
   ''' set to that position.
   ''' </summary>
   Sub CreateExercises()
      Dim index As Integer
      Dim exercise As CircleDrillExercise

      Items.Clear()
      For index = 0 To ValueSets.Count - 1
         exercise = New CircleDrillExercise(ValueSets(index), OperationType.Add)
         exercise.ExerciseIndex = index
         Items.Add(exercise)
      Next
   End Sub
   ''' <summary>
   ''' Works on the Items that CreateExercises rebuilds, so it runs after that method in both
   ''' generate and open paths.
   ''' </summary>
   Sub CreateStructure()
      For Each exercise As Exercise In Items
         exercise.CreateStructure()
      Next
   End Sub
   ''' <summary>
   ''' The loop variable is typed CircleDrillExercise, so every item must be one, and
   ''' CreateExercises only adds that type. Format and diameter, then number styling, are applied
   ''' before each exercise computes its dimensions.
   ''' </summary>
   Sub RefreshStructure()
      Dim exercise As CircleDrillExercise

      For Each exercise In Items
         exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
         exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
         exercise.CalculateDimensions()
      Next
   End Sub
   ''' <summary>
   ''' Applies one permutation to both ValueSets and Items so each value set stays with its
   ''' exercise. Example: with permutation 2, 0, 1 both become the old third, first and second
   ''' entries. The reordered copies are built before the originals are cleared, since they are read
   ''' by old index.
   ''' </summary>
   Public Overrides Sub Shuffle()
      Dim scrambledValueSets As TCollection(Of CircleDrillValueSet)
      Dim scrambledItems As ItemCollection
      Dim scrambledIntegers As TCollection(Of Integer)

      scrambledValueSets = New TCollection(Of CircleDrillValueSet)
      scrambledItems = New ItemCollection
      scrambledIntegers = Utilities.GetScrambledIntegers(ValueSets.Count)
      For index As Integer = 0 To ValueSets.Count - 1
         scrambledValueSets.Add(ValueSets(scrambledIntegers(index)))
         scrambledItems.Add(Items(scrambledIntegers(index)))
      Next

      ValueSets.Clear()
      Items.Clear()
      For Each valueSet As CircleDrillValueSet In scrambledValueSets
         ValueSets.Add(valueSet)
      Next
      For Each exercise As Exercise In scrambledItems
         Items.Add(exercise)
      Next
   End Sub
   ''' <summary>
   ''' Writes the element named by ElementName, then its General properties and the base content. It
   ''' then writes a ValueSets wrapper holding each set's own XML, and ReadElement reads this layout
   ''' back.
   ''' </summary>
   Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
      If writer Is Nothing Then
         Throw New ArgumentNullException(NameOf(writer))
      End If
      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteElement(writer)
      '-ValueSets---------------------------------------------------------------
      writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
      For Each valueSet As CircleDrillValueSet In ValueSets
         writer = valueSet.WriteXml(writer)
      Next
      writer.WriteEndElement()
      '-------------------------------------------------------------------------
      writer.WriteEndElement()
      Return writer
   End Function
   ''' <summary>
   ''' Writes only settings, not the value sets.
   ''' </summary>
   Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
      If writer Is Nothing Then
         Throw New ArgumentNullException(NameOf(writer))
      End If
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)
      Return writer
   End Function
   ''' <summary>
   ''' Reads settings and base content, then finds the first ValueSets element at or below the
   ''' current node. Each of its element children becomes a CircleDrillValueSet, and that child's
   ''' element children go to ReadXml. New sets are appended to ValueSets and marked as addition,
   ''' and SetupAfterOpen builds exercises from them.
   ''' </summary>
   Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
      If iterator IsNot Nothing Then
         XmlUtilities.ReadProperties(iterator, Me, "General", False)
         MyBase.ReadElement(iterator)

         Dim valueSetsIterator As XPathNodeIterator
         Dim valueSetIterator As XPathNodeIterator
         Dim valueSet As CircleDrillValueSet

         valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
         ' MoveNext positions on the first match; the True argument lets the current node itself
         ' match.
         valueSetsIterator.MoveNext()
         valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
         If valueSetsIterator.Count > 0 Then
            While valueSetsIterator.MoveNext()
               valueSet = New CircleDrillValueSet
               valueSetIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
               valueSet.ReadXml(valueSetIterator)
               valueSet.Operation = OperationType.Add
               ValueSets.Add(valueSet)
            End While
         End If
      End If
   End Sub
   Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
      If iterator IsNot Nothing Then
         XmlUtilities.ReadProperties(iterator, Me, "General", False)
         MyBase.ReadOptions(iterator)
      End If
   End Sub
   ''' <summary>
   ''' Only exercise items that are CircleDrillExercise can be edited, and the result of Edit is
   ''' returned; anything else gives False.
   ''' </summary>
   Public Overrides Function EditItem(item As Item) As Boolean
      If item IsNot Nothing Then
         If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As CircleDrillExercise = TryCast(item, CircleDrillExercise)
            If exercise IsNot Nothing Then
               Return exercise.Edit
            End If
         End If
      End If
      Return False
   End Function
   ''' <summary>
   ''' MemberwiseClone leaves the copy pointing at the same ValueSets collection, so that reference
   ''' is replaced with ValueSets.Clone before the inherited Clone overload handles the copy.
   ''' </summary>
   Public Overrides Function Clone() As Object
      Dim exerciseSet As CircleDrillAddition

      exerciseSet = CType(MemberwiseClone(), CircleDrillAddition)
      exerciseSet._valueSets = CType(ValueSets.Clone(), TCollection(Of CircleDrillValueSet))
      exerciseSet = CType(Clone(exerciseSet), CircleDrillAddition)
      Return exerciseSet
   End Function
End Class
End Namespace
