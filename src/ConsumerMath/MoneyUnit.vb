Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace ConsumerMath

    ''' <summary>
    ''' One play-money unit with its value, two side images and an unzoomed position and size.
    ''' </summary>
    Public Class MoneyUnit
        Implements System.ICloneable

#Region "Class level Fields"
        ' Can be bill image, coin image, gift card, etc.
        Private _imageIndex As Integer
        Private _value As Decimal
        Private _active As Boolean
        ' Currency bills and coins can be two-sided, like a quarter with heads and tails.
        ' For two-sided units, the UnitSide property determines which image to show.
        Private _unitSide As Integer
        ' Image of "obverse" side of currency unit
        Private _obverseImage As Image
        ' Image of "reverse" side of two-sided currency unit
        Private _reverseImage As Image
        ' Width of image
        Private _width As Integer
        ' Height of image
        Private _height As Integer
        ' The coordinates of top left corner
        Private _left As Integer
        Private _top As Integer
#End Region

#Region "Properties"
        Public Property ImageIndex() As Integer
            Get
                Return Me._imageIndex
            End Get
            Set(ByVal Value As Integer)
                Me._imageIndex = Value
            End Set
        End Property

        Public Property Value() As Decimal
            Get
                Return Me._value
            End Get
            Set(ByVal Value As Decimal)
                Me._value = Value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return Me._active
            End Get
            Set(ByVal Value As Boolean)
                Me._active = Value
            End Set
        End Property

        Public Property UnitSide() As Integer
            Get
                Return Me._unitSide
            End Get
            Set(ByVal Value As Integer)
                Me._unitSide = Value
            End Set
        End Property


        Public Property ObverseImage() As Image
            Get
                Return Me._obverseImage
            End Get
            Set(ByVal Value As Image)
                Me._obverseImage = Value
            End Set
        End Property

        Public Property ReverseImage() As Image
            Get
                Return Me._reverseImage
            End Get
            Set(ByVal Value As Image)
                Me._reverseImage = Value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return Me._width
            End Get
            Set(ByVal Value As Integer)
                Me._width = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return Me._height
            End Get
            Set(ByVal Value As Integer)
                Me._height = Value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return Me._left
            End Get
            Set(ByVal Value As Integer)
                Me._left = Value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return Me._top
            End Get
            Set(ByVal Value As Integer)
                Me._top = Value
            End Set
        End Property

#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Used in Money Playground to set display dimensions for this unit
        ''' </summary>
        ''' <param name="factor">Percentage number</param>
        ''' <remarks>
        '''     Right now all units scale the same.
        ''' </remarks>
        Public Sub SetDimensions(ByVal factor As Integer)
            ' Percentage to scale, minus 0.1. For example, factor 100 gives ratio 0.9, so a 200 x
            ' 100 image becomes 180 x 90.
            Dim ratio As Double = factor * 0.01
            ' Adjust width and height so don't see any square shadows.  10% smaller doesn't work.
            ratio -= 0.1

            ' Both sides are sized from the obverse image. Without it, Width and Height keep their
            ' previous values.
            If Me.ObverseImage IsNot Nothing Then
                Me.Width = CInt(Me.ObverseImage.Width * ratio)
                Me.Height = CInt(Me.ObverseImage.Height * ratio)
            End If
        End Sub

        ''' <summary>
        ''' Draw unit on Playground
        ''' </summary>
        ''' <param name="graphics">Rendering area</param>
        ''' <param name="zoom">Zoom in/out percentage</param>
        ''' <param name="offsetLeft">Horizontal scroll position in pixels</param>
        ''' <param name="offsetTop">Vertical scroll position in pixels</param>
        Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            ' Left, Top, Width and Height are stored unzoomed and scaled here. For example, Left
            ' 50, zoom 2 and offsetLeft 30 give x = 70.
            Dim unitRectangleF As RectangleF = _
                New RectangleF((Me.Left * zoom) - offsetLeft, (Me.Top * zoom) - offsetTop, Me.Width * zoom, Me.Height * zoom)

            ' A drawing failure of these two exception types is ignored, so the unit is simply not
            ' drawn.
            Try
                ' Only 0 shows the obverse; any other value shows the reverse. A missing image for
                ' that side draws nothing.
                If Me.UnitSide = 0 Then
                    If Me.ObverseImage IsNot Nothing Then
                        ' draw the obverse side of the unit
                        graphics.DrawImage(Me.ObverseImage, unitRectangleF)
                    End If
                Else
                    If Me.ReverseImage IsNot Nothing Then
                        ' draw the reverse side of the unit
                        graphics.DrawImage(Me.ReverseImage, unitRectangleF)
                    End If
                End If

            Catch ex As System.Runtime.InteropServices.ExternalException
            Catch err As InvalidOperationException

            End Try

        End Sub

        ''' <summary>
        ''' Reads MoneyUnit from xml and assigns properties.
        ''' </summary>
        ''' <param name="iterator">XPathNodeIterator pointing at Item nodes.</param>
        ''' <remarks>
        '''     Pass iterator as parameter rather than XPathNavigator, since we already have an
        '''     iterator on this node list and can therefore process the list more efficiently
        '''     than using the XPathNavigator.
        ''' </remarks>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' With no iterator, all properties are left unchanged.
            If iterator IsNot Nothing Then
                ' Attributes are read by position, not by name, so the saved XML must list value,
                ' image index, active and unit side in that order. MoveToParent returns the
                ' iterator's current node to the Item element so the caller can keep iterating.
                iterator.Current.MoveToFirstAttribute()
                ' Read the attributes.
                Me.Value = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.ImageIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                ' The string goes through VB's String-to-Boolean conversion, so it must be "True",
                ' "False" or a number. Any other text throws InvalidCastException.
                Me.Active = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.UnitSide = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToParent()
            End If
        End Sub

        '''<summary>
        '''     Create a copy of this object
        '''</summary>
        '''<returns>
        '''     Object that is copy of this object
        '''</returns>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone makes a shallow copy, so the clone shares the same Image objects as
            ' the original. Disposing an image through one copy affects the other.
            Return Me.MemberwiseClone
        End Function

    End Class

End Namespace
