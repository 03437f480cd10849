' Defines the page items that lay out and paint worksheet content: a rich text label and its keyed
' collection, a plain rectangle outline, and a grid table built from columns, rows and shared
' cells. Each item keeps its position in unzoomed page units and converts to device coordinates
' only when drawing, by multiplying by zoom and subtracting the scroll offset. Layout runs in a
' fixed order: build or measure first, then set absolute positions with SetLocationLeft and
' SetLocationTop, then apply relative shifts with the Adjust methods. Drawing is delegated down
' the same hierarchy, so a table paints its columns, rows, cells and instruction label before its
' own border.
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Components

#Region " XLabel, XLabelCollection "

    ''' <summary>
    ''' Holds a text block as a set of measured rich text lines, so it can be positioned and painted
    ''' line by line; its own Left, Top, Width and Height describe the whole block.
    ''' </summary>
    Public Class XRichLabel : Implements ICloneable, IDisposable

        Public Property Key() As String = String.Empty
        Public Property LabelType() As String = String.Empty
        Public Property Visible() As Boolean = True
        Public Property Width() As Int32
        Public Property Height() As Int32
        Public Property Left() As Int32
        Public Property Top() As Int32
        Public Property Text() As String = String.Empty
        Public Property Rtf() As String = String.Empty

        ''' <summary>
        ''' Replaced wholesale by CreateRichTextLines; until that runs, the collection is empty and
        ''' Draw paints nothing.
        ''' </summary>
        Public ReadOnly Property RichTextLines() As New RichTextLineCollection
        Public Property Tag1() As String = String.Empty

        Public Property Font() As Font
        Public Property Color() As Color
        Public Property Alignment() As StringAlignment = StringAlignment.Near
        Public Property LineAlignment() As StringAlignment = StringAlignment.Near

        Public Property ParentSetIndex As Integer
        Public Property ColumnIndex As Integer

        ''' <summary>
        ''' Rebuilds the lines from scratch and discards any earlier ones. The font is folded into
        ''' Rtf first so the line breaking measures with the current font. Height then follows the
        ''' stacked line heights, so call this before SetLocationTop, which depends on those
        ''' heights.
        ''' </summary>
        Public Sub CreateRichTextLines(ByVal myWidth As Int32, ByVal hasUnderline As Boolean, ByVal isAnswerKey As Boolean, ByVal hasFractions As Boolean, ByVal lineSpacing As Integer)
            Me.Width = myWidth
            Me._richTextLines = New RichTextLineCollection
            Me.Rtf = RichTextUtilities.UpdateFont(Me.Rtf, Me.Text, Me.Font)
            Me._richTextLines = RichTextUtilities.CreateRichTextLines(Me.Rtf, Me.Text, myWidth, isAnswerKey, lineSpacing, Me.Color, hasUnderline, Drawing.Color.Gray, 0, hasFractions)
            Me.Height = Me.RichTextLines.Height
        End Sub

        ''' <summary>
        ''' Copies one set of underline settings onto every line, so lines created later by
        ''' CreateRichTextLines will not have them until this is called again.
        ''' </summary>
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)

            For Each item As RichTextLineItem In Me.RichTextLines
                item.UnderlineVisible = answerLineOptions.MyAnswerLineVisibility
                item.UnderlineColor = answerLineOptions.MyAnswerLineColor
                item.UnderlineDashStyle = answerLineOptions.MyAnswerLineDashStyle
                item.UnderlineWidth = answerLineOptions.MyAnswerLineWidth
            Next

        End Sub

        ''' <summary>
        ''' Width is measured before height because the height measurement wraps the text at the
        ''' width just found. Both measure the plain text and font, not the rich text lines.
        ''' </summary>
        Public Sub CalculateInitialDimensions()

            CalculateInitialWidth()
            CalculateInitialHeight()

        End Sub

        Private Function CalculateInitialWidth() As Int32
            Me.Width = Utilities.GetStringWidth(Me._text, Me._font)
            Return Me.Width
        End Function

        Private Function CalculateInitialHeight() As Int32
            Me.Height = Utilities.GetStringHeight(Me._text, Me._font, Me.Width)
            Return Me.Height
        End Function

        ''' <summary>
        ''' Every line shares the label's left edge, so the lines stay left aligned with the block.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Int32)
            Me.Left = left
            For Each item As RichTextLineItem In Me.RichTextLines
                item.Left = left
            Next
        End Sub

        Public Sub SetLocationTop(ByVal top As Int32)
            Me.Top = top
            Dim currentTop As Int32 = top
            For Each item As RichTextLineItem In Me.RichTextLines
                item.Top = currentTop
                currentTop += item.Height
            Next
        End Sub

        ''' <summary>
        ''' Shifts the block and each line by the same amount, keeping the line stacking that
        ''' SetLocationTop produced.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
            Me.Left += leftAdjustment
            For Each item As RichTextLineItem In Me.RichTextLines
                item.Left += leftAdjustment
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Int32)
            Me.Top += topAdjustment
            For Each item As RichTextLineItem In Me.RichTextLines
                item.Top += topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Both arguments are checked before the visibility test, so a hidden label still throws on
        ''' a null Graphics or StringFormat.
        ''' </summary>
        Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            If myGraphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            If Me.Visible Then
                For Each item As RichTextLineItem In Me.RichTextLines
                    item.Draw(myGraphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
                Next
            End If

        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim clonedCopy As XRichLabel
            ' MemberwiseClone is a shallow copy. The clone holds the same RichTextLines
            ' instance as this label, and gets its own copy of the Font.
            clonedCopy = CType(Me.MemberwiseClone, XRichLabel)
            If Me._font IsNot Nothing Then clonedCopy._font = CType(Me._font.Clone, Font)

            Return clonedCopy

        End Function

        ''' <summary>
        ''' Only the font is released. RichTextLines is left alone because clones share the same
        ''' instance.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Me._font IsNot Nothing Then Me._font.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Private disposedValue As Boolean
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


    End Class


    ''' <summary>
    ''' A list of labels that can also be looked up by key. Disposing the collection disposes every
    ''' label it holds.
    ''' </summary>
    Public Class XRichLabelCollection : Inherits System.Collections.ObjectModel.Collection(Of XRichLabel) : Implements IDisposable, ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Each label is cloned on its own, so the new list owns separate labels and fonts,
        ''' although each clone still shares its source label's lines.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim newList As New XRichLabelCollection
            Dim label As XRichLabel
            Dim count As Int32 = Me.Count - 1
            For i As Int32 = 0 To count
                label = Items(i)
                newList.Add(CType(label.Clone, XRichLabel))
            Next i
            Return newList
        End Function

        ''' <summary>
        ''' The key is assigned after the label is added, and no uniqueness check is made, so two
        ''' labels can carry the same key.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As XRichLabel, ByVal key As String)

            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            MyBase.Add(item)
            item.Key = key

        End Sub


        Public Overloads Sub Add(ByVal item As XRichLabel, ByVal key As String, ByVal type As String)
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            MyBase.Add(item)
            item.Key = key
            item.LabelType = type
        End Sub

        ''' <summary>
        ''' A linear search that returns the first label with a matching key, or Nothing when none
        ''' matches.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As XRichLabel
            Get
                For Each label As XRichLabel In Me
                    If label.Key = key Then
                        Return label
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Disposes each label and then empties the list, so the collection holds no disposed items
        ''' afterwards.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    For Each item As XRichLabel In Me
                        If item IsNot Nothing Then
                            item.Dispose()
                        End If
                    Next
                    Me.Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Private disposedValue As Boolean
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


    End Class

