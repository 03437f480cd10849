' Presents a telling-time exercise in which one time appears on an analog clock stacked above a
' digital clock. The Active clock is the question, and the other is drawn empty or, in key output,
' with the answer. TellingTimeValueSet holds the time and display choices and round-trips them
' through XML attributes. CreateStructure must run first, because the clocks are Nothing until it
' builds them. RefreshStructureFormat then picks the active clock and applies formatting, and the
' sizing and location methods move both clocks together.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Xml.XPath

Public Class TellingTimeExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Holds the column width from the last SetLocationLeft, which the answer-block layout reuses.
    ''' It is 0 until then.
    ''' </summary>
    Private m_currentColumnWidth As Integer

    Public Property AnalogClock As AnalogClock
    Public Property DigitalClock As DigitalClock
    ''' <summary>
    ''' All values start at zero until they are read or edited.
    ''' </summary>
    Friend Property ValueSet As TellingTimeValueSet = New TellingTimeValueSet

    Public Sub New()

    End Sub

    Public Sub New(valueSet As TellingTimeValueSet)
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clock constructors take minutes before hour.
        AnalogClock = New AnalogClock(ValueSet.Minutes, ValueSet.Hour, ValueSet.Seconds)
        DigitalClock = New DigitalClock(ValueSet.Minutes, ValueSet.Hour, ValueSet.Seconds)
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, showSeconds As Boolean)
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        ' Conversion 0 makes the digital clock the question and the analog hands the answer. Any
        ' other value swaps the roles.
        If ValueSet.Conversion = 0 Then
            AnalogClock.Active = False
            DigitalClock.Active = True
        Else
            AnalogClock.Active = True
            DigitalClock.Active = False
        End If
        AnalogClock.Font = font
        AnalogClock.Color = color
        AnalogClock.KeyColor = keyColor
        AnalogClock.ClockType = ValueSet.ClockType
        AnalogClock.ClockFace = ValueSet.ClockFace
        AnalogClock.ShowSeconds = showSeconds
        ' Refresh runs after ClockType is set so the AM/PM choice uses the new type.
        AnalogClock.Refresh()

        DigitalClock.Font = font
        DigitalClock.Color = color
        DigitalClock.KeyColor = keyColor
        DigitalClock.ClockType = ValueSet.ClockType
        DigitalClock.Format24Hour = ValueSet.Format24Hour
        DigitalClock.ShowSeconds = showSeconds
        DigitalClock.Refresh()
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim width As Integer = 0
        ' Width is just the diameter, because the digital clock sits underneath. Diameter 160
        ' gives InnerWidth 160, and OuterWidth adds the numbering area.
        width += AnalogClock.Diameter
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' The 6-unit gap must match SetLocationTop. Diameter 160 and digital height 30 give 196.
        InnerHeight =
            AnalogClock.Diameter + 6 + DigitalClock.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_currentColumnWidth = columnWidth
        ' Both clocks start to the right of the numbering area where ExerciseNumber is drawn.
        AnalogClock.Left = left + ExerciseNumberingAreaWidth
        DigitalClock.Left = left + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Places the clocks with no numbering offset, since the answer block draws no number.
    ''' </summary>
    Public Sub SetLocationLeftForAnswerBlock(left As Integer)
        MyBase.SetLocationLeft(left, m_currentColumnWidth)
        AnalogClock.Left = left
        DigitalClock.Left = left
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        AnalogClock.Top = top
        ' Top 100 and Diameter 160 put the digital clock at 266.
        DigitalClock.Top = top + AnalogClock.Diameter + 6
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        AnalogClock.KeyColor = keyColor
        DigitalClock.KeyColor = keyColor
    End Sub

    ''' <summary>
    ''' Prefills the dialog with the current time. On OK with a non-empty hour box, the three boxes
    ''' are stored and pushed into both clocks. The text is converted to Integer implicitly, so
    ''' non-numeric text throws. Returns True only when values were applied.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using myEditor As New TellingTimeEditor
        myEditor.GroupBox1.Text = ExerciseNumber.Text
        myEditor.TextBox1.Text = ValueSet.Hour
        myEditor.TextBox2.Text = ValueSet.Minutes
        myEditor.TextBox3.Text = ValueSet.Seconds
        Dim editResult As DialogResult
        editResult = myEditor.ShowDialog()
        If editResult = System.Windows.Forms.DialogResult.OK Then
            If myEditor.TextBox1.Text <> String.Empty Then
                ValueSet.Hour = myEditor.TextBox1.Text
                ValueSet.Minutes = myEditor.TextBox2.Text
                ValueSet.Seconds = myEditor.TextBox3.Text
                AnalogClock.Update(ValueSet.Minutes, ValueSet.Hour, ValueSet.Seconds)
                DigitalClock.Update(ValueSet.Minutes, ValueSet.Hour, ValueSet.Seconds)
                Return True
            Else
                Return False
            End If
        End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Moves the clocks by the same amount as the base item so they stay aligned with it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        AnalogClock.Left += leftAdjustment
        DigitalClock.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        AnalogClock.Top += topAdjustment
        DigitalClock.Top += topAdjustment
    End Sub

    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' Moves the item to the origin so drawing at zero offsets fits the returned size, which
        ' adds 2 to each inner dimension.
        SetLocationLeftForAnswerBlock(0)
        SetLocationTop(0)
        Dim outerWidth As Integer = InnerWidth + 2
        Dim outerHeight As Integer = InnerHeight + 2
        Dim sizingInfo As New CumulativeAnswerBlockSizingInfo(outerWidth, outerHeight, False, 90, False)
        Return sizingInfo
    End Function

    Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
        Using myStringFormat As New StringFormat
        ' Passes offsets 0, zoom 1 and drawKey True, so both clocks show the answer.
        DrawForAnswerBlock(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

    Public Overrides Function Clone() As Object
        Dim result As TellingTimeExercise
        ' Replaces the shared references with copies so editing or moving the clone leaves the
        ' original alone.
        result = MyBase.MemberwiseClone
        result.ValueSet = ValueSet.Clone
        result.AnalogClock = AnalogClock.Clone
        result.DigitalClock = DigitalClock.Clone
        result.ExerciseNumber = ExerciseNumber.Clone
        Return result
    End Function

    ''' <summary>
    ''' Takes offsets before zoom, while the clocks take zoom first. The Active clock always draws
    ''' without key, and only the other clock receives drawKey, so the answer appears only in key
    ''' output.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If AnalogClock.Active Then
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False, toPrinter)
        Else
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
        End If
        If DigitalClock.Active Then
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False, toPrinter)
        Else
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    ''' <summary>
    ''' Matches Draw but omits the exercise number.
    ''' </summary>
    Public Overloads Sub DrawForAnswerBlock(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        If AnalogClock.Active Then
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False, toPrinter)
        Else
            AnalogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
        End If
        If DigitalClock.Active Then
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, False, toPrinter)
        Else
            DigitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return Nothing
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The base Dispose runs in Finally, so it runs even if disposing the clock throws.
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    ' Dispose of clock objects
                    AnalogClock.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' Every field is a value type, so Clone yields a fully independent copy.
''' </summary>
Public Class TellingTimeValueSet
    Implements ICloneable

    Public Property Seconds As Integer
    Public Property Minutes As Integer
    Public Property Hour As Integer

    Public Property Conversion As Integer
    Public Property ClockFace As Integer
    Public Property ClockType As TimeClockEnumeration
    Public Property Format24Hour As TimeFormat24HourEnumeration

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Writes one valueSet element whose attribute names are the ones ApplyPropertyValue matches.
    ''' Numbers use the invariant culture so files read back the same anywhere. When writer is
    ''' Nothing, nothing is written.
    ''' </summary>
    Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("conversion", Conversion.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("hour", Hour.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("minutes", Minutes.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("seconds", Seconds.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("clockFace", ClockFace.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteAttributeString("clockType", ClockType)
            writer.WriteAttributeString("format24Hour", Format24Hour)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Expects the current node to be the valueSet element. It applies each attribute in order and
    ''' then steps back up with MoveToParent.
    ''' </summary>
    Public Sub ReadXml(myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            myIterator.Current.MoveToFirstAttribute()

            ApplyPropertyValue(myIterator.Current.Name, myIterator.Current.Value)

            Dim foundAttribute = myIterator.Current.MoveToNextAttribute
            While foundAttribute = True
                ApplyPropertyValue(myIterator.Current.Name, myIterator.Current.Value)
                foundAttribute = myIterator.Current.MoveToNextAttribute
            End While

            myIterator.Current.MoveToParent()
        End If
    End Sub

    Private Sub ApplyPropertyValue(propertyName As String, propertyValue As String)
        ' Attribute names match case-insensitively. Unknown names are ignored, missing ones keep
        ' their values, and non-numeric text throws in CType.
        Select Case propertyName.ToLowerInvariant
            Case "conversion"
                Conversion = CType(propertyValue, Integer)
            Case "hour"
                Hour = CType(propertyValue, Integer)
            Case "minutes"
                Minutes = CType(propertyValue, Integer)
            Case "seconds"
                Seconds = CType(propertyValue, Integer)

            Case "clockface"
                ClockFace = CType(propertyValue, Integer)
            Case "clocktype"
                ClockType = CType(propertyValue, TimeClockEnumeration)
            Case "format24hour"
                Format24Hour = CType(propertyValue, TimeFormat24HourEnumeration)
        End Select
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim result As TellingTimeValueSet
        result = MyBase.MemberwiseClone
        Return result
    End Function

End Class
