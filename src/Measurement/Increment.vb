' Holds one horizontal line segment, with position, length, width and color stored in unzoomed
' units, and draws it. Draw scales these by zoom and subtracts the offsets to get device
' coordinates. The extended-length flags and Value are only stored here. Clone gives an
' independent copy because every field is a value type.
Imports ZallaLor.MathResourceStudio7.MyMath.DrawingUtilities
Imports System.Drawing

Namespace Measurement
    Public Class Increment
        Implements ICloneable, IDisposable

#Region " Fields "

        Private _spacing As Single
        Private _left As Single
        Private _top As Single
        Private _visible As Boolean = True
        ''' <summary>
        ''' Width in unzoomed units. Draw multiplies it by zoom and rounds it to a whole number.
        ''' </summary>
        Private _lineWidth As Single = 0.7F
        Private _length As Single
        Private _isExtendedLength As Boolean
        Private _isMidExtendedLength As Boolean
        Private _myColor As Color = Color.Gray
        Private _value As Integer

#End Region

#Region " Properties "

        Public Property Spacing() As Single
            Get
                Return _spacing
            End Get

            Set(value As Single)
                _spacing = value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return _left
            End Get

            Set(value As Single)
                _left = value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return _top
            End Get

            Set(value As Single)
                _top = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get

            Set(value As Boolean)
                _visible = value
            End Set
        End Property

        Public Property LineWidth() As Single
            Get
                Return _lineWidth
            End Get

            Set(value As Single)
                _lineWidth = value
            End Set
        End Property

        Public Property Length() As Single
            Get
                Return _length
            End Get

            Set(value As Single)
                _length = value
            End Set
        End Property

        Public Property IsExtendedLength() As Boolean
            Get
                Return _isExtendedLength
            End Get

            Set(value As Boolean)
                _isExtendedLength = value
            End Set
        End Property

        Public Property IsMidExtendedLength() As Boolean
            Get
                Return _isMidExtendedLength
            End Get

            Set(value As Boolean)
                _isMidExtendedLength = value
            End Set
        End Property

        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get

            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return _value
            End Get

            Set(ByVal value As Integer)
                _value = value
            End Set
        End Property

#End Region

#Region " Draw "

        ''' <summary>
        ''' offsetLeft and offsetTop are subtracted after scaling, so they are in device pixels, not
        ''' unzoomed units. Nothing is drawn when Visible is False, and a Nothing graphics throws
        ''' before any work is done.
        ''' </summary>
        Public Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
            If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")

            If Me.Visible Then
                Dim myPen As Pen = Nothing

                Try

                    ' Get line width scaled by zoom.
                    Dim adjustedLineWidth As Integer = 0
                    ' CInt rounds to the nearest integer, with halves going to the even number. At
                    ' zoom 1 the default 0.7 becomes 1. At zoom 2 it is 1.4 and becomes 1. At zoom
                    ' 0.5 it is 0.35 and becomes 0.
                    adjustedLineWidth = CInt((LineWidth * zoom))

                    ' Get left and right.
                    Dim left As Single = Me.Left * zoom - offsetLeft
                    ' The right end is the scaled sum of Left and Length. For example, Left 10,
                    ' Length 5, zoom 2 and offsetLeft 4 give left 16 and right 26.
                    Dim right As Single = ((Me.Left + Me.Length) * zoom) - offsetLeft

                    ' Get top of both ends.
                    Dim upperLeft As Single = Me.Top * zoom - offsetTop
                    ' Both ends use Top, so the line is always horizontal.
                    Dim upperRight As Single = Me.Top * zoom - offsetTop

                    myPen = New Pen(Me.MyColor, adjustedLineWidth)

                    Try

                        ' A GDI+ ExternalException from DrawLine is caught and dropped, so the
                        ' caller sees no exception and the Finally block still disposes the pen.
                        myGraphics.DrawLine(myPen, left, upperLeft, right, upperRight)

                    Catch ex As Runtime.InteropServices.ExternalException
                    End Try
                Finally

                    If myPen IsNot Nothing Then
                        ' The pen is created on every call and released here whenever it was
                        ' created, even if DrawLine fails.
                        myPen.Dispose()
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
            ' No field holds a disposable object, so there is nothing to release. The flag only
            ' records that Dispose has run.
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
