' Generates and serializes one equivalent-fractions exercise. AddEquivalents fills Fractions with
' the base fraction followed by copies scaled by random multipliers. SetHiddenValues then marks
' which numerators or denominators are blanked, and AcquireFormattedSolution lists the blanked
' values as the answer. WriteXml and ReadXml store the settings, the base fraction and the list in
' a fixed attribute and element order that the reader depends on. Clone gives the copy its own
' fraction collection, so the copy can be regenerated without changing the original's list.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Fractions

	''' <summary>
	''' Class that acts as a function object to generate
	''' a collection of equivalent fractions (Adding up).
	''' </summary>
	Public Class EquivalentFractionsValueSet
		Implements ICloneable

		Private _baseFraction As Fraction
		Public Property BaseFraction() As Fraction
			Get
				Return _baseFraction
			End Get
			Set(value As Fraction)
				_baseFraction = value
			End Set
		End Property

		Private _fractions As New TCollection(Of Fraction)
		Public ReadOnly Property Fractions() As TCollection(Of Fraction)
			Get
				Return _fractions
			End Get
		End Property

		Private _numberOfEquivalents As Integer
		Public Property NumberOfEquivalents() As Integer
			Get
				Return _numberOfEquivalents
			End Get
			Set(value As Integer)
				_numberOfEquivalents = value
			End Set
		End Property

		Private _hiddenValues As Integer
		Public Property HiddenValues() As Integer
			Get
				Return _hiddenValues
			End Get
			Set(value As Integer)
				_hiddenValues = value
			End Set
		End Property

		Public Sub AddEquivalents()
			Dim fraction As Fraction

			Dim num As Long = BaseFraction.Numerator
			Dim den As Long = BaseFraction.Denominator

			' Clearing first makes repeated calls regenerate rather than append, and the base
			' values always sit at index 0.
			Fractions.Clear()

			fraction = New Fraction(num, den, 0)
			Fractions.Add(fraction)
			Dim multiple As Integer, previousMultiple As Integer
			' The loop runs NumberOfEquivalents + 1 times, so NumberOfEquivalents = 0 gives two
			' fractions in all; for 2/3 with multipliers 4 then 7 the list is 2/3, 8/12, 14/21.
			For i As Integer = 0 To NumberOfEquivalents
				' Both variables start at 0, so the first pass always draws; after that the redraw
				' keeps the same multiplier from appearing twice in a row, though non-adjacent
				' repeats can occur.
				While multiple = previousMultiple
					multiple = MyMath.Utilities.GetRandomInteger(2, 11)
				End While
				previousMultiple = multiple
				Dim numerator As Long = num * previousMultiple
				Dim denominator As Long = den * previousMultiple
				fraction = New Fraction(numerator, denominator, 0)
				Fractions.Add(fraction)
			Next
		End Sub

		Public Sub SetHiddenValues()
			For Each fraction As Fraction In Fractions
				fraction.HiddenNumerator = False
				fraction.HiddenDenominator = False
			Next

			' With only the base and one equivalent, exactly one of the two is chosen at random to
			' carry a blank; with more, the base at index 0 stays fully shown and every other
			' entry gets one.
			If Fractions.Count = 2 Then
				If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
					SetHiddenValue(Fractions.Item(0))
				Else
					SetHiddenValue(Fractions.Item(1))
				End If
			Else
				For i As Integer = 1 To Fractions.Count - 1
					SetHiddenValue(Fractions.Item(i))
				Next
			End If
		End Sub

		Private Sub SetHiddenValue(fraction As Fraction)
			Dim choice As Integer
			' Mixed draws a random choice for each fraction, while any other setting is used
			' directly; a value matching neither Numerators nor Denominators leaves the fraction
			' unhidden.
			If HiddenValues = HiddenValuesEnumeration.Mixed Then
				choice = MyMath.Utilities.GetRandomInteger(0, 2)
			Else
				choice = HiddenValues
			End If
			Select Case choice
				Case HiddenValuesEnumeration.Numerators
					fraction.HiddenNumerator = True
				Case HiddenValuesEnumeration.Denominators
					fraction.HiddenDenominator = True
			End Select
		End Sub

		Public Function AcquireFormattedSolution() As String
			Dim toReturn As String = String.Empty

			For Each fraction As Fraction In Fractions
				' A hidden numerator takes precedence, so each fraction contributes at most one
				' value.
				If (fraction.HiddenNumerator) Then
					toReturn += fraction.Numerator & ", "
				ElseIf (fraction.HiddenDenominator) Then
					toReturn += fraction.Denominator & ", "
				End If
			Next

			' Drops the trailing separator, so "8, 14, " becomes "8, 14"; with no hidden values
			' the empty string is returned.
			If toReturn.Length > 1 Then
				toReturn = toReturn.Substring(0, toReturn.Length - 2)
			End If

			Return toReturn
		End Function

		''' <summary>
		''' Writes the XML for the Valueset.
		''' </summary>
		''' <param name="writer">An <see cref="XmlWriter"/> instance to use to write the XML.</param>
		''' <returns>The given <see cref="XmlWriter"/> which now has the XML for the Valueset written.</returns>
		Public Function WriteXml(writer As XmlWriter) As XmlWriter
			If writer IsNot Nothing Then
				writer.WriteStartElement("valueSet")

				'we write down the attributes that don't change.
				writer.WriteAttributeString("numberOfEquivalents", NumberOfEquivalents.ToString(CultureInfo.InvariantCulture))
				writer.WriteAttributeString("hiddenValues", HiddenValues.ToString(CultureInfo.InvariantCulture))

				'Now we write the common fraction base.
				writer = BaseFraction.WriteXml(writer)

				' ok now write the fractions.
				For Each fraction As Fraction In Fractions
					writer = fraction.WriteXml(writer)
				Next
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		''' <summary>
		''' Takes the input from the given XML and sets values from it.
		''' </summary>
		''' <param name="iterator">An iterator that sets to the correct level of input source.</param>
		Public Sub ReadXml(iterator As XPathNodeIterator)
			If iterator Is Nothing Then Exit Sub

			' Assumes the iterator is positioned on the valueSet element, since attributes are
			' read by position rather than by name.
			iterator.Current.MoveToFirstAttribute()
			NumberOfEquivalents = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

			iterator.Current.MoveToNextAttribute()
			HiddenValues = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

			iterator.Current.MoveToParent()

			Dim newIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
			' The first child element is the base fraction, and each remaining one is added to
			' Fractions in document order.
			newIterator.MoveNext()
			BaseFraction = ReadFraction(newIterator)

			While newIterator.MoveNext()
				Fractions.Add(ReadFraction(newIterator))
			End While
		End Sub

		''' <summary>
		''' Expects the attributes in the order cardinalNumber, numerator, denominator, hiddenNumerator,
		''' hiddenDenominator.
		''' </summary>
		Private Shared Function ReadFraction(iterator As XPathNodeIterator) As Fraction
			iterator.Current.MoveToFirstAttribute()
			Dim cardinalNumber As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

			iterator.Current.MoveToNextAttribute()
			Dim numerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

			iterator.Current.MoveToNextAttribute()
			Dim denominator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

			iterator.Current.MoveToNextAttribute()
			Dim hiddenNumerator As Boolean = CBool(iterator.Current.Value)

			iterator.Current.MoveToNextAttribute()
			Dim hiddenDenominator As Boolean = CBool(iterator.Current.Value)

			' Moving back to the element leaves the caller's iterator where the next MoveNext
			' expects it.
			iterator.Current.MoveToParent()
			Dim fraction As New Fraction(numerator, denominator, cardinalNumber)
			fraction.HiddenNumerator = hiddenNumerator
			fraction.HiddenDenominator = hiddenDenominator

			Return fraction
		End Function

		Public Function Clone() As Object Implements ICloneable.Clone
			Dim copy As EquivalentFractionsValueSet = CType(MemberwiseClone(), EquivalentFractionsValueSet)
			' MemberwiseClone alone would share the collection, so the copy gets a cloned one,
			' while BaseFraction remains a shared reference.
			copy._fractions = CType(Fractions.Clone(), TCollection(Of Fraction))
			Return copy
		End Function
	End Class

End Namespace
