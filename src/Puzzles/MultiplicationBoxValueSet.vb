' Holds one multiplication-box grid: a box size and its values table. It writes them to XML as a
' boxSize attribute followed by the table, and reads them back by sizing the table before filling
' it and recalculating answers.
Imports System.Xml
Imports System.Xml.XPath

Namespace Puzzles


    Public Class MultiplicationBoxValueSet
        Implements ICloneable

#Region " Private Variables "

        Private _valuesTable As New MultiplicationBoxValuesTable
        Private _boxSize As Integer = 4

#End Region

#Region " Public Properties "

        Public Property ValuesTable() As MultiplicationBoxValuesTable
            Get
                Return _valuesTable
            End Get
            Set(ByVal value As MultiplicationBoxValuesTable)
                _valuesTable = value
            End Set
        End Property

        Public Property BoxSize() As Integer
            Get
                Return _boxSize
            End Get
            Set(ByVal value As Integer)
                _boxSize = value
            End Set
        End Property

#End Region

#Region " Public Methods/Functions "

        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing = False Then
                ' boxSize is the only attribute written, which lets ReadXml take the first
                ' attribute as the size.
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("boxSize", CStr(BoxSize))
                writer = ValuesTable.WriteXml(writer)
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                ' Expects the iterator to sit on the valueSet element. It reads the first
                ' attribute as the box size, and CInt throws if that value is not numeric.
                iterator.Current.MoveToFirstAttribute()
                BoxSize = CInt(iterator.Current.Value)
                ' Returns from the attribute to the element so that its children can be selected.
                iterator.Current.MoveToParent()
                Dim i As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                i.MoveNext()
                ' Values
                If i.Count > 0 Then
                    ' The table is sized before reading so that the values have cells to fill, and
                    ' answers are recalculated from what was read.
                    ValuesTable.Build(BoxSize)
                    ValuesTable.ReadXml(i)
                    ValuesTable.CalculateAnswers()
                End If
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The values table is cloned so that the copy does not share grid values with the
            ' original.
            Dim Result As MultiplicationBoxValueSet = DirectCast(MemberwiseClone(), MultiplicationBoxValueSet)
            Result.ValuesTable = DirectCast(ValuesTable.Clone, MultiplicationBoxValuesTable)
            Return Result
        End Function


#End Region
    End Class


End Namespace
