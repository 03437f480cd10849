' Holds one multiplication word problem: its numbers, template, names and objects, from which
' CreateQuestion builds the problem text and solution through ProblemsMultiplicationUtilities.
' WriteXml saves only the finished text and solution. ReadXml accepts either that form or, when
' both are blank, reads the inputs from the parent element and builds the question again.
Namespace WordProblems
	''' <summary>
	''' Contains the values for a single question, options, plus a unique index
	''' </summary>
	Public Class ProblemsMultiplicationValueSet
		Implements System.ICloneable

		'Public Properties
		Public Property ItemIndex() As Integer
		Public Property Value1() As Integer
		Public Property Value2() As Integer
		Public Property Result() As Integer

		'Display Properties
		Public Property ProblemText() As String = String.Empty
		Public Property ProblemTemplate() As String = String.Empty
		Public Property Solution() As String = String.Empty

		Public Property SingularObject() As String = String.Empty
		Public Property PluralObject() As String = String.Empty
		Public Property Name1() As String = String.Empty
		Public Property Name2() As String = String.Empty
		Public Property NameMale1() As String = String.Empty
		Public Property NameMale2() As String = String.Empty
		Public Property NameFemale1() As String = String.Empty
		Public Property NameFemale2() As String = String.Empty

		Public Property NumberFormat() As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

		''' <summary>
		''' Must run after the inputs are set; the names, objects and number format reach the output
		''' only through this call.
		''' </summary>
		Public Sub CreateQuestion()
			Solution = ProblemsMultiplicationUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result)
			ProblemText = ProblemsMultiplicationUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, NumberFormat)
		End Sub

		''' <summary>
		''' Only the built text and solution are written, not the inputs they came from.
		''' </summary>
		Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
			If writer Is Nothing = False Then
				writer.WriteStartElement("valueSet")
				writer.WriteAttributeString("problemText", ProblemText)
				writer.WriteAttributeString("solution", Solution)
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
			If myIterator Is Nothing = False Then
				' Attribute names are matched without regard to case; only problemText and
				' solution are kept, and any other attribute is ignored.
				myIterator.Current.MoveToFirstAttribute()
				Select Case myIterator.Current.Name.ToLowerInvariant
					Case "problemText".ToLowerInvariant : ProblemText = myIterator.Current.Value
					Case "solution".ToLowerInvariant : Solution = myIterator.Current.Value
				End Select
				While myIterator.Current.MoveToNextAttribute()
					Select Case myIterator.Current.Name.ToLowerInvariant
						Case "problemText".ToLowerInvariant : ProblemText = myIterator.Current.Value
						Case "solution".ToLowerInvariant : Solution = myIterator.Current.Value
					End Select
				End While
			End If
			' With no finished text or solution, the inputs come from the parent element. Its
			' first attribute becomes ItemIndex whatever its name; the male and female names are
			' not read and stay empty.
			If ProblemText.Trim = String.Empty AndAlso Solution.Trim = String.Empty Then
				myIterator.Current.MoveToParent()
				If myIterator Is Nothing = False Then
					myIterator.Current.MoveToFirstAttribute()
					ItemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(myIterator.Current.Value)
					While myIterator.Current.MoveToNextAttribute()
						Select Case myIterator.Current.Name.ToLowerInvariant
							Case "value1".ToLowerInvariant : Value1 = CInt(myIterator.Current.Value)
							Case "value2".ToLowerInvariant : Value2 = CInt(myIterator.Current.Value)
							Case "result".ToLowerInvariant : Result = CInt(myIterator.Current.Value)
							Case "problemtemplate".ToLowerInvariant : ProblemTemplate = myIterator.Current.Value
							Case "singularobject".ToLowerInvariant : SingularObject = myIterator.Current.Value
							Case "pluralobject".ToLowerInvariant : PluralObject = myIterator.Current.Value
							Case "name1".ToLowerInvariant : Name1 = myIterator.Current.Value
							Case "name2".ToLowerInvariant : Name2 = myIterator.Current.Value
							Case "numberformat".ToLowerInvariant : NumberFormat = CType(CInt(myIterator.Current.Value), NumberFormatType)
						End Select
					End While
				End If
				CreateQuestion()
			End If
		End Sub

		''' <summary>
		''' Every property is an Integer, String or enum, so the shallow copy shares nothing that
		''' can change.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Return Me.MemberwiseClone()
		End Function

	End Class
End Namespace
