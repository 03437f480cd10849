' Builds a worksheet of Pythagorean theorem exercises, each a right triangle with one side left
' for the student to find. GenerateNewData fills ValueSets with random but distinct triangle sizes
' from the grid-editable bounds and UnitSize. CreateExercises wraps each value set in one
' exercise, in the same order. CreateStructure and RefreshStructure then prepare and format those
' exercises. Because ValueSets and Items are kept index-aligned, Shuffle reorders both with one
' permutation. The value sets, not the exercises, are what the XML methods save and load;
' exercises are rebuilt from them after opening.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Properties.MainApplication
Imports ZallaLor.MathResourceStudio7.IO
Imports ZallaLor.MathResourceStudio7.Geometry.Pythagorean

Namespace Geometry.Pythagorean
Public Class PythagoreanTheorem
	Inherits ExerciseSet


	''' <summary>
	''' Source data for every exercise; position i here matches Items(i) after CreateExercises, and
	''' Shuffle keeps that pairing.
	''' </summary>
	Private _valueSets As New TCollection(Of PythagoreanTheoremValueSet)

	Public ReadOnly Property ValueSets() As TCollection(Of PythagoreanTheoremValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' Read only in GenerateNewData, through GetUnitValueLow and GetUnitValueHigh, so a change only
	''' takes effect on regeneration.
	''' </summary>
	<Browsable(True)>
	<PropertyValueDisplayedAs("Small", "Medium", "Large")>
	Public Property UnitSize As UnitSizeEnumeration = UnitSizeEnumeration.Small

	''' <summary>
	''' The four size bounds are in hundredths of an inch, limited to 50–700 by the validator;
	''' GenerateNewData draws each triangle's width and height between the matching pair.
	''' </summary>
	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)>
	Public Property MaxWidth As Integer = 300

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)>
	Public Property MinWidth As Integer = 200

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)>
	Public Property MaxHeight As Integer = 150

	<Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)>
	Public Property MinHeight As Integer = 75

	''' <summary>
	''' Read only in RefreshStructure, so changing it needs no new data.
	''' </summary>
	<Browsable(True)>
	<Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
	<ForceEditor>
	Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black


	''' <summary>
	''' Appends this set's own options after the shared initial properties and before the shared
	''' final ones. UnitSize and the four size bounds carry the ExerciseSetGenerate tag, while
	''' LineColor carries Refresh; this matches where each value is read.
	''' </summary>
	Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(propGrid))
        End If

        Dim peInitial As PropertyEnumerator = Nothing
		Dim peCategory As PropertyEnumerator = Nothing

		peInitial = GetInitialProperties(propGrid)

		peCategory = propGrid.AppendProperty(peInitial, 3, "Unit Size", Me, "UnitSize", "")
		peCategory.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		peCategory.Property.Value.Look = New PropertyRadioButtonLook
		' Makes the row as tall as the number of displayed choices, which is three for UnitSize,
		' so every radio button shows.
		peCategory.Property.HeightMultiplier = peCategory.Property.Value.GetDisplayedValues.Length
		peCategory.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		peCategory.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

		peCategory = propGrid.AppendProperty(peInitial, 1, "Line Color", Me, "LineColor", "")
		peCategory.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		peCategory.Property.Comment = "The color used to display the lines in the shape. Press the ellipsis button to display the color selection dialog."

		Dim peFinal As PropertyEnumerator = Nothing

		peCategory = propGrid.AppendSubCategory(peInitial, 1, "Width")
		peFinal = propGrid.AppendProperty(peCategory, 5, "Minimum", Me, "MinWidth", "")
		peFinal.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		peFinal.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		peFinal.Property.Comment = "Sets the minimum width of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

		peFinal = propGrid.AppendProperty(peCategory, 5, "Maximum", Me, "MaxWidth", "")
		peFinal.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		peFinal.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		peFinal.Property.Comment = "Sets the maximum width of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

		peCategory = propGrid.AppendSubCategory(peInitial, 1, "Height")
		peFinal = propGrid.AppendProperty(peCategory, 5, "Minimum", Me, "MinHeight", "")
		peFinal.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		peFinal.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		peFinal.Property.Comment = "Sets the minimum height of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

		peFinal = propGrid.AppendProperty(peCategory, 5, "Maximum", Me, "MaxHeight", "")
		peFinal.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		peFinal.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		peFinal.Property.Comment = "Sets the maximum height of the triangles as drawn on the page in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 700"

		GetFinalProperties(propGrid)
	End Sub

	''' <summary>
	''' Sets the defaults for a new set: answer bank on, background grid off, and a title that
	''' copies the display name.
	''' </summary>
	Public Sub New()
		Me.ElementName = "Geometry.Pythagorean.PythagoreanTheorem"
		Me.Name = "Pythagorean Theorem"
		Me.Instructions.Text = "Find the length of the side."
		Me.Title.Text = Me.Name
		Me.HasAnswerBank = True
		Me.Appearance.HasBackgroundGrid = False
	End Sub

	''' <summary>
	''' Order matters: new value sets first, then exercises built from them, then their structure,
	''' and only then the base step.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' After a file is opened, ValueSets already holds the sets read by ReadElement, so no new data
	''' is drawn. Exercises are rebuilt from the stored sets and formatted before the base setup
	''' runs.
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

	Public Overrides Sub ExerciseSetUpdate()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' Draws NumberOfExercises value sets, one per exercise, from the width, height and UnitSize
	''' settings. For each exercise it tries up to 1001 random sets. The first non-duplicate is
	''' kept. If attempt 1001 (exerciseCount = 1000) is still a duplicate, it is kept anyway and
	''' counted in DuplicateCount. ValueSets therefore always ends with exactly NumberOfExercises
	''' entries.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		Dim valueSet As PythagoreanTheoremValueSet
		Dim exerciseCount As Integer
		Dim minWidth As Integer = Me.MinWidth
		Dim maxWidth As Integer = Me.MaxWidth
		Dim minHeight As Integer = Me.MinHeight
		Dim maxHeight As Integer = Me.MaxHeight
		Dim unitValueLow As Integer = GetUnitValueLow()
		Dim unitValueHigh As Integer = GetUnitValueHigh()

		' The minimum bounds pass through CheckMinValue against their maximums before they are
		' used as random ranges.
		minWidth = CheckMinValue(minWidth, maxWidth)
		minHeight = CheckMinValue(minHeight, maxHeight)

		ValueSets.Clear()

		Me.DuplicateCount = 0

		For i As Integer = 0 To Me.NumberOfExercises - 1
			exerciseCount = 0
			Do
				valueSet = New PythagoreanTheoremValueSet
				valueSet.ShapeWidth = My.Forms.FormWorkspace.MyRandom.Next(minWidth, maxWidth + 1)
				valueSet.ShapeHeight = My.Forms.FormWorkspace.MyRandom.Next(minHeight, maxHeight + 1)
				' The integer is scaled by 0.01. For Small, the bounds 5 and 10 give an adjustment
				' of about 0.05 to 0.10, and for Large, 80 and 200 give 0.80 to 2.00.
				valueSet.ValuesAdjustment = My.Forms.FormWorkspace.MyRandom.Next(unitValueLow, unitValueHigh) * 0.01
				' Update is called before the duplicate test, so any values it derives exist
				' before the set is compared or stored.
				valueSet.Update()
				If IsDuplicate(valueSet) = False Then
					ValueSets.Add(valueSet)
					Exit Do
				End If
				' Reached only on the last allowed attempt. After the add, exerciseCount becomes
				' 1001 and the Loop Until condition ends the loop.
				If exerciseCount = 1000 Then
					ValueSets.Add(valueSet)
					Me.DuplicateCount += 1
				End If
				exerciseCount += 1
			Loop Until exerciseCount > 1000
		Next
		' ShowDuplicates is only switched on here, never off, so a clean regeneration does not
		' reset it.
		If Me.DuplicateCount > 0 Then
			Me.ShowDuplicates = True
		End If
	End Sub
	''' <summary>
	''' A set counts as a duplicate only when width, height and ValuesAdjustment all match an
	''' earlier set exactly. Two sets with equal sides but different adjustments are distinct.
	''' </summary>
	Private Function IsDuplicate(valueSet As PythagoreanTheoremValueSet) As Boolean
		For i As Integer = 0 To ValueSets.Count - 1
			If ValueSets(i).ShapeWidth = valueSet.ShapeWidth And ValueSets(i).ShapeHeight = valueSet.ShapeHeight And ValueSets(i).ValuesAdjustment = valueSet.ValuesAdjustment Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Lower and upper bounds of the random integer behind ValuesAdjustment, chosen per UnitSize.
	''' Small uses 5 and 10, Medium 10 and 80, Large 80 and 200.
	''' </summary>
	Private Function GetUnitValueLow() As Integer
		Select Case Me.UnitSize
			Case UnitSizeEnumeration.Small
				Return 5
			Case UnitSizeEnumeration.Medium
				Return 10
			Case UnitSizeEnumeration.Large
				Return 80
		End Select
    End Function
	Private Function GetUnitValueHigh() As Integer
		Select Case Me.UnitSize
			Case UnitSizeEnumeration.Small
				Return 10
			Case UnitSizeEnumeration.Medium
				Return 80
			Case UnitSizeEnumeration.Large
				Return 200
		End Select
    End Function

	''' <summary>
	''' Discards existing items and creates one exercise per value set. Each exercise gets its list
	''' position as ExerciseIndex, which EditItem later uses to address the answer bank.
	''' </summary>
	Public Sub CreateExercises()
		Me.Items.Clear()

		Dim exerciseIndex As Integer
		Dim exercise As PythagoreanTheoremExercise

		For i As Integer = 0 To ValueSets.Count - 1
			exerciseIndex = i
			exercise = New PythagoreanTheoremExercise(ValueSets(i))
			exercise.ExerciseIndex = exerciseIndex
			Me.Items.Add(exercise)
		Next
	End Sub

	Public Sub CreateStructure()
		For Each exercise As Exercise In Me.Items
			exercise.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Applies the current appearance to every exercise. Each item is cast to
	''' PythagoreanTheoremExercise, so Items must hold only that type. Formatting runs before
	''' CalculateDimensions because the measured sizes depend on the fonts just set.
	''' </summary>
	Public Sub RefreshStructure()
		Dim fontRegular As System.Drawing.Font = Me.Appearance.MyFont
		' The reduced font is 70% of the regular size; for example, 12 pt becomes 8.4 pt. It is
		' disposed once the loop ends.
		Dim fontReduced As New System.Drawing.Font(fontRegular.FontFamily, CSng(fontRegular.Size * 0.7), fontRegular.Style)

		For Each exercise As PythagoreanTheoremExercise In Me.Items
			exercise.RefreshStructureFormat(fontRegular, fontReduced, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.LineColor)
			exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
			exercise.CalculateDimensions()
			exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
		Next
		fontReduced.Dispose()
	End Sub

	''' <summary>
	''' Applies one random permutation to both lists, so ValueSets(i) and Items(i) still belong
	''' together afterward. This assumes both lists have the same count. For example, with scrambled
	''' = {2,0,1}, the new order is old entries 2, 0, 1 in both lists.
	''' </summary>
	Public Overrides Sub Shuffle()
		Dim valueSetsTemp As New TCollection(Of PythagoreanTheoremValueSet)
		Dim exercisesTemp As New ItemCollection
		Dim scrambled As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)

		For i As Integer = 0 To ValueSets.Count - 1
			valueSetsTemp.Add(ValueSets(scrambled(i)))
			exercisesTemp.Add(Me.Items.Item(scrambled(i)))
		Next

		ValueSets.Clear()
		Me.Items.Clear()

		For Each valueSet As PythagoreanTheoremValueSet In valueSetsTemp
			ValueSets.Add(valueSet)
		Next

		For Each exercise As Exercise In exercisesTemp
			Me.Items.Add(exercise)
		Next
	End Sub

	''' <summary>
	''' Writes this set's element: its General properties, then the base content, then a ValueSets
	''' wrapper with one child per value set, closed in reverse order. ReadElement expects this
	''' layout.
	''' </summary>
	Public Overrides Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(writer))
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueSet As PythagoreanTheoremValueSet In Me.ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Saves only the option properties, with no value sets, so loading options does not bring back
	''' any exercises.
	''' </summary>
	Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(writer))
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		Return writer
	End Function

	''' <summary>
	''' Reads back what WriteElement wrote: properties, base content, then each child of the first
	''' ValueSets element as one value set. Each set is parsed from its own child elements. Sets are
	''' appended to whatever ValueSets already holds. A null iterator returns quietly, while the
	''' writers throw on null.
	''' </summary>
	Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then
			Return
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)

		Dim elementIterator As Xml.XPath.XPathNodeIterator
		elementIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		elementIterator.MoveNext()
		elementIterator = elementIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
		If elementIterator.Count > 0 Then
			Dim valueSet As PythagoreanTheoremValueSet
			Do While elementIterator.MoveNext
				valueSet = New PythagoreanTheoremValueSet
				Dim iter As Xml.XPath.XPathNodeIterator = elementIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
				valueSet.ReadXml(iter)
				ValueSets.Add(valueSet)
			Loop
		End If
	End Sub

	Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
		If iterator Is Nothing Then
			Return
		End If

		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadOptions(iterator)
	End Sub


	''' <summary>
	''' Updates the answer bank only when the item is an exercise of this class and its Edit returns
	''' True. PythagoreanTheoremExercise.Edit shows a message and returns False, so for these
	''' exercises the method ends at Return False.
	''' </summary>
	Public Overrides Function EditItem(item As Items.Item) As Boolean
		If item Is Nothing = False Then
			If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
				Dim exercise As PythagoreanTheoremExercise = TryCast(item, PythagoreanTheoremExercise)
				If exercise Is Nothing = False Then
					If exercise.Edit = True Then
						Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
						Return True
					End If
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' MemberwiseClone would leave the copy sharing this object's ValueSets list, so the list is
	''' cloned before the copy goes through the Clone(obj) overload.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim obj As PythagoreanTheorem = DirectCast(MemberwiseClone(), PythagoreanTheorem)
		obj._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of PythagoreanTheoremValueSet))
		obj = DirectCast(Clone(obj), PythagoreanTheorem)
		Return obj
	End Function

End Class
End Namespace