#End Region

#Region " XRectangle "

    ''' <summary>
    ''' An outline rectangle in page units, drawn with a pen whose width scales with zoom.
    ''' </summary>
    Public Class XRectangle : Implements ICloneable

        Public Sub New()
        End Sub

        Public Property Left() As Int32
        Public Property Top() As Int32
        Public Property Width() As Int32
        Public Property Height() As Int32
        Public Property Color() As Color = Color.Black

        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim myPen As New Pen(Me.Color, 1 * zoom)

            ' The page position is scaled first and the offset is subtracted afterwards in device
            ' units. For example, Left 10 at zoom 1.5 with offsetLeft 5 gives x 10. Width and
            ' height are scaled only, because they are sizes, not positions.
            Dim x1 As Single = (Me.Left * zoom) - offsetLeft
            Dim y1 As Single = (Me.Top * zoom) - offsetTop
            Dim x2 As Single = Me.Width * zoom
            Dim y2 As Single = Me.Height * zoom

            graphics.DrawRectangle(myPen, x1, y1, x2, y2)

            myPen.Dispose()

        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim cloned As XRectangle
            cloned = CType(Me.MemberwiseClone, XRectangle)

            Return cloned

        End Function

    End Class

#End Region

#Region " FlexTable"

    ''' <summary>
    ''' A grid of cells with an optional instruction label above it. Width and TableHeight cover the
    ''' grid alone, while Height also includes the label.
    ''' </summary>
    Public Class FlexTable : Implements ICloneable

        ''' <summary>
        ''' Refresh gives the instruction label its text and size. SetLocationTop reserves space for
        ''' it only when its text is not blank.
        ''' </summary>
        Private _labelInstructions As New XLabel

        Public ReadOnly Property Columns() As TCollection(Of FlexColumn)
        Public ReadOnly Property Rows() As TCollection(Of FlexRow)
        Public ReadOnly Property Cells() As TCollection(Of FlexCell)
        Public Property Visible() As Boolean = True
        Public Property Width As Int32
        Public Property Height As Int32
        Public Property TableHeight As Int32
        Public Property Left As Int32
        Public Property Top As Int32
        Public Property MyColor As Color

        Public Sub New()

            Me._columns = New TCollection(Of FlexColumn)
            Me._rows = New TCollection(Of FlexRow)
            Me._cells = New TCollection(Of FlexCell)

        End Sub

        ''' <summary>
        ''' Every cell instance is shared by three lists: its row, its column and the flat Cells
        ''' list. Cells fills row by row, so with 3 columns the cell at row y, column x sits at
        ''' index y*3+x. The stored RowIndex and ColumnIndex are what the location methods later use
        ''' to find a cell's row and column.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)

            Me.Columns.Clear()
            Me.Rows.Clear()
            Me.Cells.Clear()

            Dim col As FlexColumn
            Dim row As FlexRow
            Dim cell As FlexCell

            For i As Integer = 0 To numberOfColumns - 1
                col = New FlexColumn
                Me.Columns.Add(col)
            Next

            For i As Integer = 0 To numberOfRows - 1
                row = New FlexRow
                Me.Rows.Add(row)
            Next

            For y As Integer = 0 To Me.Rows.Count - 1
                For x As Integer = 0 To Me.Columns.Count - 1
                    cell = New FlexCell
                    cell.RowIndex = y
                    Me.Rows(y).Cells.Add(cell)
                    cell.ColumnIndex = x
                    Me.Columns(x).Cells.Add(cell)
                    Me.Cells.Add(cell)
                Next
            Next

        End Sub

        ''' <summary>
        ''' Sizes every part from one square cell size. With 5 columns and a cellSize of 30, Width
        ''' is 150 and each column width is 150\5, which is 30. Must run before the location
        ''' methods, because they read Width, TableHeight and the label height set here.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer, ByVal instructions As String)

            Me.MyColor = color
            Me.TableHeight = Me.Rows.Count * cellSize
            Me.Width = Me.Columns.Count * cellSize

            Dim flexColumnWidth As Integer
            Try
                ' Integer division throws when there are no columns, so an empty table keeps a
                ' column width of 0.
                flexColumnWidth = Me.Width \ Me.Columns.Count
            Catch ex As DivideByZeroException
                'do nothing, use the default value of zero.
            End Try

            Dim flexRowHeight As Integer
            Try
                flexRowHeight = Me.TableHeight \ Me.Rows.Count
            Catch ex As DivideByZeroException
                'do nothing, use the default value of zero.
            End Try

            For Each col As FlexColumn In Me.Columns
                col.Width = flexColumnWidth
                col.Height = Me.TableHeight
            Next

            For Each row As FlexRow In Me.Rows
                row.Height = flexRowHeight
                row.Width = Me.Width
            Next

            For Each cell As FlexCell In Me.Cells
                cell.Width = flexColumnWidth
                cell.Height = flexRowHeight
                cell.Refresh(font, color, keyColor)
            Next

            Me._labelInstructions.Text = instructions
            Me._labelInstructions.Font = font
            Me._labelInstructions.Color = color
            Me._labelInstructions.CalculateDimensions()

            ' The 2 is the same gap that SetLocationTop leaves between the instruction label and
            ' the grid.
            Me.Height = Me.TableHeight + Me._labelInstructions.Height + 2

        End Sub

