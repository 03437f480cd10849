' Holds the text, font, color, position and size of a single character taken from rich text, along
' with optional indent, bullet and vertical-offset settings. RichTextLineItem creates one of these
' for each character while drawing. It fills in Text, Font, the two pixel positions, Width, Left
' and Height, and uses them to place each glyph. Clone gives the copy its own Font and Dispose
' releases the Font, so each instance owns the font assigned to it.
Namespace Items

    ''' <summary>
    ''' A character for use with the RichTextBinder
    ''' </summary>
    Public Class RichTextCharacter
        Implements IDisposable
        Implements ICloneable

#Region "Declarations"

        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so string calls such as Trim work on a
        ''' new character.
        ''' </summary>
        Private _text As String = String.Empty
        Private _charOffset As Integer
        Private _hangingIndent As Integer
        Private _indent As Integer
        ''' <summary>
        ''' Backs the FontAscentHeight property; the field and the property have different names.
        ''' </summary>
        Private _baselineOffset As Integer
        Private _font As Font
        Private _isBulleted As Boolean
        ''' <summary>
        ''' Neither cloned nor disposed. A clone shares it with the original, and releasing it is
        ''' left to whoever created it.
        ''' </summary>
        Private _bulletedFont As Font
        Private _bulletedLeft As Integer
        Private _bulletedTop As Integer
        Private _color As Color
        Private _keyColor As Color
        Private _isHidden As Boolean
        ''' <summary>
        ''' A Single, unlike Top, because horizontal positions are built by adding fractional widths
        ''' such as 7.3.
        ''' </summary>
        Private _left As Single
        Private _top As Integer
        Private _width As Single
        Private _height As Integer
        ''' <summary>
        ''' Pixel x positions of this character and of the next one, read from the rich text box.
        ''' RichTextLineItem sets Width to their difference plus 0.3.
        ''' </summary>
        Private _startPositionFromCharacterIndex As Integer
        Private _endPositionFromCharacterIndex As Integer

#End Region

#Region "Properties"

        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(ByVal Value As String)
                Me._text = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets an integer value that determines the vertical offset for characters that 
        ''' are mathematical exponents or chemical formula enumerators.
        ''' </summary>
        ''' <value>
        ''' An integer value that specifies the vertical (y) displacement for characters.
        ''' </value>
        Public Property CharOffset() As Integer
            Get
                Return Me._charOffset
            End Get
            Set(ByVal Value As Integer)
                Me._charOffset = Value
            End Set
        End Property

        Public Property HangingIndent() As Integer
            Get
                Return Me._hangingIndent
            End Get
            Set(ByVal Value As Integer)
                Me._hangingIndent = Value
            End Set
        End Property

        Public Property Indent() As Integer
            Get
                Return Me._indent
            End Get
            Set(ByVal Value As Integer)
                Me._indent = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets an integer value that specifies the baseline offset of characters.
        ''' </summary>
        ''' <value>
        ''' An integer value that defines the vertical(y) distance from the baseline of the containing text element.
        ''' </value>
        Public Property FontAscentHeight() As Integer
            Get
                Return Me._baselineOffset
            End Get
            Set(ByVal Value As Integer)
                Me._baselineOffset = Value
            End Set
        End Property

        ''' <summary>
        ''' Assigning a font hands its disposal to this character. The setter does not release the
        ''' font it replaces.
        ''' </summary>
        Public Property Font() As Font
            Get
                Return Me._font
            End Get
            Set(ByVal Value As Font)
                Me._font = Value
            End Set
        End Property

        Public Property IsBulleted() As Boolean
            Get
                Return Me._isBulleted
            End Get
            Set(ByVal Value As Boolean)
                Me._isBulleted = Value
            End Set
        End Property

        Public Property BulletedFont() As Font
            Get
                Return Me._bulletedFont
            End Get
            Set(ByVal Value As Font)
                Me._bulletedFont = Value
            End Set
        End Property

        Public Property BulletedLeft() As Integer
            Get
                Return Me._bulletedLeft
            End Get
            Set(ByVal Value As Integer)
                Me._bulletedLeft = Value
            End Set
        End Property

        Public Property BulletedTop() As Integer
            Get
                Return Me._bulletedTop
            End Get
            Set(ByVal Value As Integer)
                Me._bulletedTop = Value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return Me._color
            End Get
            Set(ByVal Value As Color)
                Me._color = Value
            End Set
        End Property

        Public Property KeyColor() As Color
            Get
                Return Me._keyColor
            End Get
            Set(ByVal Value As Color)
                Me._keyColor = Value
            End Set
        End Property

        Public Property IsHidden() As Boolean
            Get
                Return Me._isHidden
            End Get
            Set(ByVal Value As Boolean)
                Me._isHidden = Value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return Me._left
            End Get
            Set(ByVal Value As Single)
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

        Public Property Width() As Single
            Get
                Return Me._width
            End Get
            Set(ByVal Value As Single)
                Me._width = Value
            End Set
        End Property

        ''' <summary>
        ''' Set from the font's Height when the line is drawn.
        ''' </summary>
        Public Property Height() As Integer
            Get
                Return Me._height
            End Get
            Set(ByVal Value As Integer)
                Me._height = Value
            End Set
        End Property

        Public Property StartPositionFromCharacterIndex() As Integer
            Get
                Return Me._startPositionFromCharacterIndex
            End Get
            Set(ByVal Value As Integer)
                Me._startPositionFromCharacterIndex = Value
            End Set
        End Property

        Public Property EndPositionFromCharacterIndex() As Integer
            Get
                Return Me._endPositionFromCharacterIndex
            End Get
            Set(ByVal Value As Integer)
                Me._endPositionFromCharacterIndex = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' This is a shallow copy, except that the clone gets its own copy of the Font, so disposing
        ''' either one leaves the font of the other usable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone copies every field, including disposedValue. A clone of a disposed
            ' character therefore also counts as disposed and has no font, because Dispose set the
            ' font to Nothing.
            Dim myCharacter As RichTextCharacter = Me.MemberwiseClone
            If Not Me._font Is Nothing Then
                myCharacter._font = CType(Me._font.Clone(), Font)
            End If
            Return myCharacter
        End Function

#Region "IDisposable Support"
        ''' <summary>
        ''' Set on the first Dispose call, so later calls release nothing.
        ''' </summary>
        Private disposedValue As Boolean        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The font is released only when disposing is True, which is the call made by
            ' Dispose(). With False, nothing is freed but the instance is still marked disposed.
            If Me.disposedValue = False Then
                If disposing Then
                    If Not Me._font Is Nothing Then
                        Me._font.Dispose()
                        Me._font = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Releases the font, then tells the garbage collector not to run a finalizer for this
            ' instance.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class

End Namespace
