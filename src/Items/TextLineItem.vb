' Draws one line of text inside the item's rectangle with a chosen font, color and horizontal
' alignment, without wrapping or clipping. The constructor fixes the width and maps the program's
' left, center and right alignment to StringAlignment, and the location methods just move the
' inherited rectangle. Draw scales the font and bounds by zoom, builds a local copy of the
' caller's StringFormat with this item's settings, and renders the text.
#Region " Imports "

Imports System.Drawing
Imports System.Data.OleDb
Imports ZallaLor.MathResourceStudio7.Enumerations

#End Region

#Region " Root namespace "

Namespace Items

#Region " TextLineItem class "

  Public Class TextLineItem
    Inherits Item

#Region " Private variables "

    Private _text As String = String.Empty
    ''' <summary>
    ''' A 12-point generic sans-serif default, which the constructor replaces with its font
    ''' argument.
    ''' </summary>
    Private _font As New Font(FontFamily.GenericSansSerif, 12)
    Private _color As Color = Color.Black
    Private _alignment As StringAlignment
    Private _lineAlignment As StringAlignment

#End Region

#Region " Properties "

    Public Property Text() As String
      Get
        Return _text
      End Get
      Set(ByVal Value As String)
        _text = Value
      End Set
    End Property

    Public Property Font() As Font
      Get
        Return _font
      End Get
      Set(ByVal Value As Font)
        _font = Value
      End Set
    End Property

    Public Property Color() As Color
      Get
        Return _color
      End Get
      Set(ByVal Value As Color)
        _color = Value
      End Set
    End Property

    Public Property Alignment() As StringAlignment
      Get
        Return _alignment
      End Get
      Set(ByVal Value As StringAlignment)
        _alignment = Value
      End Set
    End Property

    Public Property LineAlignment() As StringAlignment
      Get
        Return _lineAlignment
      End Get
      Set(ByVal Value As StringAlignment)
        _lineAlignment = Value
      End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal width As Integer, ByVal textAlignment As AlignmentEnumeration)

      MyBase.New()

      ItemType = ItemTypeEnumeration.TextLine
      Me.Text = text
      Me.Font = font
      Me.Color = color
      Me.Width = width

      ' Any other AlignmentEnumeration value leaves Alignment at its default, Near, which places
      ' the text at the left.
      Select Case textAlignment

        Case AlignmentEnumeration.Left
          Alignment = StringAlignment.Near

        Case AlignmentEnumeration.Center
          Alignment = StringAlignment.Center

        Case AlignmentEnumeration.Right
          Alignment = StringAlignment.Far

      End Select

    End Sub

#End Region

#Region " SetLocationLeft "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

      Me.Left = left

    End Sub

#End Region

#Region " AdjustLocationLeft "

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      Me.Left = Me.Left + leftAdjustment

    End Sub


#End Region

#Region " SetLocationTop "

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top

    End Sub

#End Region

#Region " AdjustLocationTop "

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      Me.Top = Me.Top + topAdjustment

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' A shallow copy: the clone shares the same Font object with the original, while the text,
    ''' color and alignments are copied as values.
    ''' </summary>
    Public Overrides Function Clone() As Object

      Dim myItem As TextLineItem

      myItem = CType(MemberwiseClone(), TextLineItem)

      Return myItem

    End Function

#End Region

#Region " Draw "

    Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
      ' The caller's format is required because it is cloned as the base for the local one.
      If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

      Dim myBrush As SolidBrush
      Dim myFont As Font
      Dim leftInPixels, topInPixels As Single
      Dim widthInPixels, heightInPixels As Single
      Dim bounds As RectangleF
      Dim myLocalStringFormat As StringFormat

      myBrush = New SolidBrush(Color)
      ' The font size is multiplied by zoom so the text scales with the layout; for example, size
      ' 12 at zoom 1.5 draws at 18.
      myFont = New Font(Me.Font.Name, (Me.Font.Size * zoom), Me.Font.Style)

      leftInPixels = Left * zoom - offsetLeft
      topInPixels = Top * zoom - offsetTop
      widthInPixels = Width * zoom
      heightInPixels = Height * zoom

      bounds = New RectangleF(leftInPixels, topInPixels, widthInPixels, heightInPixels)
      ' Cloning leaves the caller's StringFormat untouched while this item sets alignment,
      ' trimming and flags for its own draw.
      myLocalStringFormat = CType(myStringFormat.Clone(), StringFormat)
      myLocalStringFormat.Alignment = Alignment
      myLocalStringFormat.LineAlignment = StringAlignment.Near
      myLocalStringFormat.Trimming = StringTrimming.None
      ' NoWrap keeps the text on one line, and NoClip lets it extend past the bounds instead of
      ' being cut off; with Trimming set to None, no text is replaced by an ellipsis.
      myLocalStringFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

      Try
        ' An ExternalException from GDI+ is caught and ignored, so a failed draw skips this item's
        ' text without stopping the rest of the page.
        graphics.DrawString(Text, myFont, myBrush, bounds, myLocalStringFormat)

      Catch ex As Runtime.InteropServices.ExternalException

      End Try

      ' The scaled font, the brush and the format copy are created on every call, so each is
      ' disposed here.
      myBrush.Dispose()
      myFont.Dispose()
      myLocalStringFormat.Dispose()

    End Sub

#End Region

#Region " Edit "

    Public Overrides Function Edit() As Boolean

      Return False

    End Function

#End Region

#Region " WriteXml "

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

      Return writer

    End Function

#End Region

  End Class

#End Region

End Namespace

#End Region