#Region " ApplyHints "

        ''' <summary>
        ''' Skips row 0 and column 0 and reads the hints column by column. For 3 columns and 4 rows
        ''' that is 2×3=6 hints: indices 0 to 2 map to column 1, rows 1 to 3. An active hint clears
        ''' Answer, and an inactive one sets it. The hint list must hold at least
        ''' (columns-1)×(rows-1) items.
        ''' </summary>
        Public Sub ApplyHints(ByVal hints As MySystem.Hints)

            Dim x, y, showIndex As Integer

            For x = 1 To Me.Columns.Count - 1
                For y = 1 To Me.Rows.Count - 1
                    If hints.Items(showIndex).Active Then
                        ' Rows(y).Cells(x) relies on Build adding each row's cells in column
                        ' order.
                        Me.Rows(y).Cells(x).Answer = False
                    Else
                        Me.Rows(y).Cells(x).Answer = True
                    End If
                    showIndex += 1
                Next
            Next

        End Sub

        ''' <summary>
        ''' Same as ApplyHints but covers every cell, including row 0 and column 0, so it needs
        ''' columns×rows hints.
        ''' </summary>
        Public Sub ApplyCountingHints(ByVal hints As MySystem.Hints)

            Dim x, y, showIndex As Integer

            For x = 0 To Me.Columns.Count - 1
                For y = 0 To Me.Rows.Count - 1
                    If hints.Items(showIndex).Active Then
                        Me.Rows(y).Cells(x).Answer = False
                    Else
                        Me.Rows(y).Cells(x).Answer = True
                    End If
                    showIndex += 1
                Next
            Next

        End Sub

