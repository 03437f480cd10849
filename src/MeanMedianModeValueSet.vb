Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' The numbers of one exercise and the asked values (Mean, Median, Mode, Range), each with its answer.
''' </summary>
Public Class MeanMedianModeValueSet
	Implements ICloneable

	''' <summary>
	''' The exercise's numbers in the order they were given. IsEqual compares them position by
	''' position, and NumbersText prints them in this order.
	''' </summary>
	Public Property Numbers As New TCollection(Of Decimal)
	Public Property Elements As New TCollection(Of MeanMedianModeElement)

	''' <summary> operations holds the codes 1 = mean, 2 = median, 3 = mode, 4 = range. </summary>
	Public Sub LoadValues(ByVal numberSet As TCollection(Of Decimal), ByVal operations As ArrayList)
		' A new collection is used instead of clearing the old one, so a caller can pass the
		' current Numbers back in without emptying it before AddRange copies it.
		Numbers = New TCollection(Of Decimal)
		Numbers.AddRange(numberSet)
		' Each operation code adds one element, so a repeated code gives a repeated element. An
		' empty list gives a value set with numbers but no asked values.
		Elements.Clear()
		For Each code As Integer In operations
			' Calculate reads Numbers, so this loop must run after the AddRange above.
			Elements.Add(New MeanMedianModeElement(code, Calculate(code)))
		Next
	End Sub

	''' <summary>
	''' The comparison depends on order: {1, 2} and {2, 1} are not equal, and neither are sets of
	''' different lengths.
	''' </summary>
	Public Function IsEqual(ByVal numberSet As TCollection(Of Decimal)) As Boolean
		If numberSet.Count <> Numbers.Count Then Return False
		For i As Integer = 0 To Numbers.Count - 1
			If numberSet(i) <> Numbers(i) Then Return False
		Next
		Return True
	End Function

	Public Function NumbersText() As String
		' The numbers use the same format as the answers, so they match on the sheet.
		Return String.Join(", ", Numbers.Select(Function(n) FormatValue(n)))
	End Function

	Private Function Calculate(ByVal code As Integer) As String
		' A sorted copy is used for the median and range, and Numbers keeps its given order.
		Dim sorted As List(Of Decimal) = Numbers.OrderBy(Function(n) n).ToList()
		' With no numbers, every answer is an empty string. This guard also keeps Max and
		' sorted(0) below from running on an empty list.
		If sorted.Count = 0 Then Return String.Empty
		Select Case code
			Case 1
				' The mean is rounded to two places with Decimal.Round, which rounds halves to
				' even. For example, 1, 2 and 4 give 7 / 3, which becomes 2.33.
				Return FormatValue(Decimal.Round(sorted.Sum() / sorted.Count, 2))
			Case 2
				' Integer division picks the upper middle. With 5 numbers, middle = 2 and
				' sorted(2) is the median. With 4 numbers, sorted(1) and sorted(2) are averaged.
				Dim middle As Integer = sorted.Count \ 2
				If sorted.Count Mod 2 = 1 Then Return FormatValue(sorted(middle))
				Return FormatValue((sorted(middle - 1) + sorted(middle)) / 2)
			Case 3
				' Every value that occurs most often, or "None" when no value repeats.
				Dim groups = sorted.GroupBy(Function(n) n).ToList()
				' For 2, 3, 3, 5, 5 the largest group count is 2, so the answer is "3, 5". If
				' every value is distinct, the count is 1 and the answer is "None".
				Dim most As Integer = groups.Max(Function(g) g.Count())
				If most = 1 Then Return "None"
				Return String.Join(", ", groups.Where(Function(g) g.Count() = most).Select(Function(g) FormatValue(g.Key)))
			Case Else
				' Code 4, and any code not matched above, gives the range: highest minus lowest.
				' For example, 3 to 10 gives 7.
				Return FormatValue(sorted(sorted.Count - 1) - sorted(0))
		End Select
	End Function

	Private Shared Function FormatValue(ByVal value As Decimal) As String
		' The format groups thousands, keeps at most two decimals and drops trailing zeros. For
		' example, 1234.5 becomes "1,234.5" and 2.00 becomes "2", with the separators of the
		' current culture.
		Return value.ToString("#,0.##", CultureInfo.CurrentCulture)
	End Function

	''' <summary>
	''' Only the numbers and operation codes are saved. The answers are not stored; ReadXml rebuilds
	''' them through LoadValues.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		writer.WriteStartElement("numbers")
		For Each n As Decimal In Numbers
			' Invariant culture keeps the saved text readable by Decimal.Parse in ReadXml under
			' any user culture.
			writer.WriteElementString("number", n.ToString(CultureInfo.InvariantCulture))
		Next
		writer.WriteEndElement()
		writer.WriteStartElement("elements")
		For Each e As MeanMedianModeElement In Elements
			writer.WriteElementString("element", e.Code.ToString(CultureInfo.InvariantCulture))
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()
		Return writer
	End Function

	''' <summary> iterator holds the children of a valueSet element: numbers, then elements. </summary>
	Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
		Dim numberSet As New TCollection(Of Decimal)
		Dim operations As New ArrayList
		' Each child of the valueSet is read in turn. A child named "numbers" supplies decimals,
		' and any other child is read as a list of integer operation codes.
		While iterator.MoveNext()
			Dim children As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
			While children.MoveNext()
				' The parent node's name decides how each grandchild's text is parsed.
				If iterator.Current.Name = "numbers" Then
					numberSet.Add(Decimal.Parse(children.Current.Value, CultureInfo.InvariantCulture))
				Else
					operations.Add(Integer.Parse(children.Current.Value, CultureInfo.InvariantCulture))
				End If
			End While
		End While
		' Recomputes every answer from the numbers that were read.
		LoadValues(numberSet, operations)
	End Sub

	Public Function Clone() As Object Implements ICloneable.Clone
		' MemberwiseClone would share the two collections with the original, so each is replaced
		' with its own Clone.
		Dim copy As MeanMedianModeValueSet = DirectCast(MemberwiseClone(), MeanMedianModeValueSet)
		copy.Numbers = DirectCast(Numbers.Clone, TCollection(Of Decimal))
		copy.Elements = DirectCast(Elements.Clone, TCollection(Of MeanMedianModeElement))
		Return copy
	End Function

