' Holds a Long number paired with a word and reads or writes it as XML by handing the object
' itself to XmlUtilities under the element name "NumberWord". Clone returns a separate copy of the
' pair.
Imports System.ComponentModel

''' <summary>
''' Represents a number:word set.
''' </summary>
Public Class NumberWord
    Implements IWriteRead, ICloneable

#Region "--Constructor--"
    Public Sub New()
        ' Word starts as String.Empty rather than Nothing, and Number starts at zero.
        _word = String.Empty
    End Sub
#End Region

#Region "--Fields--"
    Private _number As Long
    <Browsable(True)> _
    Public Property Number() As Long
        Get
            Return _number
        End Get
        Set(ByVal Value As Long)
            _number = Value
        End Set
    End Property

    Private _word As String
    <Browsable(True)> _
    Public Property Word() As String
        Get
            Return _word
        End Get
        Set(ByVal Value As String)
            _word = Value
        End Set
    End Property
#End Region

#Region "Implements IWriteRead"
    Public Function WriteXml(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter Implements IWriteRead.WriteXml
        If myWriter IsNot Nothing Then
            ' The writer is replaced with whatever WriteProperties returns, and that instance is
            ' what the caller gets back.
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "NumberWord")
        End If

        ' A Nothing writer skips writing entirely and comes back as Nothing.
        Return myWriter
    End Function

    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then
            ' A Nothing iterator is ignored, so the object keeps its current Number and Word.
            XmlUtilities.ReadProperties(myIterator, Me)
        End If

    End Sub
#End Region

#Region "Implements ICloneable"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newObject As NumberWord

        ' Fields.
        newObject = CType(Me.MemberwiseClone, NumberWord)

        Return newObject
    End Function
#End Region

End Class
