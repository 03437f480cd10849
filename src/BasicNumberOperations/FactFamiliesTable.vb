' Builds, lays out and paints one fact-family block: a top row with a single triangle cell showing
' two values and their result, then four rows of five cells, each row one equation. Build creates
' the rows and cells, ApplyItems fills their text, Refresh sizes them from a font, and the
' location methods position them. Size, position, color and drawing calls all pass from the table
' to each Row and then to each Cell. Build must run before ApplyItems, which indexes rows 0 to 4
' and cells 0 to 4. Refresh must run before the location methods, because they add up the widths
' and heights it sets.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace BasicNumberOperations

  Public Class FactFamiliesTable
    Implements ICloneable

#Region "Fields"

    ''' <summary>
    ''' Index 0 is the triangle row and indexes 1 to 4 are the equation rows; only Build fills this
    ''' collection.
    ''' </summary>
    Private Rows As New TCollection(Of Row)

#End Region

#Region "Properties"

    Public Property Visible As Boolean = True

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    Public Property MyColor As Color

#End Region

#Region "Public Routines"

    ''' <summary>
    ''' Clears and recreates all five rows, so calling it again discards any text applied earlier.
    ''' </summary>
    Public Sub Build()

      Dim tempRow As Row = Nothing

      Rows.Clear()

      For rowIndex = 0 To 4

        ' Row 0 gets one triangle cell; rows 1 to 4 get five cells whose columns 0, 2 and 4 are
        ' bordered key cells.
        If rowIndex = 0 Then
          tempRow = New Row(1, False)
        Else
          tempRow = New Row(5, True)
        End If

        tempRow.Index = rowIndex
        Rows.Add(tempRow)

      Next rowIndex

    End Sub

    ''' <summary>
    ''' Puts Value1 at the triangle's left corner, Value2 at its right and ValueResult at its top.
    ''' FactFamilyType 0 selects the addition layout and any other value selects the multiplication
    ''' layout.
    ''' </summary>
    Public Sub ApplyItems(valueSet As FactFamiliesValueSet)

      Dim temp As String = String.Empty

      Rows.Item(0).Cells.Item(0).TriangleLeft = CStr(valueSet.Value1)
      Rows.Item(0).Cells.Item(0).TriangleRight = CStr(valueSet.Value2)
      Rows.Item(0).Cells.Item(0).TriangleTop = CStr(valueSet.ValueResult)

      If valueSet.FactFamilyType = 0 Then
        ApplyAdditionSubtraction(valueSet.Value1, valueSet.Value2, valueSet.ValueResult)
      Else
        ApplyMultiplicationDivision(valueSet.Value1, valueSet.Value2, valueSet.ValueResult)
      End If

    End Sub

    ''' <summary>
    ''' Writes the four related equations. For 3, 4 and 7 the rows read 3+4=7, 4+3=7, 7-3=4 and
    ''' 7-4=3. The order is the same in rows 1 to 4 each time: values go in columns 0, 2 and 4, the
    ''' operator in column 1 and "=" in column 3.
    ''' </summary>
    Public Sub ApplyAdditionSubtraction(value1 As Integer, value2 As Integer, result As Integer)

      Rows.Item(1).Cells.Item(0).Text = CStr(value1)
      Rows.Item(1).Cells.Item(1).Text = "+"
      Rows.Item(1).Cells.Item(2).Text = CStr(value2)
      Rows.Item(1).Cells.Item(3).Text = "="
      Rows.Item(1).Cells.Item(4).Text = CStr(result)

      Rows.Item(2).Cells.Item(0).Text = CStr(value2)
      Rows.Item(2).Cells.Item(1).Text = "+"
      Rows.Item(2).Cells.Item(2).Text = CStr(value1)
      Rows.Item(2).Cells.Item(3).Text = "="
      Rows.Item(2).Cells.Item(4).Text = CStr(result)

      Rows.Item(3).Cells.Item(0).Text = CStr(result)
      Rows.Item(3).Cells.Item(1).Text = "-"
      Rows.Item(3).Cells.Item(2).Text = CStr(value1)
      Rows.Item(3).Cells.Item(3).Text = "="
      Rows.Item(3).Cells.Item(4).Text = CStr(value2)

      Rows.Item(4).Cells.Item(0).Text = CStr(result)
      Rows.Item(4).Cells.Item(1).Text = "-"
      Rows.Item(4).Cells.Item(2).Text = CStr(value2)
      Rows.Item(4).Cells.Item(3).Text = "="
      Rows.Item(4).Cells.Item(4).Text = CStr(value1)

    End Sub

    Public Sub ApplyMultiplicationDivision(value1 As Integer, value2 As Integer, result As Integer)

      ' The first symbol from GetOperand goes into rows 1 and 2 and the second into rows 3 and 4.
      ' The layout of values matches ApplyAdditionSubtraction.
      Dim op1 = MyMath.Utilities.GetOperand(2)
      Dim op2 = MyMath.Utilities.GetOperand(3)

      Rows.Item(1).Cells.Item(0).Text = CStr(value1)
      Rows.Item(1).Cells.Item(1).Text = op1
      Rows.Item(1).Cells.Item(2).Text = CStr(value2)
      Rows.Item(1).Cells.Item(3).Text = "="
      Rows.Item(1).Cells.Item(4).Text = CStr(result)

      Rows.Item(2).Cells.Item(0).Text = CStr(value2)
      Rows.Item(2).Cells.Item(1).Text = op1
      Rows.Item(2).Cells.Item(2).Text = CStr(value1)
      Rows.Item(2).Cells.Item(3).Text = "="
      Rows.Item(2).Cells.Item(4).Text = CStr(result)

      Rows.Item(3).Cells.Item(0).Text = CStr(result)
      Rows.Item(3).Cells.Item(1).Text = op2
      Rows.Item(3).Cells.Item(2).Text = CStr(value1)
      Rows.Item(3).Cells.Item(3).Text = "="
      Rows.Item(3).Cells.Item(4).Text = CStr(value2)

      Rows.Item(4).Cells.Item(0).Text = CStr(result)
      Rows.Item(4).Cells.Item(1).Text = op2
      Rows.Item(4).Cells.Item(2).Text = CStr(value2)
      Rows.Item(4).Cells.Item(3).Text = "="
      Rows.Item(4).Cells.Item(4).Text = CStr(value1)


    End Sub

    ''' <summary>
    ''' One unit is CInt(font.Size * 3). The table is five units wide and (rows + 1) units tall
    ''' because row 0 is two units high. For font size 10 the unit is 30, so Width is 150 and Height
    ''' is 180: 60 for the triangle row plus 30 for each of the four equation rows.
    ''' </summary>
    Public Sub Refresh(font As Font, color As Color, keyColor As Color)

      Dim LABEL_INPUT As String = "Input"
      Dim LABEL_OUTPUT As String = "Output"

      MyColor = color
      Width = CInt(font.Size * 3) * 5
      Dim fontWidth As Integer = CInt(font.Size * 3)

      Height = (Rows.Count + 1) * fontWidth

      For rowIndex = 0 To Rows.Count - 1

        If rowIndex = 0 Then
          Rows.Item(rowIndex).Height = fontWidth * 2
        Else
          Rows.Item(rowIndex).Height = fontWidth
        End If

        Rows.Item(rowIndex).Width = Width
        ' Each row splits the table width among its cells, so Width must be set on the row before
        ' this call.
        Rows.Item(rowIndex).Refresh(font, color, keyColor)

      Next rowIndex

    End Sub

    ''' <summary>
    ''' Changes only the key color on every cell; sizes and text color stay as they are.
    ''' </summary>
    Public Sub RefreshKeyColor(keyColor As Color)

      For Each row In Rows

        row.RefreshKeyColor(keyColor)

      Next row

    End Sub

    ''' <summary>
    ''' Adds a fixed 4-unit indent, then each row places its cells left to right from that point.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)

      Const DEFAULT_INDENT As Integer = 4
      Me.Left = left + DEFAULT_INDENT

      For Each row In Rows

        row.SetLocationLeft(Me.Left)

      Next row

    End Sub

    ''' <summary>
    ''' Same as SetLocationLeft but without the indent, so the table starts exactly at the given
    ''' position.
    ''' </summary>
    Public Sub SetLocationLeftNoSpacing(left As Integer)

      Me.Left = left

      For Each row In Rows

        row.SetLocationLeft(Left)

      Next row

    End Sub

    ''' <summary>
    ''' Stacks rows downward by adding each row's height to the running top. With top 100 and unit
    ''' 30, the rows start at 100, 160, 190, 220 and 250.
    ''' </summary>
    Public Sub SetLocationTop(top As Integer)

      Me.Top = top
      Dim offset As Integer = top

      For Each row In Rows

        row.SetLocationTop(offset)
        offset += row.Height

      Next row

    End Sub

    ''' <summary>
    ''' Shifts the table and every row and cell by the same amount, keeping their relative layout
    ''' without recomputing it.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)

      Left += leftAdjustment

      For Each row In Rows

        row.AdjustLocationLeft(leftAdjustment)

      Next row

    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)

      Top += topAdjustment

      For Each row In Rows

        row.AdjustLocationTop(topAdjustment)

      Next row

    End Sub

    ''' <summary>
    ''' Updates the text color of every cell; the key color used for key cells is not changed.
    ''' </summary>
    Public Sub ApplyTextColorChange(newColor As Color)

      MyColor = newColor

      For Each row In Rows

        row.ApplyTextColorChange(newColor)

      Next row

    End Sub

    ''' <summary>
    ''' Each row passes drawing to its cells, and each cell uses its own stored position, size and
    ''' font.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

      For Each row In Rows

        row.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

      Next row

    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy holding the same Rows reference as the original.
    ''' The copy is therefore given the collection returned by Rows.Clone instead.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

      Dim temp = CType(MemberwiseClone(), FactFamiliesTable)
      temp.Rows = CType(Rows.Clone(), TCollection(Of Row))

      Return temp

    End Function

#End Region

#Region "Row Class"

    ''' <summary>
    ''' One horizontal line of the table. It holds the row's position and size, and passes them on
    ''' to its cells.
    ''' </summary>
    Private Class Row
      Implements ICloneable

      Public Property Index As Integer

      Public Property Width As Integer

      Public Property Left As Integer

      Public Property Top As Integer

      Public Property Height As Integer

      Public Property Cells As New TCollection(Of Cell)

      ''' <summary>
      ''' In bordered rows, columns 0, 2 and 4 hold numbers and become bordered key cells; columns 1
      ''' and 3 stay plain. In the other rows every cell is a triangle cell.
      ''' </summary>
      Public Sub New(numberOfCells As Integer, hasBorderedCells As Boolean)
        Dim tempCell As Cell

        For colIndex = 0 To numberOfCells - 1

          tempCell = New Cell
          tempCell.Index = colIndex

          If hasBorderedCells Then

            Select Case colIndex
              Case 0, 2, 4
                tempCell.HasBorder = True
                tempCell.IsKey = True

            End Select

          Else
            tempCell.HasTriangle = True
          End If

          Cells.Add(tempCell)
        Next colIndex

      End Sub

      Public Sub Refresh(font As Font, color As Color, keyColor As Color)

        ' Number columns get 6 extra units and operator columns lose 9, so the five widths still
        ' add up to the row width. For a row width of 150, normal is 30: 3 × 36 + 2 × 21 = 150.
        ' The single triangle cell at index 0 ends up 6 wider than its row, at 156.
        Dim normalWidth As Integer = Width \ Cells.Count
        Dim inputWidth As Integer = normalWidth + 6
        Dim operationWidth As Integer = normalWidth - 9

        For Each cell In Cells

          cell.Height = Height

          Select Case cell.Index
            Case 0, 2, 4
              cell.Width = inputWidth
            Case Else
              cell.Width = operationWidth

          End Select

          cell.Refresh(font, color, keyColor)
        Next cell

      End Sub

      Public Sub RefreshKeyColor(keyColor As Color)

        For Each cell In Cells

          cell.RefreshKeyColor(keyColor)

        Next cell

      End Sub

      Public Sub ApplyTextColorChange(newColor As Color)

        For Each cell In Cells

          cell.TextColor = newColor

        Next cell

      End Sub

      ''' <summary>
      ''' Cells are placed by a running sum of widths. Starting at 4 with widths 36, 21, 36, 21, 36,
      ''' the cells begin at 4, 40, 61, 97 and 118.
      ''' </summary>
      Public Sub SetLocationLeft(left As Integer)

        Me.Left = left
        Dim cellLeft As Integer = left

        For Each cell In Cells

          cell.SetLocationLeft(cellLeft)
          cellLeft += cell.Width

        Next cell

      End Sub

      ''' <summary>
      ''' All cells in a row share the row's top; only their left positions differ.
      ''' </summary>
      Public Sub SetLocationTop(top As Integer)

        Me.Top = top

        For Each cell In Cells

          cell.SetLocationTop(top)

        Next cell

      End Sub

      Public Sub AdjustLocationLeft(leftAdjustment As Integer)

        Left += leftAdjustment

        For Each cell In Cells

          cell.AdjustLocationLeft(leftAdjustment)

        Next cell

      End Sub

      Public Sub AdjustLocationTop(topAdjustment As Integer)

        Top += topAdjustment

        For Each cell In Cells

          cell.AdjustLocationTop(topAdjustment)

        Next cell

      End Sub

      Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                      myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))

        For Each cell In Cells

          cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Next cell

      End Sub

      ''' <summary>
      ''' Replaces the copied Cells reference with the collection returned by Cells.Clone, so the
      ''' copy does not share the original's collection.
      ''' </summary>
      Public Function Clone() As Object Implements ICloneable.Clone

        Dim temp = CType(MemberwiseClone(), Row)
        temp.Cells = CType(Cells.Clone(), TCollection(Of Cell))

        Return temp

      End Function

    End Class

