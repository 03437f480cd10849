' Holds settings for a background image (visibility, first-page-only, opacity and stretch) along
' with the original and background images, and reads and writes them as XML through XmlUtilities
' under the "Background" name. Clone gives a copy whose images are separate objects.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Public Class BackgroundProperties
    Implements ICloneable
#Region "ClassLevelVariables"
    Public Sub New()
    End Sub
#End Region
#Region "Properties"

    <Browsable(True)>
    Public Property Visible As Boolean = True
    <Browsable(True)>
    Public Property FirstPageOnly As Boolean = True
    <Browsable(True)>
    Public Property OriginalImage As Image
    <Browsable(True)>
    Public Property MyBackgroundImage As Image
    <Browsable(True)>
    Public Property Opacity As Integer = 10
    <Browsable(True)>
    Public Property Stretch As Integer = 1

#End Region
#Region "XML Serialization"

    ''' <summary>
    '''  Writes out the background properties
    ''' </summary>
    ''' <returns>XmlWriter</returns>
    Public Function WriteProperties(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            ' Nothing is written when MyBackgroundImage is Nothing, so the caller gets the writer
            ' back unchanged.
            If MyBackgroundImage IsNot Nothing Then XmlUtilities.WriteProperties(writer, Me, "Background")
        End If
        Return writer
    End Function

    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean

        XmlUtilities.ReadProperties(myIterator, Me, "Background", False)
        ' The result is True whatever the read found.
        Return True
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone leaves both copies sharing the Image references, so each non-null image
        ' is cloned below to keep the copy independent.
        Dim c As BackgroundProperties = Me.MemberwiseClone()
        If Me.OriginalImage IsNot Nothing Then c.OriginalImage = Me.OriginalImage.Clone()
        If Me.MyBackgroundImage IsNot Nothing Then c.MyBackgroundImage = Me.MyBackgroundImage.Clone()
        Return c
    End Function

#End Region
End Class
