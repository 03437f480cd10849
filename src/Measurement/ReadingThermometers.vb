Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Measurement
''' <summary>
''' Thermometers: read the temperature shown (ReadIdentify) or shade the thermometer to a given
''' temperature (ShadeShow, the mercury shows on the key only).
''' </summary>
Public Class ReadingThermometers
	Inherits ConversionOperations

	Private _task As ReadingThermometersActivityEnumeration = ReadingThermometersActivityEnumeration.ReadIdentify
	<Browsable(True)>
	<PropertyValueDisplayedAs("Read and Identify", "Shade and Show")>
	Public Property Task As ReadingThermometersActivityEnumeration
		Get
			Return _task
		End Get
		Set(value As ReadingThermometersActivityEnumeration)
			_task = value
		End Set
	End Property

	Private _scale As ReadingThermometersScaleEnumeration = ReadingThermometersScaleEnumeration.Fahrenheit
	<Browsable(True)>
	<PropertyValueDisplayedAs("Fahrenheit", "Celsius", "Mixed")>
	Public Property Scale As ReadingThermometersScaleEnumeration
		Get
			Return _scale
		End Get
		Set(value As ReadingThermometersScaleEnumeration)
			_scale = value
		End Set
	End Property

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim pec As PropertyEnumerator = GetInitialProperties(propGrid)
		Dim pe As PropertyEnumerator
		pe = propGrid.AppendProperty(pec, 3, "Activity", Me, "Task", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		' Makes the row tall enough for every radio button: 2 for Activity and 3 for Scale.
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets whether temperatures are read from the thermometers or shaded on them."
		pe = propGrid.AppendProperty(pec, 3, "Scale", Me, "Scale", "")
		pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe.Property.Value.Look = New PropertyRadioButtonLook
		pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
		pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe.Property.Comment = "Sets the temperature scale of the thermometers."
		GetFinalProperties(propGrid)
	End Sub

	Public Sub New()
		ElementName = "Measurement.ReadingThermometers"
		Name = "Reading Thermometers"
		' This default text matches the default ReadIdentify task. ExerciseSetGenerate resets it
		' from Task every time.
		Instructions.Text = "Write the temperature shown on each thermometer."
		Title.Text = Name
		HasAnswerBank = False
	End Sub

	Public Overrides Sub ExerciseSetGenerate()
		' The instructions are chosen before the base generation runs, so they follow the current
		' Task.
		If Task = ReadingThermometersActivityEnumeration.ReadIdentify Then
			Instructions.Text = "Write the temperature shown on each thermometer."
		Else
			Instructions.Text = "Shade each thermometer to show the temperature."
		End If
		MyBase.ExerciseSetGenerate()
	End Sub

	Protected Overrides Function CreateValueSet() As Object
		Dim valueSet As New ReadingThermometersValueSet
		' Mixed is resolved here to one of the first two scale values for each exercise. It must
		' be set before the ScaleLow, ScaleHigh and ScaleStep reads below.
		valueSet.Scale = If(Scale = ReadingThermometersScaleEnumeration.Mixed, CType(Utilities.GetRandomInteger(0, 2), ReadingThermometersScaleEnumeration), Scale)
		valueSet.Task = Task
		' Fahrenheit gives (120 − −20) \ 2 = 70 steps, and Celsius gives 80 \ 1 = 80.
		Dim steps As Integer = (valueSet.ScaleHigh - valueSet.ScaleLow) \ valueSet.ScaleStep
		' The value is always a whole number of steps above ScaleLow, so it lands on a tick mark.
		' For example, Fahrenheit with a random 5 gives −20 + 10 = −10.
		valueSet.Value = valueSet.ScaleLow + Utilities.GetRandomInteger(1, steps) * valueSet.ScaleStep
		Return valueSet
	End Function

	Protected Overrides Function ReadValueSet(ByVal iterator As XPathNodeIterator) As Object
		Dim valueSet As New ReadingThermometersValueSet
		' Only scale and value come from the file. Task is taken from the current setting, so
		' changing the activity reuses the saved temperatures.
		valueSet.Scale = CType(CInt(iterator.Current.GetAttribute("scale", String.Empty)), ReadingThermometersScaleEnumeration)
		valueSet.Value = CInt(iterator.Current.GetAttribute("value", String.Empty))
		valueSet.Task = Task
		Return valueSet
	End Function

	Protected Overrides Function NewExercise(ByVal valueSet As Object) As ConversionExercise
		Return New ReadingThermometersExercise(valueSet)
	End Function

End Class

''' <summary>One temperature on a scale: Fahrenheit -20 to 120 in 2s, Celsius -30 to 50 in 1s.</summary>
Public Class ReadingThermometersValueSet
	Implements ICloneable

	Public Property Scale As ReadingThermometersScaleEnumeration
	Public Property Task As ReadingThermometersActivityEnumeration
	Public Property Value As Integer

	Public ReadOnly Property ScaleLow As Integer
		Get
			' Every scale except Celsius uses the Fahrenheit bounds.
			Return If(Scale = ReadingThermometersScaleEnumeration.Celsius, -30, -20)
		End Get
	End Property
	Public ReadOnly Property ScaleHigh As Integer
		Get
			Return If(Scale = ReadingThermometersScaleEnumeration.Celsius, 50, 120)
		End Get
	End Property
	Public ReadOnly Property ScaleStep As Integer
		Get
			Return If(Scale = ReadingThermometersScaleEnumeration.Celsius, 1, 2)
		End Get
	End Property

	Public ReadOnly Property FormattedQuestion As String
		Get
			Return Value.ToString(CultureInfo.CurrentCulture) & " " & Chr(176) & If(Scale = ReadingThermometersScaleEnumeration.Celsius, "C", "F")
		End Get
	End Property
	Public ReadOnly Property FormattedSolution As String
		Get
			' Both activities show the same temperature, so the solution is the question text.
			Return FormattedQuestion
		End Get
	End Property

	Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartElement("valueSet")
		' Task is not written; ReadValueSet takes it from the current settings.
		writer.WriteAttributeString("scale", CInt(Scale).ToString(CultureInfo.InvariantCulture))
		writer.WriteAttributeString("value", Value.ToString(CultureInfo.InvariantCulture))
		writer.WriteEndElement()
		Return writer
	End Function

	Public Function Clone() As Object Implements ICloneable.Clone
		' Every property is a value type, so a shallow copy is independent.
		Return MemberwiseClone()
	End Function
End Class

''' <summary>
''' A thermometer with its scale marks and numbers, and the temperature beneath it: the answer
''' to write (ReadIdentify) or the temperature to shade (ShadeShow).
''' </summary>
Public Class ReadingThermometersExercise
	Inherits ConversionExercise

	''' <summary>
	''' The tube sizes are in unzoomed units. Draw multiplies them by zoom.
	''' </summary>
	Private Const TubeHeight As Integer = 200
	Private Const TubeWidth As Integer = 10
	''' <summary>
	''' Set by SetLocationLeft and SetLocationTop, and moved by the Adjust methods. Draw reads them
	''' because the tube has no label or line of its own.
	''' </summary>
	Private _tubeLeft, _tubeTop As Integer

	Public Sub New(ByVal myValueSet As Object)
		MyBase.New(myValueSet)
	End Sub

	Private ReadOnly Property Thermometer As ReadingThermometersValueSet
		Get
			Return DirectCast(ValueSet, ReadingThermometersValueSet)
		End Get
	End Property

	Private ReadOnly Property IsReading As Boolean
		Get
			Return Thermometer.Task = ReadingThermometersActivityEnumeration.ReadIdentify
		End Get
	End Property

	Public Overrides Sub CreateStructure()
		Labels.Clear()
		Lines.Clear()
		' Adds one number label for each multiple of 10 from ScaleLow: 15 for Fahrenheit (−20 to
		' 120) and 9 for Celsius (−30 to 50). The number is kept in the key.
		For value As Integer = Thermometer.ScaleLow To Thermometer.ScaleHigh Step 10
			Labels.Add(New XLabel With {.Alignment = StringAlignment.Far}, "scale" & value.ToString(CultureInfo.InvariantCulture))
		Next
		' The temperature label's key marks the activity. TemperatureLabel uses the same test to
		' find it.
		Labels.Add(New XLabel With {.Alignment = StringAlignment.Near}, If(Thermometer.Task = ReadingThermometersActivityEnumeration.ReadIdentify, "answer", "question"))
		If Thermometer.Task = ReadingThermometersActivityEnumeration.ReadIdentify Then Lines.Add(New XLine, "answerLine")
	End Sub

	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		For Each label As XLabel In Labels
			If label.Key.StartsWith("scale", StringComparison.Ordinal) Then
				' The displayed number is the key after "scale".
				label.Text = label.Key.Substring(5)
				' Scale numbers are drawn at 70% of the exercise font size.
				label.Font = New Font(font.FontFamily, font.Size * 0.7F, font.Style)
				label.Color = color
			Else
				label.Text = Thermometer.FormattedQuestion
				label.Font = font
				' When reading, the label is an answer and takes the key color. When shading, it
				' is the question.
				label.Color = If(label.Key = "answer", keyColor, color)
			End If
			label.CalculateDimensions()
		Next
		For Each line As XLine In Lines
			line.Color = color
		Next
	End Sub

	Public Overrides Function AcquireAnswerLabelWidth() As Integer
		' Shading has no answer to write, so it needs no answer width.
		Return If(IsReading, Labels("answer").Width, 0)
	End Function

	Private ReadOnly Property ScaleWidth As Integer
		Get
			' Room left of the tube: the lowest number's width plus 30 for the 14-unit offset and
			' the ticks.
			Return Labels("scale" & Thermometer.ScaleLow.ToString(CultureInfo.InvariantCulture)).Width + 30
		End Get
	End Property

	Private ReadOnly Property TemperatureLabel As XLabel
		Get
			Return Labels(If(IsReading, "answer", "question"))
		End Get
	End Property

	Public Overrides Sub CalculateDimensions()
		' The width is the tube block or the temperature label or answer line, whichever is
		' widest.
		InnerWidth = Math.Max(ScaleWidth + TubeWidth + 10, Math.Max(TemperatureLabel.Width, AnswerLineWidth))
		' The tube height plus 20 ends exactly at the temperature label's bottom: top + 5 + 200 +
		' 15 + label height.
		InnerHeight = TubeHeight + 20 + TemperatureLabel.Height
		OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
	End Sub

	''' <summary>Height of a temperature above the bottom of the tube.</summary>
	Private Function Level(ByVal value As Integer) As Integer
		' For example, Fahrenheit 50 gives 200 × 70 / 140 = 100, and Celsius 0 gives 200 × 30 / 80
		' = 75. CInt rounds results that are not whole.
		Return CInt(TubeHeight * (value - Thermometer.ScaleLow) / (Thermometer.ScaleHigh - Thermometer.ScaleLow))
	End Function

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		_tubeLeft = left + ExerciseNumberingAreaWidth + ScaleWidth
		For Each label As XLabel In Labels
			' The numbers end 14 units left of the tube. Ticks are at most 10 long, so a 4-unit
			' gap remains.
			If label.Key.StartsWith("scale", StringComparison.Ordinal) Then label.Left = _tubeLeft - 14 - label.Width
		Next
		TemperatureLabel.Left = left + ExerciseNumberingAreaWidth
		If IsReading Then
			Lines("answerLine").X1 = TemperatureLabel.Left
			Lines("answerLine").X2 = TemperatureLabel.Left + Math.Max(TemperatureLabel.Width, AnswerLineWidth)
		End If
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		_tubeTop = top + 5
		For Each label As XLabel In Labels
			' Each number is centered on its tick: the tube bottom minus its level, minus half the
			' label height.
			If label.Key.StartsWith("scale", StringComparison.Ordinal) Then label.Top = _tubeTop + TubeHeight - Level(CInt(label.Key.Substring(5))) - label.Height \ 2
		Next
		' Sits 15 below the tube's nominal bottom. The outline is drawn 6 taller, so the gap is 9.
		TemperatureLabel.Top = _tubeTop + TubeHeight + 15
		If IsReading Then
			Lines("answerLine").Y1 = TemperatureLabel.Top + TemperatureLabel.Height
			Lines("answerLine").Y2 = Lines("answerLine").Y1
		End If
	End Sub

	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)
		' _tubeLeft is shifted here together with the base adjustment, so the tube stays in line
		' with its labels.
		_tubeLeft += leftAdjustment
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)
		_tubeTop += topAdjustment
	End Sub

	''' <summary>The mercury shows when reading, and only on the key when shading.</summary>
	Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
		MyBase.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		' Labels(0) is always a scale label, because CreateStructure adds those first. Its color
		' is the plain, non-key color.
		Dim color As Color = Labels(0).Color
		If drawKey OrElse Thermometer.Task = ReadingThermometersActivityEnumeration.ReadIdentify Then
			' The mercury runs from its level to the bottom of the 6-unit-taller outline. For
			' example, level 100 gives top = tubeTop + 100 and height 106.
			Using mercury As New Mercury With {.Left = _tubeLeft, .Top = _tubeTop + TubeHeight - Level(Thermometer.Value), .Width = TubeWidth, .Height = Level(Thermometer.Value) + 6, .Visible = True}
				mercury.Draw(graphics, offsetLeft, offsetTop, zoom)
			End Using
		End If
		Using pen As New Pen(color, Math.Max(1.0F, zoom))
			' Coordinates are scaled by zoom and shifted by the offsets. The pen width is at least
			' 1.
			graphics.DrawRectangle(pen, _tubeLeft * zoom - offsetLeft, _tubeTop * zoom - offsetTop, TubeWidth * zoom, (TubeHeight + 6) * zoom)
		End Using
		For value As Integer = Thermometer.ScaleLow To Thermometer.ScaleHigh Step Thermometer.ScaleStep
			' Multiples of 10 get length 10, multiples of 5 get 7, and the rest get 4. On the
			' Fahrenheit step of 2, every even multiple of 5 is also a multiple of 10, so only
			' lengths 10 and 4 appear.
			Dim major As Boolean = (value Mod 10 = 0)
			Dim length As Integer = If(major, 10, If(value Mod 5 = 0, 7, 4))
			' Each tick ends at the tube's left edge and extends left by its length.
			Using mark As New Increment With {.Left = _tubeLeft - length, .Top = _tubeTop + TubeHeight - Level(value), .Length = length, .LineWidth = 0.7F, .MyColor = color, .Visible = True}
				mark.Draw(graphics, offsetLeft, offsetTop, zoom)
			End Using
		Next
	End Sub

End Class
End Namespace
