' A positioned image item on a zoomable surface, with properties for visibility, position, natural
' size, on-screen size and alignment. Assigning Image records the bitmap's own size in
' RealWidth/RealHeight, and the SetDisplayDimensions methods derive DisplayWidth/DisplayHeight
' from the image. Draw scales Left, Top and the display size by the zoom and subtracts scroll
' offsets before painting. ReadXml and WriteXml pass the object to XmlUtilities under the element
' name "HqPicture". Clone and Dispose each act on the object's own image reference.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath

Namespace Components
Public Class HqPicture
    Implements ICloneable, IDisposable
    ''' <summary>
    ''' Backing field for Image; Dispose releases it, so an image assigned here belongs to this
    ''' object.
    ''' </summary>
    Private _objImage As Image

    <Browsable(True)>
    Public Property Image() As Image
        Get
            Return _objImage
        End Get
        Set(ByVal value As Image)
            _objImage = value
            ' Reading the size fills RealWidth/RealHeight, falling back to 100 for each side that
            ' throws ArgumentException and to 100x100 when the image is Nothing, so the natural
            ' size is never left stale after a reassignment.
            If _objImage IsNot Nothing Then
                Try
                    Me.RealWidth = _objImage.Width
                Catch ae As ArgumentException
                    Me.RealWidth = 100
                End Try
                Try
                    Me.RealHeight = _objImage.Height
                Catch ae As ArgumentException
                    Me.RealHeight = 100
                End Try
            Else
                Me.RealWidth = 100
                Me.RealHeight = 100
            End If
        End Set
    End Property

    Private _visible As Boolean = True
    <Browsable(True)>
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Private _left As Integer
    <Browsable(True)>
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    <Browsable(True)>
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Private _realWidth As Integer
    <Browsable(True)>
    Public Property RealWidth() As Integer
        Get
            Return _realWidth
        End Get
        Set(ByVal value As Integer)
            _realWidth = value
        End Set
    End Property

    Private _realHeight As Integer
    <Browsable(True)>
    Public Property RealHeight() As Integer
        Get
            Return _realHeight
        End Get
        Set(ByVal value As Integer)
            _realHeight = value
        End Set
    End Property

    Private _displayWidth As Integer
    <Browsable(True)>
    Public Property DisplayWidth() As Integer
        Get
            Return _displayWidth
        End Get
        Set(ByVal value As Integer)
            _displayWidth = value
        End Set
    End Property

    Private _displayHeight As Integer
    <Browsable(True)>
    Public Property DisplayHeight() As Integer
        Get
            Return _displayHeight
        End Get
        Set(ByVal value As Integer)
            _displayHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as free text rather than an enum; the default is "Top Left".
    ''' </summary>
    Private _alignment As String = "Top Left"
    <Browsable(True)>
    Public Property Alignment() As String
        Get
            Return _alignment
        End Get
        Set(ByVal value As String)
            _alignment = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the aspect ratio; for a 400x300 image and newWidth 200, the height is CInt(200 / 400 *
    ''' 300) = 150. The division is floating point, and CInt rounds the result.
    ''' </summary>
    Public Sub SetDisplayDimensionsForWidth(newWidth As Integer)
        If Me.Image Is Nothing Then Exit Sub

        Me.DisplayWidth = newWidth
        Me.DisplayHeight = CInt(newWidth / Me.Image.Width * Me.Image.Height)
    End Sub

    ''' <summary>
    ''' The same rule with the axes swapped: for a 400x300 image and newHeight 150, the width is
    ''' CInt(150 / 300 * 400) = 200.
    ''' </summary>
    Public Sub SetDisplayDimensionsForHeight(newHeight As Integer)
        If Me.Image Is Nothing Then Exit Sub

        Me.DisplayHeight = newHeight
        Me.DisplayWidth = CInt(newHeight / Me.Image.Height * Me.Image.Width)
    End Sub

    Public Sub SetImageDisplayDimensions()
        If Me.Image Is Nothing Then Exit Sub

        ' A resolution below 99 dpi on either axis swaps in the image returned by
        ' SetResolutionForLegacyImage. Going through the Image setter also refreshes
        ' RealWidth/RealHeight before the display size is read.
        If Me.Image.HorizontalResolution < 99 OrElse Me.Image.VerticalResolution < 99 Then
            Me.Image = ImageUtilities.SetResolutionForLegacyImage(Me.Image)
        End If
        Me.DisplayWidth = ImageUtilities.GetImageDisplayWidth(Me.Image)
        Me.DisplayHeight = ImageUtilities.GetImageDisplayHeight(Me.Image)
    End Sub

    ''' <summary>
    ''' Hidden pictures and pictures without an image paint nothing. As an example, Left 10, zoom
    ''' 1.5 and leftOffset 5 give x = CInt(15 - 5) = 10, and DisplayWidth 200 becomes a width of
    ''' 300.
    ''' </summary>
    Friend Sub Draw(ByVal myGraphics As Graphics, zoom As Single, leftOffset As Integer, topOffset As Integer)
        If Me.Visible = False Then Exit Sub

        If Me.Image Is Nothing Then Exit Sub
        Dim x As Integer = CInt(Me.Left * zoom - leftOffset)
        Dim y As Integer = CInt(Me.Top * zoom - topOffset)
        Dim width As Integer = CInt(Me.DisplayWidth * zoom)
        Dim height As Integer = CInt(Me.DisplayHeight * zoom)

        Dim destRect As Rectangle = New Rectangle(x, y, width, height)

        ' ArgumentNullException and ExternalException from DrawImage are swallowed, so one picture
        ' that fails to draw does not stop the caller's painting.
        Try
            myGraphics.DrawImage(Me.Image, destRect)

        Catch ane As ArgumentNullException
            'do nothing  
        Catch ee As ExternalException
            'do nothing
        Finally

        End Try
    End Sub

    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
        If myIterator Is Nothing Then Exit Sub

        ' A Nothing iterator leaves every property unchanged.
        XmlUtilities.ReadProperties(myIterator, Me)
    End Sub

    Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
        If myWriter Is Nothing Then Return myWriter
        ' The writer that WriteProperties returns is passed back to the caller, so calls can be
        ' chained. A Nothing writer is returned as is, with nothing written.
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "HqPicture")
        Return myWriter
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies every field, including the image reference, so the image is
        ' replaced next. Assigning it through the setter also recomputes RealWidth/RealHeight from
        ' the cloned image.
        Dim myItem As HqPicture = DirectCast(Me.MemberwiseClone, HqPicture)
        If Me.Image IsNot Nothing Then myItem.Image = ImageUtilities.GetClonedImage(Me.Image)
        Return myItem
    End Function
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The image is released only on an explicit Dispose call (disposing True); later
                ' calls do nothing because disposedValue is already set.
                If _objImage IsNot Nothing Then _objImage.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
