' Holds the data behind one coordinate exercise: a value set with the two axis maxima and a list
' of points, and the point type with its integers, label and solution text. CalculateSolution
' gives each point a letter label by position and an "(x, y)" solution. WriteXml and ReadXml store
' only the axis maxima and the x and y values, and the reader takes attributes by position, so the
' write order has to stay x before y. Clone copies a value set and gives it the result of cloning
' its point list.
Imports System.Xml

Namespace Coordinates
    Public Class SingleRectangularCoordinatesValueSet
        Implements ICloneable
        Private _yAxisMaxValue As Integer
        Private _xAxisMaxValue As Integer
        Private _coordinates As New MyCollections.TCollection(Of SingleRectangularCoordinate)

        Public Property YAxisMaxValue() As Integer
            Get
                Return _yAxisMaxValue
            End Get
            Set(value As Integer)
                _yAxisMaxValue = value
            End Set
        End Property

        Public Property XAxisMaxValue() As Integer
            Get
                Return _xAxisMaxValue
            End Get
            Set(value As Integer)
                _xAxisMaxValue = value
            End Set
        End Property

        Public Property Coordinates() As MyCollections.TCollection(Of SingleRectangularCoordinate)
            Get
                Return _coordinates
            End Get
            Set(value As MyCollections.TCollection(Of SingleRectangularCoordinate))
                _coordinates = value
            End Set
        End Property

        ''' <summary>
        ''' Labels follow list order: index 0 gets GetLetterForNumber(1), index 1 gets
        ''' GetLetterForNumber(2), and so on. Reordering the points therefore changes their labels.
        ''' </summary>
        Sub CalculateSolution()
            For i As Integer = 0 To Coordinates.Count - 1
                Coordinates(i).CalculateSolution()
                Coordinates(i).Label = MyMath.Utilities.GetLetterForNumber(i + 1)
            Next
        End Sub

        ''' <summary>
        ''' Writes a valueSet element with both maxima as attributes and a coordinates element
        ''' holding one child per point. A Nothing writer is returned as is.
        ''' </summary>
        Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("xAxisMaxValue", XAxisMaxValue)
                writer.WriteAttributeString("yAxisMaxValue", YAxisMaxValue)

                'create the coordinates
                writer.WriteStartElement("coordinates")
                For i As Integer = 0 To Coordinates.Count - 1
                    writer = Coordinates(i).WriteXml(writer)
                Next
                writer.WriteEndElement()

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Reads the attributes of the iterator's current node before advancing. The first
        ''' attribute goes to XAxisMaxValue and the second to YAxisMaxValue, matching WriteXml, and
        ''' the strings are converted to Integer implicitly.
        ''' </summary>
        Public Sub ReadXml(iterator As XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()

                XAxisMaxValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                YAxisMaxValue = iterator.Current.Value

                ' Returns the navigator from the attribute to the element before the iterator
                ' advances.
                iterator.Current.MoveToParent()

                ' Advances to the first child element (coordinates), whose element children are
                ' the points.
                iterator.MoveNext()
                Dim child As XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While child.MoveNext
                    Dim coordinate As New SingleRectangularCoordinate
                    coordinate.ReadXml(child)
                    Coordinates.Add(coordinate)
                    ' Moves back from the attribute where ReadXml left the navigator, so the next
                    ' MoveNext continues from the element.
                    child.Current.MoveToParent()
                Loop

            End If
        End Sub


        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the axis maxima. The points collection is then swapped for
            ' the result of its Clone, so the copy does not hold the same list object.
            Dim vs As SingleRectangularCoordinatesValueSet = MemberwiseClone()

            vs.Coordinates = Coordinates.Clone

            Return vs
        End Function
    End Class

    ''' <summary>
    ''' One grid point. Only CoordinateX and CoordinateY are written to and read from XML; Label and
    ''' Solution are filled by CalculateSolution.
    ''' </summary>
    Public Class RectangularCoordinate
        Implements ICloneable
        Private _coordinateX As Integer
        Private _coordinateY As Integer
        Private _row As Integer
        Private _column As Integer
        Private _top As Single
        Private _left As Single
        Private _label As String = String.Empty
        Private _solution As String = String.Empty
        Private _task As Integer

        Public Property CoordinateX() As Integer
            Get
                Return _coordinateX
            End Get
            Set(value As Integer)
                _coordinateX = value
            End Set
        End Property

        Public Property CoordinateY() As Integer
            Get
                Return _coordinateY
            End Get
            Set(value As Integer)
                _coordinateY = value
            End Set
        End Property

        Public Property Row() As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                _row = value
            End Set
        End Property

        Public Property Column() As Integer
            Get
                Return _column
            End Get
            Set(value As Integer)
                _column = value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(value As Single)
                _top = value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(value As Single)
                _left = value
            End Set
        End Property

        Public Property Label() As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = value
            End Set
        End Property

        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(value As String)
                _solution = value
            End Set
        End Property

        Public Property Task() As Integer
            Get
                Return _task
            End Get
            Set(value As Integer)
                _task = value
            End Set
        End Property

        Sub CalculateSolution()
            ' For example, x = -3 and y = 2 give "(-3, 2)".
            Solution = "(" + CoordinateX.ToString + ", " + CoordinateY.ToString + ")"
        End Sub


        Public Function Clone() As Object Implements ICloneable.Clone
            ' Every field is a value type or a string, so the member-wise copy shares no mutable
            ' state.
            Dim o As RectangularCoordinate = MemberwiseClone()
            Return o
        End Function

        Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("coordinate")
                writer.WriteAttributeString("coordinateX", CoordinateX)
                writer.WriteAttributeString("coordinateY", CoordinateY)

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        Public Sub ReadXml(iterator As XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Reads attributes by position, coordinateX then coordinateY, and leaves the
                ' navigator on the second attribute. The caller moves it back to the element.
                iterator.Current.MoveToFirstAttribute()

                CoordinateX = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                CoordinateY = iterator.Current.Value

            End If
        End Sub
    End Class

End Namespace
