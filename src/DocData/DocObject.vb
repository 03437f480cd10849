' Serves as the root of every document object: it holds identity values (index, key, object and
' element type, names) and a PropertyExpansion that carries the object's extra settings. The
' default XML read and write methods only pass that PropertyExpansion the reader or writer.
' Derived classes must implement Clone and call CloneBase so the copy gets its own
' PropertyExpansion. Disposal follows the standard pattern and disposes the expansion.
Imports System.Xml.XPath

Namespace DocData

    Public MustInherit Class DocObject

        Implements ICloneable
        Implements IDisposable

#Region "Public Properties"

        ''' <summary>
        ''' Disposed in Dispose; because AddPropertyExpansionInfo stores the reference it is given,
        ''' an instance placed in two objects is disposed by whichever object is disposed first.
        ''' </summary>
        Public Property ElementPropertyExpansion As PropertyExpansion = New PropertyExpansion

        ''' <summary>
        ''' Empty by default; derived elements append their rows to the grid, as EpigraphElement
        ''' does.
        ''' </summary>
        Public Overridable Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        End Sub

        Public Property Index As Integer

        Public Property Key As String = String.Empty

        Public Property ObjectType As Enumerations.ObjectTypeEnumeration

        Public Property ElementType As Enumerations.ElementTypeEnumeration

        Public Property ElementName As String = String.Empty

        Public Property Name As String = String.Empty

#End Region

#Region "Constructor"

        Protected Sub New()

        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Replaces the reference without cloning it.
        ''' </summary>
        Public Sub AddPropertyExpansionInfo(propertyExpansion As PropertyExpansion)
            ElementPropertyExpansion = propertyExpansion
        End Sub

#End Region

#Region "Xml Methods"

        ''' <summary>
        ''' NameOf yields the fixed tag "PropertyExpansion"; overrides that do not call this base,
        ''' such as EpigraphElement's, do not write the expansion.
        ''' </summary>
        Public Overridable Function WriteElement(writer As Xml.XmlWriter) As Xml.XmlWriter
            ElementPropertyExpansion.WriteProperties(writer, NameOf(PropertyExpansion))
            Return writer
        End Function

        Public Overridable Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter
            ElementPropertyExpansion.WriteProperties(writer, NameOf(PropertyExpansion))
            Return writer
        End Function

        Public Overridable Sub ReadElement(iterator As XPathNodeIterator)
            ElementPropertyExpansion.ReadProperties(iterator)
        End Sub

        Public Overridable Sub ReadOptions(iterator As XPathNodeIterator)
            ElementPropertyExpansion.ReadProperties(iterator)
        End Sub

#End Region

#Region "Public MustOverride Methods and Functions"

        Public MustOverride Function Clone() As Object Implements ICloneable.Clone

#End Region

#Region "Public Common Methods"

        ''' <summary>
        ''' Meant for an object made by MemberwiseClone, which would otherwise share this expansion;
        ''' it swaps in a clone and returns the same object typed as Object.
        ''' </summary>
        Public Function CloneBase(clonedDocObject As DocObject) As Object
            clonedDocObject.ElementPropertyExpansion = DirectCast(ElementPropertyExpansion.Clone(), PropertyExpansion)
            Return clonedDocObject
        End Function

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean

        ''' <summary>
        ''' When disposing is False, the finalizer path, managed members are skipped and only the
        ''' flag is set.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If disposedValue Then Return
            If disposing Then
                _elementPropertyExpansion.Dispose()
            End If
            disposedValue = True
        End Sub

        ''' <summary>
        ''' Disposing managed members here makes finalization unnecessary, so it is suppressed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
