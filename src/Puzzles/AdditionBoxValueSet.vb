' Holds one box's size and its value table, and writes or reads them as a valueSet element: a
' boxSize attribute followed by the table's own XML. Reading sets the size first, then builds the
' table to that size, fills it and recalculates answers. Cloning and disposal both reach through
' to the owned table.
Imports ZallaLor.MathResourceStudio7.MyStrings
Imports System.Xml
Imports System.Xml.XPath

Namespace Puzzles
Public Class AdditionBoxValueSet
    Implements ICloneable, IDisposable

    Private _valuesTable As AdditionBoxValuesTable
    Private _boxSize As Integer


#Region "Constructors"
    Public Sub New()
        _valuesTable = New AdditionBoxValuesTable
        ' Defaults to 4 until BoxSize is set or read from XML.
        _boxSize = 4
    End Sub
#End Region

#Region "Property Accessors"
    Public Property ValuesTable() As AdditionBoxValuesTable
        Set(ByVal Value As AdditionBoxValuesTable)
            _valuesTable = Value
        End Set
        Get
            Return _valuesTable
        End Get
    End Property

    Public Property BoxSize() As Integer
        Set(ByVal Value As Integer)
            _boxSize = Value
        End Set
        Get
            Return _boxSize
        End Get
    End Property
#End Region

#Region "XmlElement Methods"
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' WriteXml always writes boxSize as the first attribute, and ReadXml depends on that
            ' position.
            writer.WriteAttributeString("boxSize", CStr(Me.BoxSize))
            writer = Me.ValuesTable.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            Dim childIterator As XPathNodeIterator
            ' Takes whichever attribute comes first as the size. An element written as boxSize="4"
            ' therefore gives BoxSize 4. MoveToParent then brings the navigator back from the
            ' attribute to the element.
            iterator.Current.MoveToFirstAttribute()
            Me.BoxSize = CInt(iterator.Current.Value)
            iterator.Current.MoveToParent()
            childIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            childIterator.MoveNext()
            If childIterator.Count > 0 Then
                ' The table is built to the new size before its values are read, and answers are
                ' recalculated only after every value is in place.
                Me.ValuesTable.Build(Me.BoxSize)
                Me.ValuesTable.ReadXml(childIterator)
                Me.ValuesTable.CalculateAnswers()
            End If
        End If
    End Sub
#End Region

#Region "ICloneable Members"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim valueSet As AdditionBoxValueSet
        valueSet = CType(Me.MemberwiseClone, AdditionBoxValueSet)
        ' MemberwiseClone copies only the table reference, so the table is cloned separately to
        ' keep the copy from sharing it.
        valueSet.ValuesTable = CType(Me.ValuesTable.Clone, AdditionBoxValuesTable)
        Return valueSet
    End Function
#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the Dispose(True) path releases the table.
                Me._valuesTable.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