#End Region

#Region "Cell Class"

    ''' <summary>
    ''' A single box that draws either one centered text, with an optional border, or a triangle
    ''' with three corner labels.
    ''' </summary>
    Private Class Cell
      Implements ICloneable

      Public Property Index As Integer

      Public Property Width As Integer

      Public Property Height As Integer

      Public Property Left As Integer

      Public Property Top As Integer

      ''' <summary>
      ''' Text is used by equation cells; the three Triangle labels are used only when HasTriangle
      ''' is set.
      ''' </summary>
      Public Property Text As String = String.Empty

      Public Property TriangleTop As String = String.Empty

      Public Property TriangleLeft As String = String.Empty

      Public Property TriangleRight As String = String.Empty

      Public Property Font As Font

      Public Property TextColor As Color = Color.Black

      Public Property KeyColor As Color = Color.Red

      Public Property BackgroundColor As Color = Color.White

      ''' <summary>
      ''' A key cell draws its text only when Draw receives drawKey True, and then in KeyColor
      ''' rather than TextColor.
      ''' </summary>
      Public Property IsKey As Boolean

      Public Property HasBorder As Boolean

      Public Property HasTriangle As Boolean

      Public Sub SetLocationLeft(left As Integer)

        Me.Left = left

      End Sub

      Public Sub SetLocationTop(top As Integer)

        Me.Top = top

      End Sub

      Public Sub AdjustLocationLeft(leftAdjustment As Integer)

        Left += leftAdjustment

      End Sub

      Public Sub AdjustLocationTop(topAdjustment As Integer)

        Top += topAdjustment

      End Sub

      ''' <summary>
      ''' Draw reads Font to build the zoomed font, so Refresh must run before any Draw.
      ''' </summary>
      Public Sub Refresh(font As Font, color As Color, keyColor As Color)

        Me.Font = font
        Me.TextColor = color
        Me.KeyColor = keyColor

      End Sub

      Public Sub RefreshKeyColor(keyColor As Color)

        Me.KeyColor = keyColor

      End Sub

      Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                      myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        If HasTriangle Then

          DrawTriangle(graphics, offsetLeft, offsetTop, zoom)
          DrawTriangleLabels(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Else

          DrawLabels(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End If

      End Sub


      Public Sub DrawLabels(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                          myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim solidBrush As SolidBrush = Nothing
        ' A new font scaled by zoom is created on each call and disposed below.
        Dim zoomedFont = New Font(Font.Name, (Font.Size * zoom), Font.Style)
        Dim myRectangle As RectangleF

        ' Screen position is the model position times zoom minus the offset. Left 40 at zoom 2
        ' with offset 10 gives 70.
        Dim zoomedLeft = (Left * zoom) - offsetLeft
        Dim zoomedTop = (Top * zoom) - offsetTop
        Dim zoomedWidth = (Width * zoom)
        Dim zoomedHeight = (Height * zoom)

        myRectangle = New RectangleF(zoomedLeft, zoomedTop, zoomedWidth, zoomedHeight)

        ' A copy of the format is centered so that the caller's StringFormat is left unchanged.
        Dim zoomedStringFormat = CType(myStringFormat.Clone(), StringFormat)
        zoomedStringFormat.Alignment = StringAlignment.Center
        zoomedStringFormat.LineAlignment = StringAlignment.Center

        ' A key cell drawn with drawKey False shows no text, but its border is still drawn below.
        If IsKey Then
          If drawKey Then
            solidBrush = New SolidBrush(KeyColor)
            graphics.DrawString(Text, zoomedFont, solidBrush, myRectangle, zoomedStringFormat)
          End If

        Else
          solidBrush = New SolidBrush(TextColor)
          graphics.DrawString(Text, zoomedFont, solidBrush, myRectangle, zoomedStringFormat)

        End If

        If solidBrush IsNot Nothing Then solidBrush.Dispose()
        If zoomedFont IsNot Nothing Then zoomedFont.Dispose()
        zoomedStringFormat.Dispose()

        If HasBorder Then
          DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End If

      End Sub

      ''' <summary>
      ''' Draws a rectangle inset 4 units on every side, as four lines, with the pen width scaled by
      ''' zoom. A cell at Left 40 and Width 36 gets vertical lines at 44 and 72 before zoom.
      ''' </summary>
      Public Sub DrawBorder(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))

        Dim pen As Pen
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        Dim size As Single = (1 * zoom)
        Const INDENT As Integer = 4

        pen = New Pen(Color.Black, size)

        x1 = ((Left + INDENT) * zoom) - offsetLeft
        x2 = ((Left + INDENT) * zoom) - offsetLeft
        y1 = ((Top + INDENT) * zoom) - offsetTop
        y2 = ((Top + Height - INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)


        x1 = ((Left + Width - INDENT) * zoom) - offsetLeft
        x2 = ((Left + Width - INDENT) * zoom) - offsetLeft
        y1 = ((Top + INDENT) * zoom) - offsetTop
        y2 = ((Top + Height - INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        x1 = ((Left + INDENT) * zoom) - offsetLeft
        x2 = ((Left + Width - INDENT) * zoom) - offsetLeft
        y1 = ((Top + INDENT) * zoom) - offsetTop
        y2 = ((Top + INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        x1 = ((Left + INDENT) * zoom) - offsetLeft
        x2 = ((Left + Width - INDENT) * zoom) - offsetLeft
        y1 = ((Top + Height - INDENT) * zoom) - offsetTop
        y2 = ((Top + Height - INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)
        pen.Dispose()

      End Sub

      Public Sub DrawTriangleLabels(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                                    myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim solidBrush As SolidBrush = Nothing
        Dim zoomedFont = New Font(Font.Name, (Font.Size * zoom), Font.Style)
        Dim myRectangle As RectangleF

        ' The label box starts a quarter of the width plus one font size from the left, and is
        ' half the width minus two font sizes wide. For Width 156 and font size 10, it starts 49
        ' in and is 58 wide. Its top is 12 down and its height is Height minus 15.
        Dim zoomedLeft = ((Left + (Width \ 4)) + Font.Size) * zoom - offsetLeft
        Dim zoomedTop As Single = CSng(((Top + (Font.Size * 1.2)) * zoom) - offsetTop)
        Dim zoomedWidth = (((Width \ 2) - (Font.Size * 2)) * zoom)
        Dim zoomedHeight As Single = CSng((Height - (Font.Size * 1.5)) * zoom)

        myRectangle = New RectangleF(zoomedLeft, zoomedTop, zoomedWidth, zoomedHeight)

        solidBrush = New SolidBrush(TextColor)

        ' One rectangle serves all three labels. Changing the alignment moves each label: the top
        ' label is centered at the top, the left label sits at the bottom left and the right label
        ' at the bottom right.
        Dim zoomedStringFormat = CType(myStringFormat.Clone(), StringFormat)
        zoomedStringFormat.Alignment = StringAlignment.Center
        zoomedStringFormat.LineAlignment = StringAlignment.Near

        graphics.DrawString(TriangleTop, zoomedFont, solidBrush, myRectangle, zoomedStringFormat)

        zoomedStringFormat.Alignment = StringAlignment.Near
        zoomedStringFormat.LineAlignment = StringAlignment.Far

        graphics.DrawString(TriangleLeft, zoomedFont, solidBrush, myRectangle, zoomedStringFormat)

        zoomedStringFormat.Alignment = StringAlignment.Far
        zoomedStringFormat.LineAlignment = StringAlignment.Far

        graphics.DrawString(TriangleRight, zoomedFont, solidBrush, myRectangle, zoomedStringFormat)
        zoomedStringFormat.Dispose()

        If solidBrush IsNot Nothing Then solidBrush.Dispose()
        If zoomedFont IsNot Nothing Then zoomedFont.Dispose()

      End Sub

      ''' <summary>
      ''' The apex is at the top center and the base corners are at one quarter and three quarters
      ''' of the width, 4 units above the bottom. For Width 156 the apex is at Left + 78 and the
      ''' base runs from Left + 39 to Left + 117.
      ''' </summary>
      Public Sub DrawTriangle(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)

        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))

        Dim pen As Pen
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        Dim size As Single = (1 * zoom)
        Const INDENT As Integer = 4

        pen = New Pen(Color.Black, size)

        x1 = ((Left + (Width \ 2)) * zoom) - offsetLeft
        x2 = ((Left + (Width \ 4)) * zoom) - offsetLeft
        y1 = (Top * zoom) - offsetTop
        y2 = ((Top + Height - INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        x1 = ((Left + (Width \ 2)) * zoom) - offsetLeft
        x2 = ((Left + ((Width \ 4) * 3)) * zoom) - offsetLeft
        y1 = (Top * zoom) - offsetTop
        y2 = ((Top + Height - INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        x1 = ((Left + (Width \ 4)) * zoom) - offsetLeft
        x2 = ((Left + ((Width \ 4) * 3)) * zoom) - offsetLeft
        y1 = ((Top + Height - INDENT) * zoom) - offsetTop
        y2 = ((Top + Height - INDENT) * zoom) - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)

        pen.Dispose()

      End Sub

      ''' <summary>
      ''' A memberwise copy, so the Font reference is shared with the original cell.
      ''' </summary>
      Public Function Clone() As Object Implements ICloneable.Clone

        Dim temp = CType(MemberwiseClone(), Cell)

        Return temp

      End Function

    End Class

#End Region

  End Class

End Namespace
