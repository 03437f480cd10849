' Holds the singular and plural wording for one place value, such as "ten" and "tens".
' XmlUtilities saves and restores both properties under a "PlaceValueName" element.
Imports System.ComponentModel

Public Class PlaceValueName
    Implements ICloneable, IWriteRead
    Private _singular As String = String.Empty
    Private _plural As String = String.Empty
    ''' <summary>
    ''' Browsable lets a property grid show and edit the wording.
    ''' </summary>
    <Browsable(True)>
    Public Property Singular() As String
        Get
            Return Me._singular
        End Get
        Set(ByVal value As String)
            Me._singular = value
        End Set
    End Property

    <Browsable(True)>
    Public Property Plural() As String
        Get
            Return Me._plural
        End Get
        Set(ByVal value As String)
            Me._plural = value
        End Set
    End Property

    ''' <summary>
    ''' Strings are immutable, so the shallow copy cannot be changed through the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    Public Function WriteXml(ByVal myWriter As Xml.XmlWriter) As Xml.XmlWriter Implements IWriteRead.WriteXml
        If myWriter IsNot Nothing Then
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "PlaceValueName")
        End If
        Return myWriter
    End Function

    Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me)
        End If
    End Sub
End Class