#End Region

        Public Sub RefreshKeyColor(ByVal keyColor As Color)

            For Each cell As FlexCell In Me.Cells
                cell.RefreshKeyColor(keyColor)
            Next

        End Sub

        ''' <summary>
        ''' The grid starts 4 units right of the given left, but the instruction label stays at the
        ''' unshifted left.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Int32)
            Dim col As FlexColumn
            Dim row As FlexRow
            Dim cell As FlexCell
            Dim x, columnWidth As Int32
            Const TABLE_SPACING As Integer = 4

            Me.Left = left + TABLE_SPACING

            'rows:
            For Each row In Me.Rows
                row.SetLocationLeft(Me.Left)
            Next

            'columns:
            x = Me.Left
            Try
                columnWidth = Me.Width \ Me.Columns.Count
            Catch ex As DivideByZeroException
                'do nothing, use the default value of zero.
            End Try
            ' Columns are placed before cells because each cell takes its column's Left by
            ' ColumnIndex.
            For Each col In Me.Columns
                col.SetLocationLeft(x)
                x += columnWidth
            Next

            'cells:
            For Each cell In Me.Cells
                cell.SetLocationLeft(Me.Columns(cell.ColumnIndex).Left)
            Next

            Me._labelInstructions.Left = left

        End Sub

        ''' <summary>
        ''' Same as SetLocationLeft without the 4 unit inset, so the grid and the label share the
        ''' same left edge.
        ''' </summary>
        Public Sub SetLocationLeftNoSpacing(ByVal left As Int32)
            Dim col As FlexColumn
            Dim row As FlexRow
            Dim cell As FlexCell
            Dim x, columnWidth As Int32

            Me.Left = left

            'rows:
            For Each row In Me.Rows
                row.SetLocationLeft(Me.Left)
            Next

            'columns:
            x = Me.Left
            Try
                columnWidth = Me.Width \ Me.Columns.Count
            Catch ex As DivideByZeroException
                'do nothing, use the default value of zero.
            End Try
            For Each col In Me.Columns
                col.SetLocationLeft(x)
                x += columnWidth
            Next

            'cells:
            For Each cell In Me.Cells
                cell.SetLocationLeft(Me.Columns(cell.ColumnIndex).Left)
            Next

            Me._labelInstructions.Left = left

        End Sub

        ''' <summary>
        ''' The label sits at the given top, and the grid starts below it when it has text. With top
        ''' 100 and a label 20 high, the grid top is 122, and rows 30 high start at 122, 152 and so
        ''' on. With blank text, the grid starts at 100.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Int32)
            Dim col As FlexColumn
            Dim row As FlexRow
            Dim cell As FlexCell
            Dim y As Int32 = top
            Dim rowHeight As Int32

            Me._labelInstructions.Top = y

            If Me._labelInstructions.Text.Trim <> String.Empty Then
                y += Me._labelInstructions.Height + 2
            End If
            Me.Top = y

            'columns:
            For Each col In Me.Columns
                col.SetLocationTop(y)
            Next

            'rows:
            Try
                rowHeight = Me.TableHeight \ Me.Rows.Count
            Catch ex As DivideByZeroException
                'do nothing, use the default value of zero.
            End Try
            ' Rows are placed before cells because each cell takes its row's Top by RowIndex.
            For Each row In Me.Rows
                row.SetLocationTop(y)
                y += rowHeight
            Next

            'cells:
            For Each cell In Me.Cells
                cell.SetLocationTop(Me.Rows(cell.RowIndex).Top)
            Next

        End Sub

        ''' <summary>
        ''' Moves every part, including the instruction label, by the same amount, so positions set
        ''' earlier stay consistent with one another.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)

            Me.Left += leftAdjustment

            For Each row In Me.Rows
                row.AdjustLocationLeft(leftAdjustment)
            Next

            For Each col In Me.Columns
                col.AdjustLocationLeft(leftAdjustment)
            Next

            For Each cell As FlexCell In Me.Cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next

            Me._labelInstructions.Left += leftAdjustment

        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Int32)

            Me.Top += topAdjustment

            For Each row In Me.Rows
                row.AdjustLocationTop(topAdjustment)
            Next

            For Each col In Me.Columns
                col.AdjustLocationTop(topAdjustment)
            Next

            For Each cell As FlexCell In Me.Cells
                cell.AdjustLocationTop(topAdjustment)
            Next

            Me._labelInstructions.Top += topAdjustment

        End Sub

        ''' <summary>
        ''' Changes only the stored color; the cells are not refreshed and no sizes are
        ''' recalculated.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)

            Me.MyColor = newColor
            For Each cell As FlexCell In Me.Cells
                cell.Color = newColor
            Next

            Me._labelInstructions.Color = newColor

        End Sub

        ''' <summary>
        ''' Grid lines are painted first and cells over them, then the label, and the border last so
        ''' it stays on top.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            For Each col As FlexColumn In Me.Columns
                col.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each row As FlexRow In Me.Rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each cell As FlexCell In Me.Cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            If Me._labelInstructions.Text.Trim <> String.Empty Then
                Me._labelInstructions.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)

        End Sub

        ''' <summary>
        ''' Draws only the right and bottom edges of the grid. The vertical line each column draws
        ''' at its own left edge supplies the left side. TableHeight is used rather than Height so
        ''' the border leaves out the instruction label.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim myLineWidth As Single = zoom * 1
            Dim myPen As New Pen(Color.Black, myLineWidth)
            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single

            'lines (VERTICAL lines vary only in X (x1 = x2) and change in Y (y1 <> y2), HORIZONTAL lines vary only in Y (y1 = y2) and change in X (x1 <> x2))....
            x1 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            y1 = (Me.Top * zoom) - offsetTop
            y2 = ((Me.Top + Me.TableHeight) * zoom) - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            x1 = (Me.Left * zoom) - offsetLeft
            x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
            y1 = ((Me.Top + Me.TableHeight) * zoom) - offsetTop
            y2 = ((Me.Top + Me.TableHeight) * zoom) - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()

        End Sub

        ''' <summary>
        ''' Each collection and the label are cloned separately so the copy can be rearranged
        ''' without moving the original's parts.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim cloned As FlexTable
            cloned = CType(Me.MemberwiseClone, FlexTable)
            cloned._columns = CType(Me.Columns.Clone, TCollection(Of FlexColumn))
            cloned._rows = CType(Me.Rows.Clone, TCollection(Of FlexRow))
            cloned._cells = CType(Me.Cells.Clone, TCollection(Of FlexCell))
            cloned._labelInstructions = CType(Me._labelInstructions.Clone, XLabel)

            Return cloned

        End Function

    End Class

#End Region

#Region " FlexColumn"

    ''' <summary>
    ''' One vertical strip of the grid. It keeps its own list of the cells in that column, as filled
    ''' by FlexTable.Build.
    ''' </summary>
    Public Class FlexColumn : Implements ICloneable

        Public Sub New()
            Me._cells = New TCollection(Of FlexCell)
        End Sub

        Public Property Width As Int32
        Public Property Height As Int32
        Public Property Left As Int32
        Public Property Top As Int32
        Public ReadOnly Property Cells() As TCollection(Of FlexCell)

        Public Sub SetLocationLeft(ByVal left As Int32)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Int32)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Int32)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Draws one vertical line at the column's left edge spanning its Height, which Refresh
        ''' sets to the table's TableHeight.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim myLineWidth As Single = zoom * 1
            Dim myPen As New Pen(Color.Black, myLineWidth)
            Dim x1, x2, y1, y2 As Single

            'Internal lines (no perimeter lines)
            'VERTICAL lines vary only in X (x1 = x2) And change in Y (y1 <> y2)
            'HORIZONTAL lines vary only in Y (y1 = y2) And change in X (x1 <> x2)

            x1 = (Me.Left * zoom) - offsetLeft
            x2 = (Me.Left * zoom) - offsetLeft
            y1 = (Me.Top * zoom) - offsetTop
            y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
            graphics.DrawLine(myPen, x1, y1, x2, y2)

            myPen.Dispose()

        End Sub

        ''' <summary>
        ''' The cells are cloned too, so the copy's cells are separate objects from the original's.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim clonedPrimitive As FlexColumn
            Dim clonedCells As New TCollection(Of FlexCell)
            Dim cell As FlexCell

            clonedPrimitive = CType(Me.MemberwiseClone, FlexColumn)
            For Each cell In Me.Cells
                clonedCells.Add(CType(cell.Clone, FlexCell))
            Next
            clonedPrimitive._cells = clonedCells

            Return clonedPrimitive

        End Function

    End Class


#End Region

End Namespace
