Imports System.Xml
Imports System.Xml.XPath

Namespace MyCollections

    ''' <summary>
    ''' A typed list that clones its items, disposes them, and writes/reads them as XML under a
    ''' named container element (items implement IWriteRead).
    ''' </summary>
    <Serializable()>
    Public Class TCollection(Of T)
        Inherits List(Of T)
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Returns a new TCollection holding a clone of each item that implements ICloneable. Any
        ''' other item is added as the same reference, so the original and the copy then share it.
        ''' DigitizedNumber.Clone uses this to give each copy its own Digit objects.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As New TCollection(Of T)
            For Each item As T In Me
                ' T has no constraint, so the item is converted to Object before the interface
                ' test. A value-type item passes only if its boxed form implements ICloneable.
                Dim cloneable As ICloneable = TryCast(CObj(item), ICloneable)
                If cloneable Is Nothing Then
                    myClone.Add(item)
                Else
                    myClone.Add(CType(cloneable.Clone(), T))
                End If
            Next
            Return myClone
        End Function

        ''' <summary>
        ''' Each item that implements IWriteRead writes itself inside one element named by name;
        ''' other items are skipped without notice. An empty list still writes an empty element. A
        ''' Nothing writer writes nothing and is returned as Nothing.
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As XmlWriter, ByVal name As String) As XmlWriter
            If myWriter IsNot Nothing Then
                myWriter.WriteStartElement(name)
                For Each item As T In Me
                    Dim writable As IWriteRead = TryCast(CObj(item), IWriteRead)
                    ' The writer each item returns replaces the one in use, so the next item and
                    ' the end element go to it.
                    If writable IsNot Nothing Then myWriter = writable.WriteXml(myWriter)
                Next
                myWriter.WriteEndElement()
            End If
            Return myWriter
        End Function

        ''' <summary>
        ''' Replaces the items with those stored under the child element "name" of the current node;
        ''' each item is created from typeName (relative to the root namespace) and reads itself.
        ''' </summary>
        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator, ByVal name As String, ByVal typeName As String)
            ' With nothing to read, the list keeps its items.
            If myIterator Is Nothing OrElse myIterator.Current Is Nothing Then Return
            Dim containers As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While containers.MoveNext()
                ' Only the first child element with a matching name is read, because of the Exit
                ' Do below. If none matches, the list is not cleared.
                If containers.Current.LocalName = name Then
                    Clear()
                    Dim children As XPathNodeIterator = containers.Current.SelectChildren(XPathNodeType.Element)
                    Do While children.MoveNext()
                        ' Every child element becomes one item, whatever its own name. A child
                        ' whose created object does not implement IWriteRead is dropped.
                        Dim item As Object = Utilities.CreateInstance(typeName)
                        Dim readable As IWriteRead = TryCast(CObj(item), IWriteRead)
                        If readable IsNot Nothing Then
                            ' This iterator starts on the child itself, so the item's ReadXml sees
                            ' its own element as Current, just as this method sees its node.
                            Dim one As XPathNodeIterator = children.Current.Select(".")
                            one.MoveNext()
                            readable.ReadXml(one)
                            Add(CType(item, T))
                        End If
                    Loop
                    Exit Do
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Items that do not implement IDisposable are only removed. A second call finds the list
        ''' empty and does nothing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each item As T In Me
                Dim disposable As IDisposable = TryCast(CObj(item), IDisposable)
                If disposable IsNot Nothing Then disposable.Dispose()
            Next
            Clear()
        End Sub

    End Class

End Namespace
