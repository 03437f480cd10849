' Holds the bar values for a graph together with its grid-line count and scale range. WriteXml
' stores them as a valueSet element with three attributes and a values child, which ReadXml reads
' back. Clone gives the copy its own value collection.
Namespace MakeABarGraph

    Public Class BarGraphsValueSet : Implements ICloneable
        Public Property Values As New MyCollections.TCollection(Of BarGraphValue)
        Public Property GridLines As Integer
        Public Property ScaleStart As Integer
        Public Property ScaleEnd As Integer

        Public Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' ReadXml reads these attributes by position, so this order must stay gridLines,
                ' scaleStart, scaleEnd.
                writer.WriteAttributeString("gridLines", CStr(GridLines))
                writer.WriteAttributeString("scaleStart", CStr(ScaleStart))
                writer.WriteAttributeString("scaleEnd", CStr(ScaleEnd))

                writer.WriteStartElement("values")
                For val As Integer = 0 To Values.Count - 1
                    Values(val).WriteXml(writer)
                Next
                writer.WriteEndElement()

                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)

            If iterator IsNot Nothing Then

                ' The iterator must sit on the valueSet element; attributes are taken in order,
                ' not by name, and CInt throws if a value is not numeric.
                iterator.Current.MoveToFirstAttribute()
                GridLines = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                ScaleStart = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                ScaleEnd = CInt(iterator.Current.Value)

                iterator.Current.MoveToParent()
                ' Back on the element, the iterator is advanced; its next node is expected to be
                ' the values element, and each element child of that node becomes a BarGraphValue
                ' appended to Values without clearing existing entries.
                iterator.MoveNext()
                Dim child As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)  'got to values
                While child.MoveNext
                    Dim v As New BarGraphValue 'attributes and children
                    v.ReadXml(child)
                    Values.Add(v)
                End While

                ' validation
                If GridLines < 3 Then
                    GridLines = 3
                End If

            End If


        End Sub


        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As BarGraphsValueSet = DirectCast(MyBase.MemberwiseClone, BarGraphsValueSet)
            ' Without this, the copy and the original would share one Values collection.
            copy.Values = DirectCast(Values.Clone, MyCollections.TCollection(Of BarGraphValue))
            Return copy
        End Function

    End Class

End Namespace
