' Holds an image with a container rectangle in document units. Draw scales the rectangle by a
' zoom, shifts it by scroll offsets and stretches the whole image into it. DrawBorder outlines the
' same rectangle, so both agree on position as long as they receive the same zoom and offsets. The
' picture disposes its Image when it is disposed.
Imports System.ComponentModel
Imports System.Drawing

Namespace Components
Public Class XPicture
    Implements ICloneable, IDisposable

#Region " Instance Attributes "

    <CategoryAttribute("Picture"),
   DescriptionAttribute("Picture Visibility"),
    PropertyOrderAttribute(1)>
    Public Property Visible As Boolean

    <CategoryAttribute("Picture"),
    DescriptionAttribute("Width of the Picture Container"),
    PropertyOrderAttribute(2)>
    Public Property Width As Integer

    <CategoryAttribute("Picture"),
    DescriptionAttribute("Height of Picture Container"),
    PropertyOrderAttribute(3)>
    Public Property Height As Integer

    <CategoryAttribute("Picture"),
    DescriptionAttribute("Initial Left Location of the Picture Container"),
    PropertyOrderAttribute(4)>
    Public Property Left As Integer

    <CategoryAttribute("Picture"),
    DescriptionAttribute("Initial Top Location of the Picture Container"),
    PropertyOrderAttribute(5)>
    Public Property Top As Integer

    <CategoryAttribute("Picture"),
    DescriptionAttribute("Picture Alignment (0 = Left, 1 = Centered, 2 = Right)"),
    PropertyOrderAttribute(6)>
    Public Property Align As Integer

    <CategoryAttribute("Picture"),
    DescriptionAttribute("Vertical Alignment for table cells"),
    PropertyOrderAttribute(6)>
    Public Property Alignment As String = "Top Left"

    <CategoryAttribute("Picture"),
     DescriptionAttribute("Image Object"),
      PropertyOrderAttribute(7)>
    Public Property Image() As Image

#End Region


    ' Public Methods

    Public Sub Draw(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' With no image, nothing is drawn and no exception is raised.
        If Image Is Nothing Then
            Return
        End If

        Dim rect As RectangleF
        ' The source rectangle is the whole image; if reading its size throws ArgumentException, a
        ' 100 by 100 source area is used instead.
        Try
            rect = New RectangleF(0, 0, Image.Width, Image.Height)
        Catch ex As ArgumentException
            rect = New RectangleF(0, 0, 100, 100)
        End Try

        Dim x1 As Single  ' Starting X Coordinate
        Dim y1 As Single  ' Starting Y Coordinate
        Dim x2 As Single  ' Ending X Coordinate
        Dim y2 As Single  ' Ending Y Coordinate

        ' Only the position is offset; the size is just scaled. Left 10, Top 20, Width 150 and
        ' Height 50 at zoom 2 with offsets 5 and 0 give a destination at (15, 40) sized 300 by
        ' 100, whatever the image's own size.
        x1 = (Left * zoom) - offsetLeft
        y1 = (Top * zoom) - offsetTop
        x2 = (Width * zoom)
        y2 = (Height * zoom)

        Dim rect2 As RectangleF = New RectangleF(x1, y1, x2, y2)

        ' GDI+ and argument errors during the draw are swallowed, leaving the area blank rather
        ' than stopping the repaint.
        Try
            graphics.DrawImage(Image, rect2, rect, GraphicsUnit.Pixel)
        Catch ex As Runtime.InteropServices.ExternalException
        Catch ex As System.ArgumentException
        End Try

    End Sub

    Public Sub DrawBorder(myGraphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)
        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim borderPen As Pen = Nothing

        Try
            borderPen = New Pen(Color.DarkGray, 1)

            ' One is taken off the scaled width and height because GDI+ outlines a rectangle one
            ' pixel wider and taller than the given size, which keeps the border inside the
            ' picture's area.
            myGraphics.DrawRectangle(borderPen, (Left * zoom) - offsetLeft, (Top * zoom) - offsetTop, (Width * zoom) - 1, (Height * zoom) - 1)
        Finally
            If borderPen IsNot Nothing Then
                borderPen.Dispose()
            End If
        End Try
    End Sub

#Region " ICloneable Implementation "

    ''' <summary>
    ''' The clone shares the same Image object, so disposing either copy disposes the image for
    ''' both.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#End Region


#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not Image Is Nothing Then
                    Image.Dispose()
                End If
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
