' Holds one secret-trails value set: a list of decimal values, a trail of indexes into that list,
' and the solution derived from them. AddTrail or ReadXml must supply the trail before
' CalculateSolution or WriteXml runs, since both walk it. WriteXml and ReadXml persist operation,
' trail size, solution, values and trail in one fixed order, and Clone yields a shallow copy.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Puzzles
Public Class SecretTrailsValueSet
	Implements ICloneable


#Region "Private Variables"

	''' <summary>
	''' Indexes into Values in trail order; Nothing until AddTrail or ReadXml sets it.
	''' </summary>
	Private _trail() As Integer
	Private _operation As SecretTrailsOperationEnumeration
	Private _trailSize As SecretTrailsTrailSizeEnumeration
	''' <summary>
	''' Created once in the constructor and never replaced; ReadXml clears and refills it in place.
	''' </summary>
	Private _values As MyCollections.TCollection(Of Decimal)
	Private _solution As Decimal

#End Region


#Region "Public Properties"

	Public Property Operation() As SecretTrailsOperationEnumeration
		Get
			Return _operation
		End Get
		Set(value As SecretTrailsOperationEnumeration)
			_operation = value
		End Set
	End Property

	Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
		Get
			Return _trailSize
		End Get
		Set(value As SecretTrailsTrailSizeEnumeration)
			_trailSize = value
		End Set
	End Property

	Public ReadOnly Property Values() As MyCollections.TCollection(Of Decimal)
		Get
			Return _values
		End Get
	End Property

	Public Property Solution() As Decimal
		Get
			Return _solution
		End Get
		Set(ByVal value As Decimal)
			_solution = value
		End Set
	End Property

#End Region


#Region "Constructors"

	Public Sub New()
		_values = New MyCollections.TCollection(Of Decimal)
	End Sub

#End Region


#Region "Public Methods"

	''' <summary>
	''' Stores the caller's array itself, not a copy, so later changes the caller makes to it show
	''' up here.
	''' </summary>
	Public Sub AddTrail(ByVal trail() As Integer)
		_trail = trail
	End Sub

	''' <summary>
	''' Returns the stored array itself; altering it changes the trail that CalculateSolution and
	''' WriteXml use.
	''' </summary>
	Public Function AcquireTrail() As Integer()
		Return _trail
	End Function

	Public Sub CalculateSolution()


		' The local total hides the field of the same name and is stored through the property
		' after the loop. It sums the values at every trail index except the last: trail {3, 0, 5,
		' 2} adds Values(3) + Values(0) + Values(5); a trail of zero or one entries leaves the sum
		' 0.
		Dim _solution As Decimal
		For n As Integer = 0 To _trail.Length - 2
			_solution += Values(_trail(n))
		Next
		Solution = _solution

		'only way to get to subtraction now is adding by 4 values. 
		'in the new system we need to make the target number the first number, 
		'the result of the addition the solution
		If Operation = SecretTrailsOperationEnumeration.Subtraction Then
			' With trail {0, 1, 2} and Values {4, 6, 9}, the sum is 10, so Values(0) becomes 10
			' and Solution becomes 4; calling this again would sum the changed values.
			Dim temp As Decimal = Values(_trail(0))
			Values(_trail(0)) = Solution
			Solution = temp
		End If

	End Sub


	Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

		If writer IsNot Nothing Then
			writer.WriteStartElement("valueSet")

			' Enums are written as their integer values, which ReadXml converts back with CType.
			writer.WriteAttributeString("operation", CInt(Operation))
			writer.WriteAttributeString("trailSize", CInt(TrailSize))
			writer.WriteAttributeString("solution", Solution.ToString(Globalization.CultureInfo.InvariantCulture))

			writer.WriteStartElement("values")
			For Each number As Decimal In Values
				writer.WriteElementString("value", number.ToString(Globalization.CultureInfo.InvariantCulture))
			Next
			writer.WriteEndElement()

			' The whole trail is written, including the last index that CalculateSolution skips.
			writer.WriteStartElement("trail")
			For n As Integer = 0 To _trail.Length - 1
				writer.WriteElementString("value", _trail(n).ToString(Globalization.CultureInfo.InvariantCulture))
			Next
			writer.WriteEndElement()

			writer.WriteEndElement()
		End If
		Return writer
	End Function

	Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

		If iterator IsNot Nothing Then

			' Attributes are read by position, so they must stay in the order WriteXml writes
			' them: operation, trailSize, solution.
			iterator.Current.MoveToFirstAttribute()
			Operation = CType(iterator.Current.Value, SecretTrailsOperationEnumeration)
			iterator.Current.MoveToNextAttribute()
			TrailSize = CType(iterator.Current.Value, SecretTrailsTrailSizeEnumeration)
			iterator.Current.MoveToNextAttribute()
			Solution = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
			iterator.Current.MoveToParent()
			' The caller's iterator must yield the values element next and then the trail element;
			' each MoveNext here steps to the next of them.
			iterator.MoveNext()

			Values.Clear()
			Dim numbers As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
			If numbers.Count > 0 Then
				Dim value As Decimal
				Do While numbers.MoveNext
					value = MyMath.Utilities.DecimalStringToInvariantDecimal(numbers.Current.Value)
					Values.Add(value)
				Loop
			End If
			iterator.MoveNext()

			Dim nodes As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
			Dim trailIndex As Integer
			If nodes.Count > 0 Then
				Dim trailValue As Integer
				Do While nodes.MoveNext()
					trailValue = MyMath.Utilities.IntegerStringToInvariantInteger(nodes.Current.Value)
					' The array grows by one element per trail node, so n nodes give a trail of
					' length n; with no nodes the previous trail is kept.
					ReDim Preserve _trail(trailIndex)
					_trail(trailIndex) = trailValue
					trailIndex += 1
				Loop
			End If

		End If

	End Sub

	Public Function Clone() As Object Implements ICloneable.Clone
		' MemberwiseClone is shallow: the copy shares the Values collection and the trail array,
		' so the Subtraction swap in CalculateSolution on one also changes the other's values.
		Return MyBase.MemberwiseClone()
	End Function


#End Region


End Class
End Namespace
