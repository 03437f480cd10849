' Remembers whether the print warning is hidden and saves or loads that flag through XmlUtilities
' under the element name "InfoPops".
Imports System.ComponentModel
Public Class InfoPops

    Private _hidePrintWarning As Boolean
    <Browsable(True)>
    Public Property HidePrintWarning() As Boolean
        Get
            Return _hidePrintWarning
        End Get
        Set(ByVal value As Boolean)
            _hidePrintWarning = value
        End Set
    End Property

    Sub New()

    End Sub

    ''' <summary>
    ''' Sets the flag back to False, the value a new instance already has because Boolean fields
    ''' default to False and the constructor sets nothing.
    ''' </summary>
    Sub ResetInfoPops()
        HidePrintWarning = False
    End Sub


    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If (writer IsNot Nothing) Then
            writer = XmlUtilities.WriteProperties(writer, Me, "InfoPops")
        End If
        Return writer
    End Function

    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If (iterator IsNot Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, "InfoPops", False)
        End If
    End Sub

End Class
