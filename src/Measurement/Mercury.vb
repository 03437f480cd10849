' Holds a rectangle in unzoomed units and fills it in solid red when drawn. Draw scales position
' and size by zoom, subtracts the device offsets and rounds each value to a whole pixel before
' filling. Clone gives an independent copy because all fields are value types, and Dispose only
' records its state.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio7.MyMath.DrawingUtilities
Imports System.Drawing

Namespace Measurement
    Public Class Mercury
        Implements ICloneable, IDisposable

#Region " Fields "

        Private _width As Single
        Private _height As Single
        Private _left As Single
        Private _top As Single
        Private _visible As Boolean = True

#End Region

#Region " Properties "

        Public Property Width() As Single
            Get
                Return _width
            End Get

            Set(ByVal value As Single)
                _width = value
            End Set
        End Property

        Public Property Height() As Single
            Get
                Return _height
            End Get

            Set(ByVal value As Single)
                _height = value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return _left
            End Get

            Set(ByVal value As Single)
                _left = value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return _top
            End Get

            Set(ByVal value As Single)
                _top = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get

            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

#End Region

#Region " Draw "

        ''' <summary>
        ''' Nothing is drawn when Visible is False. A Nothing graphics throws ArgumentNullException
        ''' first.
        ''' </summary>
        Public Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
            If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")

            If Me.Visible Then
                Dim myBrush As SolidBrush = Nothing

                Try
                    ' Each value is rounded with CInt before being stored as Single, so edges land
                    ' on whole pixels. For example, Left 10.3, zoom 1.5 and offsetLeft 5 give
                    ' 15.45 minus 5, which is 10.45, rounded to 10.
                    Dim left As Single = CInt((Me.Left * zoom - offsetLeft))
                    Dim top As Single = CInt((Me.Top * zoom - offsetTop))
                    Dim width As Single = CInt(Me.Width * zoom)
                    ' Width and height are rounded separately from the position, so the right edge
                    ' is left plus the rounded width rather than the rounded scaled right edge.
                    Dim height As Single = CInt(Me.Height * zoom)

                    ' Get a rectangle for filling, NOT DRAWING.
                    Dim boundaries As RectangleF = New RectangleF(left, top, width, height)

                    ' A new brush is made on each call, and its red color is fixed rather than
                    ' taken from a property.
                    myBrush = New SolidBrush(Color.Red)

                    Try

                        ' A GDI+ ExternalException from the fill is swallowed, so the caller sees
                        ' no error and the brush is still disposed in the Finally block.
                        myGraphics.FillRectangle(myBrush, boundaries)

                    Catch ex As Runtime.InteropServices.ExternalException
                    End Try
                Finally

                    If myBrush IsNot Nothing Then
                        myBrush.Dispose()
                    End If

                End Try
            End If
        End Sub

#End Region

#Region " Methods: ICloneable "

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

#End Region

#Region " Methods: IDisposable "

        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' No field holds a disposable object, so this only marks the instance as disposed.
            If Not Me.disposedValue Then
                If disposing Then

                End If
            End If

            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
#End Region

    End Class
End Namespace