End Class

Public Class MeanMedianModeElement

	Public Property Code As Integer
	Public Property Label As String
	Public Property Value As String

	Public Sub New(ByVal code As Integer, ByVal value As String)
		Me.Code = code
		' The code is clamped into 1 to 4 before indexing. Code 0 or below gets "Mean", and 5 or
		' above gets "Range".
		Me.Label = {"Mean", "Median", "Mode", "Range"}(Math.Min(Math.Max(code, 1), 4) - 1)
		Me.Value = value
	End Sub

End Class

''' <summary>
''' The numbers on one line, then a line per asked value: its name, and the answer on an answer line.
''' </summary>
Public Class MeanMedianModeTable
	Implements ICloneable

	''' <summary>
	''' The labels hold "numbers" first, then a name and answer pair for each element in order.
	''' Height and SetLocationTop depend on this layout.
	''' </summary>
	Private _labels As New XLabelCollection
	Private _lines As New XLineCollection
	''' <summary>
	''' Set by Refresh and read by SetLocationLeft, so Refresh must run before the table is
	''' positioned.
	''' </summary>
	Private _answerWidth As Integer

	Public Property Width As Integer
	Public Property Height As Integer

	Public Sub Build(ByVal valueSet As MeanMedianModeValueSet)
		_labels.Clear()
		_lines.Clear()
		_labels.Add(New XLabel With {.Text = valueSet.NumbersText(), .Alignment = StringAlignment.Near}, "numbers")
		For Each element As MeanMedianModeElement In valueSet.Elements
			' Keys end in the element's code. SetLocationTop recovers that code from the answer
			' key to find the matching answer line.
			_labels.Add(New XLabel With {.Text = element.Label & ":", .Alignment = StringAlignment.Near, .Tag1 = "name"}, "name" & element.Code)
			_labels.Add(New XLabel With {.Text = element.Value, .Alignment = StringAlignment.Near, .Tag1 = "answer"}, "answer" & element.Code)
			_lines.Add(New XLine, "answerLine" & element.Code)
		Next
	End Sub

	Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		_answerWidth = 0
		Dim nameWidth, lineHeight As Integer
		For Each label As XLabel In _labels
			label.Font = font
			' Only answers take the key color. Names and the numbers line take the plain color.
			label.Color = If(label.Tag1 = "answer", keyColor, color)
			label.CalculateDimensions()
			If label.Tag1 = "name" Then nameWidth = Math.Max(nameWidth, label.Width)
			If label.Tag1 = "answer" Then _answerWidth = Math.Max(_answerWidth, label.Width)
			lineHeight = Math.Max(lineHeight, label.Height)
		Next
		' The answer column is at least three line heights wide, so an answer line stays usable
		' when the answer is short. For example, lineHeight 14 gives at least 42.
		_answerWidth = Math.Max(_answerWidth, lineHeight * 3)
		For Each line As XLine In _lines
			line.Color = color
		Next
		' The width is the wider of the numbers line and the name column plus a 6-unit gap plus
		' the answer column. For example, numbers 120, names 40 and answers 42 give max(120, 88) =
		' 120.
		Width = Math.Max(_labels("numbers").Width, nameWidth + 6 + _answerWidth)
		' With n elements there are 2n + 1 labels, which gives n + 1 rows and 4n units of gaps.
		' For example, n = 4 and lineHeight 14 give 5 × 14 + 16 = 86.
		Height = lineHeight * ((_labels.Count + 1) \ 2) + 4 * (_labels.Count \ 2)
	End Sub

	''' <summary>
	''' Label widths from Refresh are needed here, because the name column is measured again.
	''' </summary>
	Public Sub SetLocationLeft(ByVal left As Integer)
		Dim nameWidth As Integer
		For Each label As XLabel In _labels
			If label.Tag1 = "name" Then nameWidth = Math.Max(nameWidth, label.Width)
		Next
		For Each label As XLabel In _labels
			' Answers start 6 units past the widest name, the same gap used in Width.
			label.Left = If(label.Tag1 = "answer", left + nameWidth + 6, left)
		Next
		For Each line As XLine In _lines
			line.X1 = left + nameWidth + 6
			line.X2 = line.X1 + _answerWidth
		Next
	End Sub

	Public Sub SetLocationTop(ByVal top As Integer)
		Dim y As Integer = top
		For Each label As XLabel In _labels
			' y moves down only on name labels, so each answer shares its name's row. For example,
			' with top 10 and heights of 14, the numbers sit at 10, the first name and answer at
			' 28, and the next name at 46.
			If label.Tag1 <> "answer" AndAlso label.Key <> "numbers" Then y += label.Height + 4
			label.Top = If(label.Key = "numbers", top, y)
			If label.Tag1 = "answer" Then
				' Substring(6) strips "answer" from the key and leaves the element code.
				Dim line As XLine = _lines("answerLine" & label.Key.Substring(6))
				' The line sits at the bottom edge of its answer text.
				line.Y1 = y + label.Height
				line.Y2 = line.Y1
			End If
		Next
	End Sub

	Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		For Each label As XLabel In _labels
			label.Left += leftAdjustment
		Next
		For Each line As XLine In _lines
			line.X1 += leftAdjustment
			line.X2 += leftAdjustment
		Next
	End Sub

	Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		For Each label As XLabel In _labels
			label.Top += topAdjustment
		Next
		For Each line As XLine In _lines
			line.Y1 += topAdjustment
			line.Y2 += topAdjustment
		Next
	End Sub

	''' <summary>
	''' Only the color changes, so no re-measuring or repositioning is needed.
	''' </summary>
	Public Sub ApplyKeyColorChange(ByVal keyColor As Color)
		For Each label As XLabel In _labels
			If label.Tag1 = "answer" Then label.Color = keyColor
		Next
	End Sub

	Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
		For Each line As XLine In _lines
			line.Visible = visible
		Next
	End Sub

	Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		For Each label As XLabel In _labels
			' Answers are drawn only for the key. Answer lines depend on visibility alone.
			If label.Tag1 <> "answer" OrElse drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		Next
		For Each line As XLine In _lines
			If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
		Next
	End Sub

	Public Function Clone() As Object Implements ICloneable.Clone
		' Gives the copy its own label and line collections, which are positioned and colored
		' separately.
		Dim copy As MeanMedianModeTable = DirectCast(MemberwiseClone(), MeanMedianModeTable)
		copy._labels = DirectCast(_labels.Clone, XLabelCollection)
		copy._lines = DirectCast(_lines.Clone, XLineCollection)
		Return copy
	End Function

End Class
