Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Options and value-set steps shared by the numeration activities built on GeneralOperations.
''' </summary>
Friend Module NumerationProperties

	''' <summary> Appends Range High and Range Low (properties RangeHigh, RangeLow) valid from 1 to max. </summary>
	Friend Sub AppendRange(propGrid As PropertyGrid, pec As PropertyEnumerator, target As Object, max As Integer)
		Dim range As String = (1).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & max.ToString("N0", Globalization.CultureInfo.CurrentCulture)
		Dim pe As PropertyEnumerator = propGrid.AppendProperty(pec, 1, "Range High", target, "RangeHigh", "")
		pe.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe = propGrid.AppendProperty(pec, 1, "Range Low", target, "RangeLow", "")
		pe.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
	End Sub

	Friend Sub AppendCheckbox(propGrid As PropertyGrid, pec As PropertyEnumerator, target As Object, label As String, propertyName As String, comment As String)
		Dim pe As PropertyEnumerator = propGrid.AppendProperty(pec, 2, label, target, propertyName, "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe.Property.Value.Look = New PropertyCheckboxLook
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = comment
	End Sub

	''' <summary> 0 = addition, 1 = multiplication; either at random when both or neither are chosen. </summary>
	Friend Function PickOperation(addition As Boolean, multiplication As Boolean) As Integer
		If addition = multiplication Then Return MyMath.Utilities.GetRandomInteger(0, 2)
		Return If(addition, 0, 1)
	End Function

	Friend Sub Shuffle(Of T)(valueSets As TCollection(Of T))
		Dim shuffled As New List(Of T)
		For Each i As Integer In MyMath.Utilities.GetScrambledIntegersList(valueSets.Count)
			shuffled.Add(valueSets(i))
		Next
		valueSets.Clear()
		valueSets.AddRange(shuffled)
	End Sub

	''' <summary>
	''' One iterator per element under the set's ValueSets node, each ready for a value set's ReadXml.
	''' </summary>
	Friend Function ValueSetNodes(iterator As XPathNodeIterator) As List(Of XPathNodeIterator)
		Dim nodes As New List(Of XPathNodeIterator)
		Dim valueSetsNode As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
		If Not valueSetsNode.MoveNext() Then Return nodes
		Dim children As XPathNodeIterator = valueSetsNode.Current.SelectChildren(XPathNodeType.Element)
		While children.MoveNext()
			nodes.Add(children.Current.SelectChildren(XPathNodeType.Element))
		End While
		Return nodes
	End Function

End Module
