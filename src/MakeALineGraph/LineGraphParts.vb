Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeALineGraph

    ''' <summary>One point: its category name (XValue) and its value (YValue).</summary>
    Public Class LineGraphValue
        Implements ICloneable

        ''' <summary>
        ''' XValue is the category label, and YValue is the point's height on the value scale.
        ''' </summary>
        Public Property XValue As String = String.Empty
        Public Property YValue As Integer

        ''' <summary>
        ''' The value is written as a value element with xValue and yValue attributes, the form
        ''' ReadXml reads back, and YValue uses the invariant culture.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("value")
                writer.WriteAttributeString("xValue", XValue)
                writer.WriteAttributeString("yValue", YValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>Reads the value element the iterator stands on.</summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XValue = iterator.Current.GetAttribute("xValue", String.Empty)
            ' A missing yValue attribute comes back as an empty string, and CInt throws on that.
            YValue = CInt(iterator.Current.GetAttribute("yValue", String.Empty))
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy is complete here because the only fields are a string and an integer.
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>The line chart; the key draws the points joined by a line.</summary>
    Public Class LineGraph
        Inherits DataGraph

        Public Sub Build(ByVal valueSet As LineGraphsValueSet)
            ' The names and values go into two lists in the same order, so the same index gives
            ' the same point's category and value.
            Dim names As New List(Of String), values As New List(Of Integer)
            For Each value As LineGraphValue In valueSet.Values
                names.Add(value.XValue)
                values.Add(value.YValue)
            Next
            SetData(names, values, valueSet.GridLines, valueSet.ScaleStart, valueSet.ScaleEnd)
        End Sub

        Protected Overrides Sub DrawData(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            ' With no values there is nothing to draw, so nothing is painted.
            If Values.Count = 0 Then Return
            Dim points(Values.Count - 1) As PointF
            For i As Integer = 0 To Values.Count - 1
                ' Each point sits at its category's centre and at the height of its value,
                ' converted to screen coordinates with zoom and offsets.
                points(i) = ToScreen(CategoryX(i), ValueY(Values(i)), zoom, offsetLeft, offsetTop)
            Next
            ' The pen stays 2 wide at zoom 1 or below and grows above that. Example: zoom 0.5
            ' gives 2, and zoom 2 gives 4.
            Using pen As New Pen(KeyColor, 2 * Math.Max(1.0F, zoom)), brush As New SolidBrush(KeyColor)
                ' DrawLines needs at least two points, so a single value shows only its dot.
                If points.Length > 1 Then graphics.DrawLines(pen, points)
                For Each p As PointF In points
                    ' Each dot has a diameter of 6×zoom and is centred on its point, drawn over
                    ' the joining line.
                    graphics.FillEllipse(brush, p.X - 3 * zoom, p.Y - 3 * zoom, 6 * zoom, 6 * zoom)
                Next
            End Using
        End Sub
    End Class

    Public Class LineGraphTable
        Inherits DataGraphTable

        Public Sub Build(ByVal valueSet As LineGraphsValueSet)
            Dim names As New List(Of String), values As New List(Of Integer)
            For Each value As LineGraphValue In valueSet.Values
                names.Add(value.XValue)
                values.Add(value.YValue)
            Next
            ' The table gets only the names and values; grid lines and scale are for the chart
            ' alone.
            SetData(names, values)
        End Sub
    End Class

End Namespace
