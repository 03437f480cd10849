Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeABarGraph

    ''' <summary>One bar: its category name (XValue) and its height (YValue).</summary>
    Public Class BarGraphValue
        Implements ICloneable

        ''' <summary>
        ''' XValue is the category label on the axis, and YValue is the bar height in scale units.
        ''' </summary>
        Public Property XValue As String = String.Empty
        Public Property YValue As Integer

        ''' <summary>
        ''' The value is written as a value element with two attributes, the form ReadXml reads
        ''' back, and YValue uses the invariant culture.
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

    ''' <summary>The bar chart; the key draws the bars.</summary>
    Public Class BarGraph
        Inherits DataGraph

        Public Sub Build(ByVal valueSet As BarGraphsValueSet)
            ' The names and heights go into two lists in the same order, so index i of each list
            ' describes the same bar.
            Dim names As New List(Of String), values As New List(Of Integer)
            For Each value As BarGraphValue In valueSet.Values
                names.Add(value.XValue)
                values.Add(value.YValue)
            Next
            SetData(names, values, valueSet.GridLines, valueSet.ScaleStart, valueSet.ScaleEnd)
        End Sub

        Protected Overrides Sub DrawData(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            Using brush As New SolidBrush(KeyColor)
                For i As Integer = 0 To Values.Count - 1
                    ' Each bar is half a category wide and centred on its category. Example:
                    ' CategoryWidth 40 gives a 20-wide bar from CategoryX−10 to CategoryX+10,
                    ' running from the value down to GridBottom.
                    Dim topLeft As PointF = ToScreen(CategoryX(i) - CategoryWidth / 4, ValueY(Values(i)), zoom, offsetLeft, offsetTop)
                    Dim bottomRight As PointF = ToScreen(CategoryX(i) + CategoryWidth / 4, GridBottom, zoom, offsetLeft, offsetTop)
                    ' Math.Min and Math.Abs keep the height positive even when the value's y lies
                    ' below GridBottom.
                    graphics.FillRectangle(brush, topLeft.X, Math.Min(topLeft.Y, bottomRight.Y), bottomRight.X - topLeft.X, Math.Abs(bottomRight.Y - topLeft.Y))
                Next
            End Using
        End Sub
    End Class

    Public Class BarGraphTable
        Inherits DataGraphTable

        Public Sub Build(ByVal valueSet As BarGraphsValueSet)
            Dim names As New List(Of String), values As New List(Of Integer)
            For Each value As BarGraphValue In valueSet.Values
                names.Add(value.XValue)
                values.Add(value.YValue)
            Next
            ' The table gets only the names and values; grid lines and scale are for the chart
            ' alone.
            SetData(names, values)
        End Sub
    End Class

End Namespace
