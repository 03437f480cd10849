' Draws a four-segment stroke shaped like a radical sign, scaled and offset for the view.
' CalculateDimensions must run before Draw, because Draw sizes every segment from the measured box
' dimensions.
Option Strict On

Public Class RootSymbol
Implements ICloneable

  Public Property Color As Color = Color.Black
  Public Property CheckBoxWidth As Integer
  Public Property CheckBoxHeight As Integer
  Property Top As Integer
  Property Left As Integer
  Property TailLength As Integer

  Sub CalculateDimensions(font As Font)
    ' Measures the digit 2 so the box spans one digit's width and line height in this font.
    Dim s = CStr(2)
    CheckBoxWidth = Utilities.GetStringWidth(s, font)
    CheckBoxHeight = Utilities.GetSingleLineStringHeight(s, font)
  End Sub

  Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

    If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

    Dim pen As New Pen(Color)
    Dim startX As Integer, startY As Integer
    Dim endX As Integer, endY As Integer
    Using path As New Drawing2D.GraphicsPath
      ' Each point is scaled by zoom before the offset is subtracted; Left 10, zoom 2 and
      ' offsetLeft 5 give x 15.
      startX = CInt((Left * zoom)) - offsetLeft
      ' The first segment rises from 60% to 50% of the box height across its first tenth.
      startY = CInt((Top + CheckBoxHeight * 0.6) * zoom) - offsetTop
      endX = CInt((Left + CheckBoxWidth * 0.1) * zoom) - offsetLeft
      endY = CInt((Top + CheckBoxHeight * 0.5) * zoom) - offsetTop
      path.AddLine(startX, startY, endX, endY)

      startX = endX
      startY = endY
      endX = CInt((Left + CheckBoxWidth * 0.5) * zoom) - offsetLeft
      endY = CInt(((Top + CheckBoxHeight) * zoom)) - offsetTop
      path.AddLine(startX, startY, endX, endY)

      startX = endX
      startY = endY
      endX = CInt(((Left + CheckBoxWidth) * zoom)) - offsetLeft
      endY = CInt(Top * zoom) - offsetTop
      path.AddLine(startX, startY, endX, endY)

      startX = endX
      startY = endY
      ' The tail runs level along the top for 90% of TailLength.
      endX = CInt((Left + CheckBoxWidth + TailLength * 0.9) * zoom) - offsetLeft
      endY = CInt((Top) * zoom) - offsetTop
      path.AddLine(startX, startY, endX, endY)

      graphics.DrawPath(pen, path)
    End Using
    pen.Dispose()
  End Sub

  Public Function Clone() As Object Implements ICloneable.Clone
    Dim clonedItem As RootSymbol
    ' MemberwiseClone copies every property, and all of them are value types here.
    clonedItem = CType(MemberwiseClone(), RootSymbol)
    Return clonedItem
  End Function
End Class
