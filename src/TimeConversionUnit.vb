' Holds a single name that can be loaded from and written to XML by handing the whole object to
' the XmlUtilities helpers, and can be shallow-copied.
Imports System.ComponentModel

Public Class TimeConversionUnit
    Implements IWriteRead
    Implements ICloneable
#Region " Constructors "

    Public Sub New()
        ' Starts the name as an empty string, so it is not Nothing before ReadXml or a caller sets
        ' it.
        _name = String.Empty
    End Sub

#End Region
#Region " Functional Properties "

    Private _name As String
    <Browsable(True)> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

#End Region
#Region " I/O"
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        ' A Nothing iterator is skipped, so the current name is kept.
        If Not myIterator Is Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me)
        End If
    End Sub


    Public Function WriteXml(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter Implements IWriteRead.WriteXml
        If Not myWriter Is Nothing Then
            ' The element name is passed explicitly here. A Nothing writer is returned unchanged.
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "TimeConversionUnit")
        End If
        Return myWriter
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies fields shallowly, so the copy refers to the same name string.
        Return Me.MemberwiseClone()
    End Function

#End Region
End Class
