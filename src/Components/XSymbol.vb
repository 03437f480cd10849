' Describes a small symbol placed in document units and paints it at a zoom and scroll offset.
' Draw picks a routine by the Symbol value; only Addition has one, so other values draw nothing.
' The location setters place the symbol absolutely, while AdjustLocationLeft moves it relative to
' where it is.
Imports System.ComponentModel
Imports System.Drawing

Namespace Components
Public Class XSymbol
    Implements ICloneable

#Region " Instance Attributes "

    <CategoryAttribute("XSymbol"),
    DescriptionAttribute("Symbol Object"),
     PropertyOrderAttribute(1)>
    Public Property Symbol As Enumerations.SymbolsEnumeration

    <CategoryAttribute("XSymbol"),
    DescriptionAttribute("Symbol Index"),
     PropertyOrderAttribute(2)>
    Public Property Index As Integer

    <CategoryAttribute("XSymbol"),
    DescriptionAttribute("Arrow Key"),
    BrowsableAttribute(False),
     PropertyOrderAttribute(3)>
    Public Property Key As String = String.Empty

    <CategoryAttribute("XSymbol"),
    DescriptionAttribute("Arrow Visibility"),
    PropertyOrderAttribute(4)>
    Public Property Visible As Boolean = True

    <CategoryAttribute("XSymbol"),
   DescriptionAttribute("Symbol Width"),
    PropertyOrderAttribute(5)>
    Public Property Width As Integer

    <CategoryAttribute("XSymbol"),
    DescriptionAttribute("Symbol Height"),
     PropertyOrderAttribute(6)>
    Public Property Height As Integer

    <CategoryAttribute("XSymbol"),
   DescriptionAttribute("Symbol Left Location"),
    PropertyOrderAttribute(7)>
    Public Property Left As Integer

    <CategoryAttribute("XSymbol"),
    DescriptionAttribute("Symbol Top Location"),
     PropertyOrderAttribute(8)>
    Public Property Top As Integer

    <CategoryAttribute("XSymbol"),
   DescriptionAttribute("Symbol's Color"),
    PropertyOrderAttribute(9)>
    Public Property MyColor As Color

#End Region


    ' Public Methods

    Public Sub New()

    End Sub

    Public Sub New(ByVal symbol As Enumerations.SymbolsEnumeration, ByVal width As Integer, ByVal height As Integer)
        Me.Symbol = symbol
        Me.Width = width
        Me.Height = height
    End Sub

    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
    End Sub

    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Hidden symbols return here; DrawAddition itself does not check Visible, so callers that
        ' invoke it directly draw regardless.
        If Visible = False Then Return

        Select Case Symbol
            Case Enumerations.SymbolsEnumeration.Addition
                DrawAddition(graphics, offsetLeft, offsetTop, zoom)
        End Select

    End Sub

    Public Sub DrawAddition(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim penWidth As Single = 2
        Dim x1 As Integer         ' Starting X Coordinate
        Dim x2 As Integer         ' Ending X Coordinate
        Dim y1 As Integer         ' Starting Y Coordinate
        Dim y2 As Integer         ' Ending Y Coordinate

        ' Smoothing is switched off on the caller's Graphics and not restored, so later drawing on
        ' the same surface also runs without antialiasing.
        graphics.SmoothingMode = Drawing2D.SmoothingMode.None
        ' The pen stays 2 wide at every zoom, so the strokes do not thicken when zoomed.
        Dim myPen As New Pen(MyColor, penWidth)
        ' The vertical stroke runs down the centre column, found with integer division; Left 10
        ' and Width 9 at zoom 2 with no offset put it at x = (10 + 4) * 2 = 28, running from Top
        ' to Top plus Height.
        x1 = CInt((Left + Width \ 2) * zoom - offsetLeft)
        x2 = CInt((Left + Width \ 2) * zoom - offsetLeft)
        y1 = CInt(Top * zoom - offsetTop)
        y2 = CInt((Top + Height) * zoom - offsetTop)
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        ' The horizontal stroke spans the full width at the centre row; with the numbers above it
        ' runs from x 20 to x 38.
        x1 = CInt(Left * zoom - offsetLeft)
        x2 = CInt((Left + Width) * zoom - offsetLeft)
        y1 = CInt((Top + Height \ 2) * zoom - offsetTop)
        y2 = CInt((Top + Height \ 2) * zoom - offsetTop)
        graphics.DrawLine(myPen, x1, y1, x2, y2)

        myPen.Dispose()

    End Sub

#Region " ICloneable Implementation "

    ''' <summary>
    ''' Every field is a value or a string, so the shallow copy is fully independent of the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

#End Region

End Class
End Namespace
