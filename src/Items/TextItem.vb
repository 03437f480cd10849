' Wraps a Components.XLabel so a single piece of text can take part in item layout. The
' constructor sizes the item from the label's calculated width and height. The location methods
' move the item's rectangle and the label's Left and Top together, and Draw hands off entirely to
' the label.
#Region " Imports "

Imports System.Drawing
Imports System.Data.OleDb
Imports ZallaLor.MathResourceStudio7.Enumerations

#End Region

#Region " Root namespace "

Namespace Items

#Region " TextItem class "

  Public Class TextItem
    Inherits Item

#Region " Private variables "

    ''' <summary>
    ''' Each item owns its own label instance; Clone swaps in a copy so the original and the clone
    ''' do not share it.
    ''' </summary>
    Private _textLabel As New Components.XLabel

#End Region

#Region " Properties "

    Public Property TextLabel() As Components.XLabel
      Get
        Return _textLabel
      End Get
      Set(ByVal Value As Components.XLabel)
        _textLabel = Value
      End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Text and font are set before measuring, since Width and Height are taken from the label's
    ''' calculated size.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color)

      MyBase.New()

      ItemType = ItemTypeEnumeration.Text
      TextLabel.Text = text
      TextLabel.Font = font
      TextLabel.Color = color
      Width = TextLabel.CalculateWidth()
      Height = TextLabel.CalculateHeight()

    End Sub

#End Region

#Region " SetLocationLeft "

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

      Me.Left = left
      TextLabel.Left = Me.Left

    End Sub

#End Region

#Region " AdjustLocationLeft "

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      Me.Left = Me.Left + leftAdjustment
      ' The label is shifted by the same delta rather than copied from Left, so any offset between
      ' the two is kept.
      TextLabel.Left += leftAdjustment

    End Sub

#End Region

#Region " SetLocationTop "

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top
      TextLabel.Top = Me.Top

    End Sub

#End Region

#Region " AdjustLocationTop "

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      Me.Top = Me.Top + topAdjustment
      TextLabel.Top += topAdjustment

    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object

      Dim myItem As TextItem
      Dim myTextLabel As Components.XLabel

      ' MemberwiseClone alone would leave both items pointing at one label, so moving the clone
      ' would also move the original; the label is therefore cloned and swapped in.
      myItem = CType(MemberwiseClone(), TextItem)
      myTextLabel = CType(TextLabel.Clone, Components.XLabel)
      myItem.TextLabel = myTextLabel

      Return myItem

    End Function

#End Region

#Region " Draw "

    Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

      ' The label draws itself with the same zoom and offsets, and the item's own Left and Top are
      ' not read here, which is why the location methods keep the label in step.
      TextLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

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
