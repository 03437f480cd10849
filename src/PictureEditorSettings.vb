' Picture editor settings held as plain properties with defaults, saved to and loaded from XML by
' XmlUtilities under the name PictureEditorSettings. The first four are marked Browsable so
' property grids show them, and the two previous-resize sizes start at zero.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Public Class PictureEditorSettings
    Private _defaultImageImportSize As Integer = 800
    <Browsable(True)>
    Public Property DefaultImageImportSize() As Integer
        Get
            Return _defaultImageImportSize
        End Get
        Set(ByVal Value As Integer)
            _defaultImageImportSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept as text with its unit, not as a number.
    ''' </summary>
    Private _defaultImageResolution As String = "220 ppi"
    <Browsable(True)>
    Public Property DefaultImageResolution() As String
        Get
            Return _defaultImageResolution
        End Get
        Set(ByVal Value As String)
            _defaultImageResolution = Value
        End Set
    End Property

    Private _applyDefaultImageResolutionToSaved As Boolean = False
    <Browsable(True)>
    Public Property ApplyDefaultImageResolutionToSaved() As Boolean
        Get
            Return _applyDefaultImageResolutionToSaved
        End Get
        Set(ByVal Value As Boolean)
            _applyDefaultImageResolutionToSaved = Value
        End Set
    End Property
    Private _backgroundImage As Integer = 3
    <Browsable(True)>
    Public Property BackgroundImage() As Integer
        Get
            Return _backgroundImage
        End Get
        Set(ByVal Value As Integer)
            _backgroundImage = Value
        End Set
    End Property

    Private _previousResizeWidth As Integer
    Public Property PreviousResizeWidth() As Integer
        Get
            Return _previousResizeWidth
        End Get
        Set(ByVal Value As Integer)
            _previousResizeWidth = Value
        End Set
    End Property
    Private _previousResizeHeight As Integer
    Public Property PreviousResizeHeight() As Integer
        Get
            Return _previousResizeHeight
        End Get
        Set(ByVal Value As Integer)
            _previousResizeHeight = Value
        End Set
    End Property

    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
        If Not writer Is Nothing Then
            ' The writer returned by XmlUtilities replaces the one passed in and is what the
            ' caller gets back.
            writer = Global.ZallaLor.MathResourceStudio7.XmlUtilities.WriteProperties(writer, Me, "PictureEditorSettings")
        End If
        ' A null writer is returned as is, with nothing written.
        Return writer
    End Function

    Public Sub ReadProperties(ByVal navigator As XPathNodeIterator)
        If Not navigator Is Nothing Then
            ' Uses the same name as WriteProperties; keep the two in step so saved settings can be
            ' read back.
            Global.ZallaLor.MathResourceStudio7.XmlUtilities.ReadProperties(navigator, Me, "PictureEditorSettings", False)
        End If
    End Sub

End Class
