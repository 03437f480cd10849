' Holds the settings for the fraction factors in multiplication word problems: a "|"-separated
' list of allowed denominators, a reducible flag, a lowest-terms flag, and a nested
' cardinal-number settings object. GetProperties shows these settings in a property grid, in a new
' subcategory with the nested settings appended after the three own entries. WriteProperties and
' ReadProperties save and load them under one XML element named by the prefix: first the general
' properties, then the nested cardinal-number settings. Clone gives the copy its own
' cardinal-number object, so editing one instance does not change the other.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Design
Imports System.Reflection
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters

Namespace FractionWordProblems
	Public Class FractionsMultiplicationFactor
		Implements ICloneable

		Public Sub New()
			MyBase.New()
		End Sub

		Public Function Clone() As Object Implements ICloneable.Clone
			' MemberwiseClone copies the strings and flags. CardinalNumbers is a reference, so the
			' copy is given its own instance.
			Dim copy As FractionsMultiplicationFactor = DirectCast(Me.MemberwiseClone(), FractionsMultiplicationFactor)
			copy._cardinalNumbers = DirectCast(Me._cardinalNumbers.Clone(), FractionsCardinalNumberProperties)
			Return copy
		End Function

		''' <summary>
		''' The default offers five denominators, 3, 4, 5, 6 and 8, joined with "|", the same form
		''' the denominator editor and converter attached below work with.
		''' </summary>
		Private _denominators As String = "3" & "|" & "4" & "|" & "5" & "|" & "6" & "|" & "8"
		<Browsable(True)> _
		<Editor(GetType(EditorOperationsDenominators), GetType(UITypeEditor))> _
		<TypeConverter(GetType(ConverterGeneric))> _
		Public Property Denominators() As String
			Get
				Return _denominators
			End Get
			Set(ByVal value As String)
				_denominators = value
			End Set
		End Property

		Private _lowestTerms As Boolean
		<Browsable(True)> _
		<PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
		Public Property LowestTerms() As Boolean
			Get
				Return _lowestTerms
			End Get
			Set(ByVal value As Boolean)
				_lowestTerms = value
			End Set
		End Property

		Private _reducible As Boolean
		<Browsable(True)> _
		<PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
		Public Property Reducible() As Boolean
			Get
				Return _reducible
			End Get
			Set(ByVal value As Boolean)
				_reducible = value
			End Set
		End Property

		''' <summary>
		''' Created here so that a new instance always has cardinal-number settings. Clone,
		''' GetProperties, WriteProperties and ReadProperties all call into this object without
		''' checking it for Nothing.
		''' </summary>
		Private _cardinalNumbers As New FractionsCardinalNumberProperties
		Public Property CardinalNumbers() As FractionsCardinalNumberProperties
			Get
				Return _cardinalNumbers
			End Get
			Set(ByVal value As FractionsCardinalNumberProperties)
				_cardinalNumbers = value
			End Set
		End Property

		Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
			' The grid is used straight away to add the subcategory, so a missing grid is rejected
			' before anything is appended.
			If propGrid Is Nothing Then
				Throw New ArgumentNullException("propGrid")
			End If
			Dim subcatEnum As PropertyEnumerator = Nothing
			Dim propEnum As PropertyEnumerator = Nothing

			subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
			propEnum = propGrid.AppendProperty(subcatEnum, 1, "Denominators", Me, "Denominators", "")
			' Each entry is tagged ExerciseSetGenerate, which lets code reading the grid tell
			' these settings apart from other properties.
			propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propEnum.Property.Comment = "Sets the possible denominator values."
			propEnum = propGrid.AppendProperty(subcatEnum, 2, "Favor Reducible", Me, "Reducible", "")
			propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			propEnum.Property.Value.Look = New PropertyCheckboxLook
			propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propEnum.Property.Comment = "Where possible fractions are generated that can be reduced. Select denominators compatible with reduction: i.e. 4,10,12 and not 7,11,13. Selecting Lowest Terms option negates this option."
			propEnum = propGrid.AppendProperty(subcatEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
			propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			propEnum.Property.Value.Look = New PropertyCheckboxLook
			propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
			propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

			' The nested settings are added under this same subcategory, not under the parent
			' category, so they appear below Lowest Terms.
			Me.CardinalNumbers.GetProperties(propGrid, subcatEnum, "Cardinal Numbers")
		End Sub

		Public Function WriteProperties(ByVal writer As XmlWriter, ByVal prefix As String) As XmlWriter
			' With no writer, nothing is written and Nothing is returned to the caller.
			If Not writer Is Nothing Then
				writer.WriteStartElement(prefix)

				' Each helper returns the writer to keep using, so the result is reassigned before
				' the nested settings are written into the same open element.
				writer = XmlUtilities.WriteProperties(writer, Me, "General")
				writer = Me.CardinalNumbers.WriteProperties(writer)
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		Public Function ReadProperties(ByVal iterator As XPathNodeIterator, ByVal prefix As String) As Boolean
			' Finds the element named by prefix among the current node's descendants, counting the
			' current node itself, in the namespace the writer side is expected to use.
			Dim descendantIterator As XPathNodeIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
			' A missing element is not an error: the current values stay unchanged and True is
			' returned, as on every path.
			If Not descendantIterator.MoveNext() Then Return True
			Dim childIterator As XPathNodeIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
			' Both readers get the same child iterator, so the general properties and the
			' cardinal-number settings are read from the same set of child elements.
			If childIterator.Count > 0 Then
				XmlUtilities.ReadProperties(childIterator, Me, "General", False)
				Me.CardinalNumbers.ReadProperties(childIterator)
			End If
			Return True
		End Function

	End Class
End Namespace
