' Holds one set of line-graph values with its grid-line count and scale bounds, and moves it to
' and from XML. WriteXml emits a valueSet element with three attributes and a nested values
' element, handing each entry to LineGraphValue.WriteXml. ReadXml walks the same shape back
' through an XPath iterator and builds each entry with LineGraphValue.ReadXml. Clone gives a copy
' whose value collection is separate from the original's.
Imports System.Xml
Imports System.Xml.XPath

Namespace MakeALineGraph
Public Class LineGraphsValueSet
    Implements ICloneable
    Private _values As New MyCollections.TCollection(Of LineGraphValue)
    Public Property Values() As MyCollections.TCollection(Of LineGraphValue)
        Get
            Return _values
        End Get
        Set(ByVal value As MyCollections.TCollection(Of LineGraphValue))
            _values = value
        End Set
    End Property
    Private _gridLines As Integer
    Public Property GridLines() As Integer
        Get
            Return _gridLines
        End Get
        Set(ByVal value As Integer)
            _gridLines = value
        End Set
    End Property
    Private _scaleStart As Integer
    Public Property ScaleStart() As Integer
        Get
            Return _scaleStart
        End Get
        Set(ByVal value As Integer)
            _scaleStart = value
        End Set
    End Property
    Private _scaleEnd As Integer
    Public Property ScaleEnd() As Integer
        Get
            Return _scaleEnd
        End Get
        Set(ByVal value As Integer)
            _scaleEnd = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the same writer so calls can be chained; with no writer it writes nothing and
    ''' returns Nothing.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Return Nothing

        writer.WriteStartElement("valueSet")
        ' Attribute order must match the positional reads in ReadXml: gridLines, then scaleStart,
        ' then scaleEnd.
        writer.WriteAttributeString("gridLines", CType(GridLines, String))
        writer.WriteAttributeString("scaleStart", CType(ScaleStart, String))
        writer.WriteAttributeString("scaleEnd", CType(ScaleEnd, String))
        writer.WriteStartElement("values")
        For loopCount As Integer = 0 To Me.Values.Count - 1
            Me.Values(loopCount).WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' The iterator must sit on the valueSet element; entries read are appended to Values without
    ''' clearing it first.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        ' Attributes are read by position, not by name, so reordering them puts values in the
        ' wrong properties; a non-numeric value makes CType throw.
        iterator.Current.MoveToFirstAttribute()
        Me.GridLines = CType(iterator.Current.Value, Integer)
        iterator.Current.MoveToNextAttribute()
        Me.ScaleStart = CType(iterator.Current.Value, Integer)
        iterator.Current.MoveToNextAttribute()
        Me.ScaleEnd = CType(iterator.Current.Value, Integer)
        iterator.Current.MoveToParent()
        ' Advances the caller's iterator, whose next node is then used as the element whose child
        ' elements are the values.
        iterator.MoveNext()

        Dim valuesIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        Do While valuesIterator.MoveNext()
            Dim value As New LineGraphValue
            value.ReadXml(valuesIterator)
            Me.Values.Add(value)
        Loop
        ' Enforces at least three grid lines, e.g. a stored 1 is read back as 3.
        If Me.GridLines < 3 Then Me.GridLines = 3
    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the integer fields, then Values is replaced by a cloned
        ' collection so adding or removing entries in the copy leaves the original's list alone.
        Dim o As LineGraphsValueSet = Me.MemberwiseClone
        o.Values = CType(Me.Values.Clone(), MyCollections.TCollection(Of LineGraphValue))
        Return o
    End Function
End Class
End Namespace
