Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Coordinates

    ''' <summary>Task values the plot-lines grid compares against: PlotPoints plots the points on the
    ''' worksheet for the Identify Points task; with GivenPairs the Plot Points task gives only the pairs.</summary>
    Public Enum TaskType
        ''' <summary>
        ''' Each value equals a PlotLinesTaskEnumeration member, so a task number read from the
        ''' exercise settings compares equal under either enum.
        ''' </summary>
        PlotLines_PlotPoints = PlotLinesTaskEnumeration.IdentifyPoints
        PlotLines_GivenPairs = PlotLinesTaskEnumeration.PlotPoints
    End Enum

    ''' <summary>A point of the single-quadrant grid (same data as a four-quadrant point).</summary>
    Public Class SingleRectangularCoordinate
        Inherits RectangularCoordinate
    End Class

    ''' <summary>Axis limits and points of one four-quadrant grid exercise.</summary>
    Public Class RectangularCoordinatesValueSet
        Implements ICloneable

        ''' <summary>
        ''' Axis limits are written and read as plain integers in invariant form, so a limit of 10
        ''' becomes the attribute text "10".
        ''' </summary>
        Public Property XAxisMaxValue As Integer
        Public Property YAxisMaxValue As Integer
        ''' <summary>
        ''' The collection is created along with the set, so a new set has no points and WriteXml
        ''' then writes an empty coordinates element.
        ''' </summary>
        Public Property Coordinates As New TCollection(Of RectangularCoordinate)

        ''' <summary>Each point gets its solution and a letter by its position (A, B, ...).</summary>
        Public Sub CalculateSolution()
            ' Labels follow the current order of the collection, so removing or reordering points
            ' and calling this again relabels the rest; the third point (index 2) gets letter
            ' number 3.
            For i As Integer = 0 To Coordinates.Count - 1
                Coordinates(i).CalculateSolution()
                Coordinates(i).Label = MyMath.Utilities.GetLetterForNumber(i + 1)
            Next
        End Sub

        ''' <summary>
        ''' Writes a valueSet element with the two axis attributes, then a coordinates child that
        ''' holds each point's own XML; with a null writer nothing is written and Nothing is
        ''' returned.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("xAxisMaxValue", XAxisMaxValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("yAxisMaxValue", YAxisMaxValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteStartElement("coordinates")
                For i As Integer = 0 To Coordinates.Count - 1
                    ' Each point writes through the writer and hands it back, and the returned
                    ' writer is kept for the next point.
                    writer = Coordinates(i).WriteXml(writer)
                Next
                ' The first end tag closes coordinates and the second closes valueSet, matching
                ' the order of the two start calls above.
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>Reads the set from the iterator over its element's children (as SingleRectangularCoordinatesValueSet does).</summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            ' Attributes come from the iterator's current node, and ReadAxes moves back to that
            ' node afterwards, so MoveNext advances from it to the node whose element children are
            ' the points.
            ReadAxes(iterator.Current, Me)
            iterator.MoveNext()
            Dim child As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Do While child.MoveNext
                ' A new point is made for each element child and appended in document order, so
                ' the letters that CalculateSolution gives follow that order.
                Dim coordinate As New RectangularCoordinate
                coordinate.ReadXml(child)
                Coordinates.Add(coordinate)
                ' After a point reads itself, its navigator is moved one level up before the loop
                ' asks the iterator for the next child.
                child.Current.MoveToParent()
            Loop
        End Sub

        ''' <summary>Reads the xAxisMaxValue/yAxisMaxValue attributes of the value set element, then returns to the element.</summary>
        Friend Shared Sub ReadAxes(ByVal navigator As XPathNavigator, ByVal target As Object)
            ' With no attributes the navigator stays where it was and no property is set, so the
            ' target keeps its defaults, such as zero axis limits.
            If navigator.MoveToFirstAttribute() Then
                Do
                    ' The target is late bound, so any value set with these property names can be
                    ' filled; attribute names not listed here are skipped.
                    Select Case navigator.Name
                        Case "xAxisMaxValue" : target.XAxisMaxValue = CInt(navigator.Value)
                        Case "yAxisMaxValue" : target.YAxisMaxValue = CInt(navigator.Value)
                        ' Slope is parsed with the invariant culture, matching how WriteXml
                        ' formats it, so a slope of 0.5 round-trips as the text 0.5 under any
                        ' machine locale.
                        Case "slope" : target.Slope = Single.Parse(navigator.Value, CultureInfo.InvariantCulture)
                        Case "intercept" : target.Intercept = CInt(navigator.Value)
                    End Select
                Loop While navigator.MoveToNextAttribute()
                ' Returning to the element lets the caller keep working from the same node after
                ' the attributes have been read.
                navigator.MoveToParent()
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the axis limits; the points collection is then replaced so
            ' the copy holds its own list instead of sharing the original's.
            Dim vs As RectangularCoordinatesValueSet = CType(MemberwiseClone(), RectangularCoordinatesValueSet)
            vs.Coordinates = CType(Coordinates.Clone, TCollection(Of RectangularCoordinate))
            Return vs
        End Function
    End Class

    ''' <summary>The line y = Slope * x + Intercept and its points on a four-quadrant grid.</summary>
    Public Class PlotLinesValueSet
        Implements ICloneable

        Public Property XAxisMaxValue As Integer
        Public Property YAxisMaxValue As Integer
        Public Property Slope As Single
        Public Property Intercept As Integer
        Public Property Coordinates As New TCollection(Of PlotLinesCoordinate)

        ''' <summary>
        ''' Gives each point its solution and a letter by its position, as the four-quadrant set
        ''' does; Slope and Intercept are not used in this step.
        ''' </summary>
        Public Sub CalculateSolution()
            For i As Integer = 0 To Coordinates.Count - 1
                Coordinates(i).CalculateSolution()
                Coordinates(i).Label = MyMath.Utilities.GetLetterForNumber(i + 1)
            Next
        End Sub

        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                ' The element has the same shape as the four-quadrant set, plus slope and
                ' intercept attributes so that ReadAxes can restore the line.
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("xAxisMaxValue", XAxisMaxValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("yAxisMaxValue", YAxisMaxValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("slope", Slope.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("intercept", Intercept.ToString(CultureInfo.InvariantCulture))
                writer.WriteStartElement("coordinates")
                For i As Integer = 0 To Coordinates.Count - 1
                    writer = Coordinates(i).WriteXml(writer)
                Next
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            ' The shared reader also fills Slope and Intercept here, because this type has
            ' properties with those names.
            RectangularCoordinatesValueSet.ReadAxes(iterator.Current, Me)
            iterator.MoveNext()
            Dim child As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Do While child.MoveNext
                Dim coordinate As New PlotLinesCoordinate
                coordinate.ReadXml(child)
                Coordinates.Add(coordinate)
                child.Current.MoveToParent()
            Loop
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim vs As PlotLinesValueSet = CType(MemberwiseClone(), PlotLinesValueSet)
            ' Slope, Intercept and the limits are copied as values, so only the points collection
            ' needs replacing.
            vs.Coordinates = CType(Coordinates.Clone, TCollection(Of PlotLinesCoordinate))
            Return vs
        End Function
    End Class

    ''' <summary>The line y = Slope * x + Intercept to graph; a slope of 10 stands for a vertical line x = Intercept.</summary>
    Public Class SlopeInterceptValueSet
        Implements ICloneable

        Public Property XAxisMaxValue As Integer
        Public Property YAxisMaxValue As Integer
        Public Property Slope As Single
        Public Property Intercept As Integer

        ''' <summary>The answer is the line the key draws from Slope and Intercept; there is nothing else to work out.</summary>
        Public Sub CalculateSolution()
        End Sub

        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("xAxisMaxValue", XAxisMaxValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("yAxisMaxValue", YAxisMaxValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("slope", Slope.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("intercept", Intercept.ToString(CultureInfo.InvariantCulture))
                ' Only one end tag is written, because this set has no points and valueSet has no
                ' children.
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            ' Only attributes are read; no points follow the value set element for this type, so
            ' the iterator is not advanced.
            RectangularCoordinatesValueSet.ReadAxes(iterator.Current, Me)
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' All four properties are value types, so a memberwise copy is already independent of
            ' the original.
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
