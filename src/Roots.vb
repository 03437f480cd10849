Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Square and cube roots of perfect powers drawn from the range, so every answer is whole.
''' </summary>
Public Class Roots
	Inherits GeneralOperations

#Region "Fields and Properties"

	''' <summary>
	''' These are the generated problems, and they are what WriteElement saves. CreateExercises
	''' wraps these same objects, so an edit made through an exercise changes what is saved.
	''' </summary>
	Private _valueSets As New TCollection(Of RootsValueSet)
	Public ReadOnly Property ValueSets As TCollection(Of RootsValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	''' <summary>
	''' RangeLow and RangeHigh bound the radicand, not the root. GenerateNewData puts them in order,
	''' so a low value above the high one still gives a range.
	''' </summary>
	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10000)>
	Public Property RangeLow As Integer = 1

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10000)>
	Public Property RangeHigh As Integer = 144

	<Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property SquareRoots As Boolean = True

	<Browsable(True), PropertyValueDisplayedAs("", "")>
	Public Property CubeRoots As Boolean

	<Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")>
	Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Normal

#End Region

	''' <summary>
	''' Each property is added to the group number passed to AppendProperty and tagged
	''' ExerciseSetGenerate.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec, pe As PropertyEnumerator
		pec = GetInitialProperties(propGrid)

		pe = propGrid.AppendProperty(pec, 1, "Range Low", Me, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the range of values under the root sign. Valid values: 1 to 10,000."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe = propGrid.AppendProperty(pec, 1, "Range High", Me, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the range of values under the root sign. Valid values: 1 to 10,000."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' One loop adds both checkboxes. The property name picks the display label and the wording
		' of the comment.
		For Each name As String In {"SquareRoots", "CubeRoots"}
			pe = propGrid.AppendProperty(pec, 2, If(name = "SquareRoots", "Square Roots", "Cube Roots"), Me, name, "")
			pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			pe.Property.Value.Look = New PropertyCheckboxLook
			pe.Property.Comment = "Determines whether the set includes " & If(name = "SquareRoots", "square", "cube") & " roots."
			pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		Next

		pe = propGrid.AppendProperty(pec, 3, "Distribution", Me, "Distribution", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		' HeightMultiplier equals the number of displayed values (Normal and Balanced), so both
		' radio buttons show.
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "Roots"
		Name = "Roots"
		Instructions.Text = "Find each root."
		Title.Text = Name
		HasAnswerBank = True
	End Sub

	''' <summary>
	''' Each value is a perfect square or cube from the range; with neither kind ticked, square
	''' roots are used. A repeat is redrawn up to 1,000 times, then kept and counted.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		' CheckMinValue and Math.Max put the range in order. digitRanges is built once from that
		' range and reused for every draw.
		Dim low As Integer = Utilities.CheckMinValue(RangeLow, RangeHigh)
		Dim high As Integer = Math.Max(RangeLow, RangeHigh)
		Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
		ValueSets.Clear()
		DuplicateCount = 0
		For i As Integer = 0 To NumberOfExercises - 1
			Dim vs As New RootsValueSet
			' counter runs from 0 to 1000, so there are up to 1,001 draws. The root is redrawn
			' along with the radicand each time.
			For counter As Integer = 0 To 1000
				' A cube root is chosen only when CubeRoots is ticked and either SquareRoots is
				' not ticked or GetRandomInteger(0, 2) gives 0. Every other case, including
				' neither box ticked, yields 2.
				vs.Root = If(CubeRoots AndAlso (Not SquareRoots OrElse Utilities.GetRandomInteger(0, 2) = 0), 3, 2)
				vs.Radicand = Utilities.GetNonFractionalRootValue(low, high, Distribution, digitRanges, vs.Root)
				' A repeat means the same root with the same radicand. 8 under a square root and 8
				' under a cube root count as different problems.
				If Not ValueSets.Any(Function(v) v.Root = vs.Root AndAlso v.Radicand = vs.Radicand) Then Exit For
				' This is reached only when the final draw is still a repeat. The loop then ends,
				' and that repeat is added below and counted.
				If counter = 1000 Then DuplicateCount += 1
			Next
			ValueSets.Add(vs)
		Next
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Answers are recomputed from each radicand before the base update runs.
	''' </summary>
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
	''' CalculateSolution runs on each value set before it is wrapped, so answers exist after
	''' ReadElement, which loads only root and radicand. ExerciseIndex records each exercise's
	''' position, which EditItem uses for the answer bank.
	''' </summary>
	Public Overrides Sub CreateExercises()
		Items.Clear()
		For i As Integer = 0 To ValueSets.Count - 1
			ValueSets(i).CalculateSolution()
			Items.Add(New RootsExercise(ValueSets(i)) With {.ExerciseIndex = i})
		Next
	End Sub

#Region "XML"

	Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As RootsValueSet In ValueSets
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

	''' <summary>
	''' General properties and base data are read first. The value sets are then replaced, not
	''' appended to.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing Then Return
		XmlUtilities.ReadProperties(iterator, Me, "General", False)
		MyBase.ReadElement(iterator)
		ValueSets.Clear()
		' The first ValueSets element found is used, and the current node itself can match. If
		' there is none, the set stays empty. Each child element of it is read as one value set.
		Dim node As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		If Not node.MoveNext() Then Return
		Dim children As XPathNodeIterator = node.Current.SelectChildren(XPathNodeType.Element)
		While children.MoveNext()
			Dim vs As New RootsValueSet
			' Only root and radicand are read, the two attributes RootsValueSet.WriteXml writes.
			' Answer is recomputed later by CreateExercises.
			vs.Root = CInt(children.Current.GetAttribute("root", String.Empty))
			vs.Radicand = CInt(children.Current.GetAttribute("radicand", String.Empty))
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
	''' An item is edited only when it is an Exercise whose ItemType is Exercise. When Edit
	''' succeeds, the answer bank entry at its ExerciseIndex takes the new answer string.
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
	''' The copy gets a collection from ValueSets.Clone in place of the one MemberwiseClone left
	''' shared, and then the base Clone(t) finishes it.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim t As Roots = DirectCast(MemberwiseClone(), Roots)
		t._valueSets = DirectCast(ValueSets.Clone, TCollection(Of RootsValueSet))
		Return DirectCast(Clone(t), Roots)
	End Function

End Class

Public Class RootsValueSet
	Implements ICloneable

	''' <summary> 2 for a square root, 3 for a cube root. </summary>
	Public Property Root As Integer = 2
	Public Property Radicand As Integer
	Public Property Answer As Integer

	''' <summary> The whole root: 144 under a square root gives 12, 27 under a cube root 3. </summary>
	Public Sub CalculateSolution()
		' Math.Round absorbs floating error. 1/3 is not exact as a Double, so 27 ^ (1/3) can land
		' just off 3, and rounding brings it back to 3.
		Answer = CInt(Math.Round(Radicand ^ (1 / Root)))
	End Sub

	''' <summary>
	''' Values are written with the invariant culture, as plain digits without group separators.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		writer.WriteAttributeString("root", Root.ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("radicand", Radicand.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary>
	''' Root, Radicand and Answer are all Integers, so the memberwise copy is independent of the
	''' original.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return MemberwiseClone()
	End Function

End Class

''' <summary> "³√27 = 3": the root sign is drawn before the radicand, its bar over it. </summary>
Public Class RootsExercise
	Inherits QuestionAnswerExercise

	Friend Property ValueSet As RootsValueSet
	''' <summary>
	''' This draws the root sign. Its width is added to the exercise, and it pushes every label from
	''' the radicand onward to the right.
	''' </summary>
	Private m_symbol As New RootSymbol

	Public Sub New(ByVal myValueSet As RootsValueSet)
		ValueSet = myValueSet
	End Sub

	''' <summary>
	''' The index label comes before the radicand. SetLocationLeft moves only the labels after it,
	''' so the index stays ahead of the sign.
	''' </summary>
	Protected Overrides ReadOnly Property LabelKeys As String() = {"index", "radicand", "equals", "answer"}

	Protected Overrides Function LabelText(key As String) As String
		Select Case key
			Case "index"
				' Only a root other than 2 gets an index, written through Superscript; a square
				' root shows none.
				Return If(ValueSet.Root = 2, String.Empty, Superscript(ValueSet.Root))
			Case "radicand"
				Return CStr(ValueSet.Radicand)
			Case "equals"
				Return My.Resources.SymbolEquivalent
			Case Else
				' Case Else supplies the "answer" label.
				Return CStr(ValueSet.Answer)
		End Select
	End Function

	Public Overrides Sub CalculateSolution()
		ValueSet.CalculateSolution()
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		MyBase.RefreshStructureFormat(font, color, keyColor)
		' The sign's size follows the font, so it is recomputed whenever the format is refreshed.
		m_symbol.CalculateDimensions(font)
		m_symbol.Color = color
	End Sub

	Public Overrides Sub CalculateDimensions()
		MyBase.CalculateDimensions()
		' Both widths grow by the sign's width, matching the shift that SetLocationLeft applies.
		InnerWidth += m_symbol.CheckBoxWidth
		OuterWidth += m_symbol.CheckBoxWidth
	End Sub

	''' <summary> The labels from the radicand on move right by the sign's width. </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		' With a sign width w, the radicand, equals and answer move right by w. The sign then
		' fills the gap: its Left is the radicand's new Left minus w, and its bar is as long as
		' the radicand is wide.
		Dim w As Integer = m_symbol.CheckBoxWidth
		For Each key As String In {"radicand", "equals", "answer"}
			Labels(key).Left += w
		Next
		Lines("answerLine").X1 += w
		Lines("answerLine").X2 += w
		m_symbol.Left = Labels("radicand").Left - w
		m_symbol.TailLength = Labels("radicand").Width
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		m_symbol.Top = top
	End Sub

	''' <summary>
	''' The sign is not one of the labels, so every move applied to the labels has to be applied to
	''' it as well.
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)
		m_symbol.Left += leftAdjustment
	End Sub

	Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)
		m_symbol.Top += topAdjustment
	End Sub

	Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
		MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		' The sign is drawn after the labels and with the same offsets and zoom.
		m_symbol.Draw(graphics, offsetLeft, offsetTop, zoom)
	End Sub

	Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		Return ValueSet.WriteXml(writer)
	End Function

	Public Overrides Function Clone() As Object
		Dim exercise As RootsExercise = DirectCast(MemberwiseClone(), RootsExercise)
		exercise.ValueSet = DirectCast(ValueSet.Clone(), RootsValueSet)
		' The copy gets its own sign, so laying out one exercise does not move the other's symbol.
		exercise.m_symbol = DirectCast(m_symbol.Clone(), RootSymbol)
		Return MyBase.Clone(exercise)
	End Function

End Class
