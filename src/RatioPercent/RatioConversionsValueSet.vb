' Holds the ratios of one exercise and applies per-ratio work to all of them in list order:
' numbering and conversion, hiding, XML writing and reading, and cloning. The exercise built from
' a value set holds this same instance, not a copy.
Namespace RatioPercent
Public Class RatioConversionsValueSet
    Implements System.ICloneable
    Private _ratioValues As MyCollections.TCollection(Of RatioValue) = New MyCollections.TCollection(Of RatioValue)
    Public Sub New()
    End Sub
    Public ReadOnly Property RatioValues As MyCollections.TCollection(Of RatioValue)
        Get
            Return Me._ratioValues
        End Get
    End Property
    ''' <summary>
    ''' Positions are 1-based: the first ratio is number 1, the second number 2, and so on.
    ''' </summary>
    Public Sub CalculateSolution(ratioAs As RatioConversionsRatioAsEnumeration)
        For index = 0 To Me.RatioValues.Count - 1
            Me.RatioValues.Item(index).CalculateConversions(index + 1, ratioAs)
        Next
    End Sub
    Public Sub HideValues(ByVal displayedValues As RatioConversionsDisplayedValuesEnumeration)
        For Each ratioValue As RatioValue In Me.RatioValues
            ratioValue.HideValues(displayedValues)
        Next
    End Sub
    ''' <summary>
    ''' Writes a valueSet element wrapping a ratioValuesCollection element with one entry per ratio;
    ''' ReadXml expects exactly this nesting. A null writer is returned as is, with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' Note: tag name can be any valid XML name.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteStartElement("ratioValuesCollection")
            ' Write the data
            For Each ratioValue As RatioValue In Me.RatioValues
                writer = ratioValue.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Starts from the Current of the iterator it receives, selects that node's element children
    ''' and advances once to reach the collection element. Each element child of the collection
    ''' becomes a new ratio appended to RatioValues, which is not cleared first.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Move "down" a node to go to ValueSet
            iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Move down to the RatioValues
            iterator.MoveNext()
            Dim ratioValuesIterator As System.Xml.XPath.XPathNodeIterator
            Dim ratioValueIterator As System.Xml.XPath.XPathNodeIterator
            Dim ratioValue As RatioValue
            ratioValuesIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If ratioValuesIterator.Count > 0 Then
                Do While ratioValuesIterator.MoveNext()
                    ratioValue = New RatioValue
                    ratioValueIterator = ratioValuesIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    ratioValue.ReadXml(ratioValueIterator)
                    Me.RatioValues.Add(ratioValue)
                Loop
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives the clone its own list by cloning the collection, rather than sharing the reference
    ''' that MemberwiseClone copies.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Handle class specific clone code here.
        ' *********************************************
        Dim clonedObject As RatioConversionsValueSet = DirectCast(Me.MemberwiseClone, RatioConversionsValueSet)
        clonedObject._ratioValues = DirectCast(Me._ratioValues.Clone, MyCollections.TCollection(Of RatioValue))
        Return clonedObject
    End Function
End Class
End Namespace
