' Holds one measured, positioned piece of a displayed expression: its text Value, type, font,
' color, size and location. Refresh assigns the font and color and remeasures Width and Height
' from Value. The owner then sets Left and Top and calls Draw, which scales by zoom and subtracts
' offsets. Clone returns a shallow copy.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.MyCollections


Namespace Algebra


    Public Class DisplayComponent
        Implements ICloneable
        ' _displaytype
        Private _displaytype As AlgebraComponentTypeEnumeration
        Public Property DisplayType() As AlgebraComponentTypeEnumeration
            Get
                Return _displaytype
            End Get
            Set(ByVal value As AlgebraComponentTypeEnumeration)
                _displaytype = value
            End Set
        End Property

        ' _symbol
        Private _symbol As Boolean
        ''' <summary>
        ''' Marks components that layout pads with extra spacing; it is set independently of
        ''' DisplayType.
        ''' </summary>
        Public Property Symbol() As Boolean
            Get
                Return _symbol
            End Get

            Set(ByVal value As Boolean)
                _symbol = value
            End Set
        End Property

        ' _value
        Private _value As String = String.Empty
        Public Property Value() As String
            Get
                Return _value
            End Get

            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        ' _displayValue
        Private _displayValue As String = String.Empty
        ''' <summary>
        ''' Neither measuring nor drawing in this class reads this property; both use Value.
        ''' </summary>
        Public Property DisplayValue() As String
            Get
                Return _displayValue
            End Get

            Set(ByVal value As String)
                _displayValue = value
            End Set
        End Property

        ' _font
        Private _font As Font
        ''' <summary>
        ''' Stores the reference that is passed in; Draw reads its Name, Size and Style to build a
        ''' zoomed font.
        ''' </summary>
        Public Property Font() As Font
            Get
                Return _font
            End Get

            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        ' _color
        Private _color As Color
        Public Property Color() As Color
            Get
                Return _color
            End Get

            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        ' _width
        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get

            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        ' _height
        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get

            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        ' _left
        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get

            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        ' _top
        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get

            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        ' _group
        Private _group As Integer
        ''' <summary>
        ''' Stored only; nothing in this class reads Group or Level.
        ''' </summary>
        Public Property Group() As Integer
            Get
                Return _group
            End Get

            Set(ByVal value As Integer)
                _group = value
            End Set
        End Property

        ' _level
        Private _level As Integer
        Public Property Level() As Integer
            Get
                Return _level
            End Get

            Set(ByVal value As Integer)
                _level = value
            End Set
        End Property

        Public Sub New()
            ' do nothing
        End Sub

        ''' <summary>
        ''' Font stays unset here, so Refresh must run before Draw or any measuring.
        ''' </summary>
        Public Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal componentValue As String)
            DisplayType = type
            Value = componentValue
        End Sub

        Public Sub Refresh(ByVal newFont As Font, ByVal newColor As Color)

            Me.Font = newFont
            Me.Color = newColor
            Me.CalculateDimensions()

        End Sub

        ''' <summary>
        ''' Width must be assigned before Height, because the height measurement takes twice the new
        ''' Width as an argument.
        ''' </summary>
        Private Sub CalculateDimensions()
            Me.Width = GetStringWidthExact(Value, Font)
            Me.Height = GetStringHeight(Value, Font, Width * 2)
        End Sub

        ''' <summary>
        ''' Maps logical coordinates to device ones: position and size are multiplied by zoom and
        ''' the offsets are subtracted. For example, Left 40, zoom 1.5 and offsetLeft 10 give x 50.
        ''' The font is rebuilt at Size * zoom. The caller's StringFormat is cloned so that forcing
        ''' Near alignment does not change it.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim myBrush As New SolidBrush(Me.Color)
            Dim myFont As New Font(Font.Name, Font.Size * zoom, Font.Style)
            Dim myRectangleF As System.Drawing.RectangleF
            Dim myLeft As Single = Me.Left * zoom - offsetLeft
            Dim myTop As Single = Me.Top * zoom - offsetTop
            Dim myWidth As Single = Me.Width * zoom
            Dim myHeight As Single = Me.Height * zoom
            myRectangleF = New RectangleF(myLeft, myTop, myWidth, myHeight)
            Dim myLocalStringFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
            myLocalStringFormat.Alignment = StringAlignment.Near
            myLocalStringFormat.LineAlignment = StringAlignment.Near

            graphics.DrawString(Me.Value, myFont, myBrush, myLeft, myTop, myLocalStringFormat)

            ' The brush, scaled font and cloned format are created for each call and released
            ' here.
            myBrush.Dispose()
            myFont.Dispose()
            myLocalStringFormat.Dispose()
        End Sub

        ''' <summary>
        ''' Shallow copy: the clone shares the same Font object as the original.
        ''' </summary>
        Public Function [Clone]() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
