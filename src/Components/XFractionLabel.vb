' Lays out and paints pieces of a worksheet. FlexRow is a horizontal band that owns a collection
' of FlexCell objects. FlexCell is a rectangle holding centred text and an optional picture.
' XFractionLabel assembles a mixed number from whole-number, numerator, denominator, divider-line
' and unit parts. FlexRow and FlexCell keep geometry in unzoomed integer units and multiply by
' zoom before subtracting the offsets. For a fraction label the code relies on this order:
' SetValues, Update, CalculateDimensions, a horizontal positioning call, then SetLocationTop or
' SetLocationTopForRichText, then Draw. Update reads the numerator text, and the positioning calls
' read the widths and heights that CalculateDimensions leaves behind.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio7.Fractions

Namespace Components

    ''' <summary>
    ''' One row's position and size together with its cells; Draw here paints only a rule along the
    ''' row's top, not the cells themselves.
    ''' </summary>
    Public Class FlexRow
        Implements ICloneable

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return Me._width
            End Get
            Set(value As Integer)
                Me._width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return Me._height
            End Get
            Set(value As Integer)
                Me._height = value
            End Set
        End Property

        Private _left As Integer
        Public Property Left As Integer
            Get
                Return Me._left
            End Get
            Set(value As Integer)
                Me._left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return Me._top
            End Get
            Set(value As Integer)
                Me._top = value
            End Set
        End Property

        ''' <summary>
        ''' Created once in the constructor and exposed read-only, so callers change the cells
        ''' through the collection rather than replacing it; only Clone swaps in a new instance.
        ''' </summary>
        Private _cells As MathResourceStudio7.MyCollections.TCollection(Of FlexCell)
        Public ReadOnly Property Cells As MathResourceStudio7.MyCollections.TCollection(Of FlexCell)
            Get
                Return Me._cells
            End Get
        End Property

        Public Sub New()
            Me._cells = New MathResourceStudio7.MyCollections.TCollection(Of FlexCell)
        End Sub

        ''' <summary>
        ''' Set replaces a coordinate and Adjust adds to it; unlike FlexCell, moving a row does not
        ''' move the cells held in Cells.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Draws only the top edge of the row as a horizontal line from Left to Left+Width at Top,
        ''' with pen thickness scaled by zoom. Example: Left 10, Width 50, Top 20, zoom 2, offsets 5
        ''' and 0 give a 2-unit line from (15,40) to (115,40).
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            Dim borderPen As Pen

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim penThickness As Single = 1.0F * zoom
            borderPen = New Pen(Color.Black, penThickness)

            Dim x1 As Single = Me.Left * zoom - CSng(offsetLeft)
            Dim x2 As Single = (Me.Left + Me.Width) * zoom - CSng(offsetLeft)
            Dim y1 As Single = Me.Top * zoom - CSng(offsetTop)
            Dim y2 As Single = Me.Top * zoom - CSng(offsetTop)
            graphics.DrawLine(borderPen, x1, y1, x2, y2)

            borderPen.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone alone would leave both rows sharing one cell collection, so a fresh
        ''' collection is filled with clones of every cell, letting the copy's cells be moved or
        ''' edited without touching the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newRow As FlexRow = DirectCast(Me.MemberwiseClone, FlexRow)

            ' Make copy of collection
            Dim copiedCollection As New MathResourceStudio7.MyCollections.TCollection(Of FlexCell)
            Dim cell As FlexCell
            For Each cell In Me.Cells
                copiedCollection.Add(DirectCast(cell.Clone, FlexCell))
            Next
            newRow._cells = copiedCollection

            Return newRow
        End Function

    End Class

    ''' <summary>
    ''' One table cell: a rectangle in unzoomed units with text, an optional centred picture, and
    ''' the Answer and IsHint flags that decide whether the text is shown on a given Draw call.
    ''' </summary>
    Public Class FlexCell
        Implements ICloneable

#Disable Warning IDE1006 ' Naming Styles
        Private _columnIndex As Integer
#Enable Warning IDE1006 ' Naming Styles
        Public Property ColumnIndex As Integer
            Get
                Return Me._columnIndex
            End Get
            Set(value As Integer)
                Me._columnIndex = value
            End Set
        End Property

#Disable Warning IDE1006 ' Naming Styles
        Private _rowIndex As Integer
#Enable Warning IDE1006 ' Naming Styles
        Public Property RowIndex As Integer
            Get
                Return Me._rowIndex
            End Get
            Set(value As Integer)
                Me._rowIndex = value
            End Set
        End Property

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return Me._width
            End Get
            Set(value As Integer)
                Me._width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return Me._height
            End Get
            Set(value As Integer)
                Me._height = value
            End Set
        End Property

        Private _left As Integer
        Public Property Left As Integer
            Get
                Return Me._left
            End Get
            Set(value As Integer)
                Me._left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return Me._top
            End Get
            Set(value As Integer)
                Me._top = value
            End Set
        End Property

        Private _text As String = String.Empty
        Public Property Text As String
            Get
                Return Me._text
            End Get
            Set(value As String)
                Me._text = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty XPicture rather than Nothing, so the location methods and Draw can
        ''' test Picture.Image without first checking Picture; Picture must therefore stay non-null.
        ''' </summary>
        Private _picture As XPicture = New XPicture
        Public Property Picture As XPicture
            Get
                Return Me._picture
            End Get
            Set(value As XPicture)
                Me._picture = value
            End Set
        End Property

        ''' <summary>
        ''' No default font; Draw builds a scaled copy from Font.Name, Size and Style, so Font must
        ''' be assigned (for example through Refresh) before the first Draw.
        ''' </summary>
        Private _font As Font
        Public Property Font As Font
            Get
                Return Me._font
            End Get
            Set(value As Font)
                Me._font = value
            End Set
        End Property

        Private _color As Color
        Public Property Color As Color
            Get
                Return Me._color
            End Get
            Set(value As Color)
                Me._color = value
            End Set
        End Property

        ''' <summary>
        ''' Colour used for the text of Answer cells when Draw is called with drawKey set; Color is
        ''' used in every other case.
        ''' </summary>
        Private _keyColor As Color
        Public Property KeyColor As Color
            Get
                Return Me._keyColor
            End Get
            Set(value As Color)
                Me._keyColor = value
            End Set
        End Property

        Private _alignment As StringAlignment
        Public Property Alignment As StringAlignment
            Get
                Return Me._alignment
            End Get
            Set(value As StringAlignment)
                Me._alignment = value
            End Set
        End Property

        Private _lineAlignment As StringAlignment
        Public Property LineAlignment As StringAlignment
            Get
                Return Me._lineAlignment
            End Get
            Set(value As StringAlignment)
                Me._lineAlignment = value
            End Set
        End Property

        Private _drawInRectangle As Boolean
        Public Property DrawInRectangle As Boolean
            Get
                Return Me._drawInRectangle
            End Get
            Set(value As Boolean)
                Me._drawInRectangle = value
            End Set
        End Property

        Private _answer As Boolean
        Public Property Answer As Boolean
            Get
                Return Me._answer
            End Get
            Set(value As Boolean)
                Me._answer = value
            End Set
        End Property

        Private _isHint As Boolean
        Public Property IsHint As Boolean
            Get
                Return Me._isHint
            End Get
            Set(value As Boolean)
                Me._isHint = value
            End Set
        End Property

        ''' <summary>
        ''' Moves the cell and re-centres any picture horizontally inside it using integer division.
        ''' Example: Left 100, Width 60, picture width 20 gives picture Left 100 + 30 - 10 = 120.
        ''' Width must already be set, since it is read here.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Left = Me.Left + (Me.Width \ 2) - (Me.Picture.Width \ 2)
            End If
        End Sub

        ''' <summary>
        ''' Same centring vertically. Example: Top 40, Height 30, picture height 10 gives picture
        ''' Top 40 + 15 - 5 = 50.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Top = Me.Top + (Me.Height \ 2) - (Me.Picture.Height \ 2)
            End If
        End Sub

        ''' <summary>
        ''' Shifts the picture by the same amount instead of re-centring, which keeps the picture's
        ''' current offset within the cell.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Left += leftAdjustment
            End If
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            If Not Me.Picture.Image Is Nothing Then
                Me.Picture.Top += topAdjustment
            End If
        End Sub

        ''' <summary>
        ''' Sizes the picture to the image's own dimensions before attaching it; the picture's Left
        ''' and Top are not set here, so a SetLocation call afterwards is what centres it.
        ''' </summary>
        Public Sub AddPicture(ByVal newImage As Image)
            If newImage Is Nothing Then
                Throw New ArgumentNullException("newImage")
            End If
            Me.Picture.Width = newImage.Width
            Me.Picture.Height = newImage.Height

            Me.Picture.Image = newImage
        End Sub

        ''' <summary>
        ''' Keeps a reference to the caller's font rather than a copy; the colours are plain values.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Font = font
            Me.Color = color
            Me.KeyColor = keyColor
        End Sub

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' Text is always drawn centred both ways in the cell rectangle, whatever the Alignment and
        ''' LineAlignment properties hold; the caller's StringFormat is cloned so that centring does
        ''' not alter the shared format object.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If

            Dim myBrush As SolidBrush
            Dim myBrushForKey As SolidBrush
            Dim myFont As Font
            Dim myRectangleF As RectangleF

            myBrush = New SolidBrush(Me.Color)
            myBrushForKey = New SolidBrush(Me.KeyColor)

            ' Font size is multiplied by zoom so text scales with the rectangle; a zoom of 1.5 on
            ' a 12-point font draws at 18 points. This scaled font is created per call and
            ' disposed at the end.
            myFont = New Font(Me.Font.Name, (Me.Font.Size * zoom), Me.Font.Style)

            ' Position is scaled first and the offset subtracted afterwards, so offsetLeft and
            ' offsetTop are in zoomed units. Example: Left 40, zoom 2, offsetLeft 10 gives
            ' textLeft 70.
            Dim textLeft As Single = Me.Left * zoom - CSng(offsetLeft)
            Dim textTop As Single = Me.Top * zoom - CSng(offsetTop)
            Dim textWidth As Single = Me.Width * zoom
            Dim textHeight As Single = Me.Height * zoom
            myRectangleF = New RectangleF(textLeft, textTop, textWidth, textHeight)

            Dim centeredStringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
            centeredStringFormat.Alignment = StringAlignment.Center
            centeredStringFormat.LineAlignment = StringAlignment.Center

            ' Answer cells show their text when drawKey is True (in KeyColor) or, when drawKey is
            ' False, only if IsHint is set (in Color); non-answer cells always show their text in
            ' Color.
            If Me.Answer Then
                If drawKey Then
                    ' Draw Key
                    graphics.DrawString(Me.Text, myFont, myBrushForKey, myRectangleF, centeredStringFormat)
                Else
                    ' Do NOT Draw Key
                    If Me.IsHint Then
                        graphics.DrawString(Me.Text, myFont, myBrush, myRectangleF, centeredStringFormat)
                    End If
                End If
            Else
                ' Not an answer box, so go ahead and draw what is in the box
                graphics.DrawString(Me.Text, myFont, myBrush, myRectangleF, centeredStringFormat)
            End If

            ' The picture is painted after the text, so it covers any text sharing the same area.
            If Not Me.Picture.Image Is Nothing Then
                ' Draw Picture
                Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
            End If

            ' Every GDI+ object created in this call is released here, including the cloned
            ' format; Me.Font is left alone because it is the stored reference, not one made here.
            myBrush.Dispose()
            myBrushForKey.Dispose()
            myFont.Dispose()
            centeredStringFormat.Dispose()
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the scalars and shares the Font reference; Picture is cloned
        ''' separately so the copy's picture can move independently of the original's.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newCell As FlexCell = DirectCast(Me.MemberwiseClone, FlexCell)
            newCell.Picture = DirectCast(Me.Picture.Clone, XPicture)

            Return newCell
        End Function

    End Class

    ''' <summary>
    ''' One mixed-number label built from five drawable parts; it keeps its own overall box (Left,
    ''' Top, Width, Height) and writes coordinates into each part, so the parts' positions are only
    ''' meaningful after the layout calls have run.
    ''' </summary>
    Public Class XFractionLabel
        Implements ICloneable
        Implements System.IDisposable

        Private _key As String = String.Empty
        Public Property Key As String
            Get
                Return Me._key
            End Get
            Set(value As String)
                Me._key = value
            End Set
        End Property

        ''' <summary>
        ''' The four XLabel parts and the divider are created eagerly so layout code can read their
        ''' Text, Width and Height without null checks; Dispose still tolerates Nothing if a caller
        ''' assigns it.
        ''' </summary>
        Private _numerator As XLabel = New XLabel
        Public Property Numerator As XLabel
            Get
                Return Me._numerator
            End Get
            Set(value As XLabel)
                Me._numerator = value
            End Set
        End Property

        Private _denominator As XLabel = New XLabel
        Public Property Denominator As XLabel
            Get
                Return Me._denominator
            End Get
            Set(value As XLabel)
                Me._denominator = value
            End Set
        End Property

        Private _cardinalNumber As XLabel = New XLabel
        Public Property CardinalNumber As XLabel
            Get
                Return Me._cardinalNumber
            End Get
            Set(value As XLabel)
                Me._cardinalNumber = value
            End Set
        End Property

        Private _unit As XLabel = New XLabel
        Public Property Unit As XLabel
            Get
                Return Me._unit
            End Get
            Set(value As XLabel)
                Me._unit = value
            End Set
        End Property

        Private _dividerLine As XLine = New XLine
        Public Property DividerLine As XLine
            Get
                Return Me._dividerLine
            End Get
            Set(value As XLine)
                Me._dividerLine = value
            End Set
        End Property

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return Me._width
            End Get
            Set(value As Integer)
                Me._width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return Me._height
            End Get
            Set(value As Integer)
                Me._height = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return Me._top
            End Get
            Set(value As Integer)
                Me._top = value
            End Set
        End Property

        Private _left As Integer
        Public Property Left As Integer
            Get
                Return Me._left
            End Get
            Set(value As Integer)
                Me._left = value
            End Set
        End Property

        ''' <summary>
        ''' When set, the numerator is drawn only when drawKey is True, and then in KeyColor; it
        ''' still takes part in sizing and placement, so the blank it leaves matches its width.
        ''' </summary>
        Private _hideNumerator As Boolean
        Public Property HideNumerator As Boolean
            Get
                Return Me._hideNumerator
            End Get
            Set(value As Boolean)
                Me._hideNumerator = value
            End Set
        End Property

        Private _hideDenominator As Boolean
        Public Property HideDenominator As Boolean
            Get
                Return Me._hideDenominator
            End Get
            Set(value As Boolean)
                Me._hideDenominator = value
            End Set
        End Property

        Private _color As Color
        Public Property Color As Color
            Get
                Return Me._color
            End Get
            Set(value As Color)
                Me._color = value
            End Set
        End Property

        Private _keyColor As Color
        Public Property KeyColor As Color
            Get
                Return Me._keyColor
            End Get
            Set(value As Color)
                Me._keyColor = value
            End Set
        End Property

        Private _visible As Boolean = True
        Public Property Visible As Boolean
            Get
                Return Me._visible
            End Get
            Set(value As Boolean)
                Me._visible = value
            End Set
        End Property

        Private _asPercent As Boolean
        Public Property AsPercent As Boolean
            Get
                Return Me._asPercent
            End Get
            Set(value As Boolean)
                Me._asPercent = value
            End Set
        End Property

        ''' <summary>
        ''' When True and Draw receives drawKey, every part is painted in KeyColor instead of Color.
        ''' </summary>
        Private _isKey As Boolean
        Public Property IsKey As Boolean
            Get
                Return Me._isKey
            End Get
            Set(value As Boolean)
                Me._isKey = value
            End Set
        End Property

        Private _tag1 As String
        Public Property Tag1 As String
            Get
                Return Me._tag1
            End Get
            Set(value As String)
                Me._tag1 = value
            End Set
        End Property

        Private _tag2 As Integer
        Public Property Tag2 As Integer
            Get
                Return Me._tag2
            End Get
            Set(value As Integer)
                Me._tag2 = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the three parts' texts, substituting the resource SymbolNumber for a zero
        ''' numerator or denominator; a zero whole number is always shown as "0". Numerator and
        ''' denominator go through CStr, while the whole number goes through
        ''' NumberToCurrentCultureFormat.
        ''' </summary>
        Public Sub SetValuesForShapes(ByVal numerator As Decimal, ByVal denominator As Decimal, ByVal wholeNumber As Decimal)
            If numerator <> Decimal.Zero Then
                Me.Numerator.Text = CStr(numerator)
            Else
                Me.Numerator.Text = My.Resources.Resources.SymbolNumber
            End If
            If denominator <> Decimal.Zero Then
                Me.Denominator.Text = CStr(denominator)
            Else
                Me.Denominator.Text = My.Resources.Resources.SymbolNumber
            End If
            If wholeNumber <> Decimal.Zero Then
                Me.CardinalNumber.Text = ZallaLor.MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(wholeNumber)
            Else
                Me.CardinalNumber.Text = CStr(0)
            End If
        End Sub

        ''' <summary>
        ''' Differs from SetValuesForShapes only for a zero whole number, which becomes "0" when the
        ''' numerator is below one (zero and negatives included) and SymbolNumber otherwise.
        ''' Example: (3, 4, 0) gives numerator "3", denominator "4" and whole SymbolNumber; (0, 4,
        ''' 0) gives numerator SymbolNumber and whole "0".
        ''' </summary>
        Public Sub SetValues(ByVal numerator As Decimal, ByVal denominator As Decimal, ByVal wholeNumber As Decimal)
            If numerator <> Decimal.Zero Then
                Me.Numerator.Text = CStr(numerator)
            Else
                Me.Numerator.Text = My.Resources.Resources.SymbolNumber
            End If
            If denominator <> Decimal.Zero Then
                Me.Denominator.Text = CStr(denominator)
            Else
                Me.Denominator.Text = My.Resources.Resources.SymbolNumber
            End If
            If wholeNumber <> Decimal.Zero Then
                Me.CardinalNumber.Text = ZallaLor.MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(wholeNumber)
            Else
                If numerator < Decimal.One Then
                    Me.CardinalNumber.Text = CStr(0)
                Else
                    Me.CardinalNumber.Text = My.Resources.Resources.SymbolNumber
                End If
            End If
        End Sub

        ''' <summary>
        ''' A Nothing fraction leaves all texts unchanged. For a zero CardinalNumber, a zero
        ''' numerator yields "0"; otherwise AllowCardinalNumberZero chooses between "0" (True) and
        ''' SymbolNumber (False). Example: 0 3/4 with AllowCardinalNumberZero False sets the whole
        ''' number to SymbolNumber.
        ''' </summary>
        Public Sub SetValues(ByVal fraction As Fraction)
            If fraction Is Nothing Then
                Exit Sub
            End If
            If fraction.Numerator <> 0 Then
                Me.Numerator.Text = CStr(fraction.Numerator)
            Else
                Me.Numerator.Text = My.Resources.Resources.SymbolNumber
            End If
            If fraction.Denominator <> 0 Then
                Me.Denominator.Text = CStr(fraction.Denominator)
            Else
                Me.Denominator.Text = My.Resources.Resources.SymbolNumber
            End If
            If fraction.CardinalNumber <> 0 Then
                Me.CardinalNumber.Text = ZallaLor.MathResourceStudio7.MyMath.Utilities.NumberToCurrentCultureFormat(CDec(fraction.CardinalNumber))
            Else
                If fraction.Numerator = 0 Then
                    Me.CardinalNumber.Text = CStr(0)
                Else
                    If Not fraction.AllowCardinalNumberZero Then
                        Me.CardinalNumber.Text = My.Resources.Resources.SymbolNumber
                    Else
                        Me.CardinalNumber.Text = CStr(0)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Numerator and denominator get reducedFont, whole number and unit get the full font, and
        ''' every part gets color. The whole number is centred when the numerator text is "#", since
        ''' no fraction is laid out beside it, and right-aligned (Far) otherwise. Because this reads
        ''' Numerator.Text, SetValues should run first.
        ''' </summary>
        Public Sub Update(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
            Me.Color = color
            Me.KeyColor = keyColor

            Me.Numerator.Font = reducedFont
            Me.Numerator.Color = color
            Me.Numerator.Alignment = StringAlignment.Center

            Me.Denominator.Font = reducedFont
            Me.Denominator.Color = color
            Me.Denominator.Alignment = StringAlignment.Center

            Me.CardinalNumber.Font = font
            Me.CardinalNumber.Color = color
            If Me.Numerator.Text = "#" Then
                Me.CardinalNumber.Alignment = StringAlignment.Center
            Else
                Me.CardinalNumber.Alignment = StringAlignment.Far
            End If

            Me.Unit.Font = font
            Me.Unit.Color = color
            Me.Unit.Alignment = StringAlignment.Center

            Me.DividerLine.Color = color
        End Sub

        ''' <summary>
        ''' Each part measures itself before CalculateWidth and CalculateHeight sum the sizes, so
        ''' the four part calls must come first; the divider line is not measured here and its Width
        ''' is used as it stands.
        ''' </summary>
        Public Sub CalculateDimensions()
            Me.Numerator.CalculateDimensions()
            Me.Denominator.CalculateDimensions()
            Me.CardinalNumber.CalculateDimensions()
            Me.Unit.CalculateDimensions()

            Me.CalculateWidth()
            Me.CalculateHeight()
        End Sub

        ''' <summary>
        ''' Sums the horizontal extent. Example: whole number width 10, numerator 8, denominator 12,
        ''' unit "cm" width 20 gives 10 + 12 + 20 = 42. With whole number "#" the label gets 2 plus
        ''' the fraction width; with numerator "#" the fraction contributes 0 and 2 is taken off the
        ''' whole number's width, e.g. 10 - 2 = 8.
        ''' </summary>
        Private Sub CalculateWidth()
            Dim myWidth As Integer

            If Not Me.CardinalNumber.Text = "#" Then
                myWidth += Me.CardinalNumber.Width
                If Me.Numerator.Text = "#" Then
                    myWidth -= 2
                End If
            Else
                myWidth += 2
            End If

            myWidth += Me.MaxFractionWidth()

            If Not Me.Unit.Text = String.Empty Then
                myWidth += Me.Unit.Width
            End If

            Me.Width = myWidth
        End Sub

        ''' <summary>
        ''' Both branches add numerator height, divider width and denominator height, so a lone
        ''' whole number gets the same height as a full fraction; the height is 0 only when both
        ''' numerator and whole number are "#". Example: 14 + 1 + 14 = 29.
        ''' </summary>
        Private Sub CalculateHeight()
            Dim myHeight As Integer

            If Not Me.Numerator.Text = "#" Then
                myHeight += Me.Numerator.Height
                myHeight += Me.DividerLine.Width
                myHeight += Me.Denominator.Height
            Else
                If Not Me.CardinalNumber.Text = "#" Then
                    myHeight += Me.Numerator.Height
                    myHeight += Me.DividerLine.Width
                    myHeight += Me.Denominator.Height
                End If
            End If

            Me.Height = myHeight
        End Sub

        ''' <summary>
        ''' Places the whole number's right edge on wholeNumberRightAlign and centres the fraction
        ''' on fractionCenterAlign. Example: right guide 50 with whole width 10 gives Left 40;
        ''' centre 70 with max fraction width 12 gives a divider from 66 to 72, inset 2 on each
        ''' side. The unit is not placed here.
        ''' </summary>
        Public Sub SetVerticalLeft(ByVal wholeNumberRightAlign As Integer, ByVal fractionCenterAlign As Integer)
            Me.Left = Me.Left
            Me.CardinalNumber.Left = wholeNumberRightAlign - Me.CardinalNumber.Width
            If Not Me.Numerator.Text = "#" Then
                Me.Numerator.Left = fractionCenterAlign - (Me.Numerator.Width \ 2)
                Me.Denominator.Left = fractionCenterAlign - (Me.Denominator.Width \ 2)
                Dim wh As Integer = Me.MaxFractionWidth()
                Me.DividerLine.X1 = fractionCenterAlign - (wh \ 2) + 2
                Me.DividerLine.X2 = fractionCenterAlign + (wh \ 2) - 2
            End If
        End Sub

        ''' <summary>
        ''' Lays parts out left to right from left. Example: left 100, whole width 10, numerator 8,
        ''' denominator 12 gives whole at 100, numerator at 110 + 6 - 4 = 112, denominator at 110,
        ''' divider 112 to 120 and unit at 122. A "#" whole number reserves 1 unit here while
        ''' CalculateWidth reserves 2.
        ''' </summary>
        Public Sub SetHorizontalLeft(ByVal left As Integer)
            Me.Left = left
            Dim wholeLeft As Integer = left
            If Not Me.CardinalNumber.Text = "#" Then
                Me.CardinalNumber.Left = wholeLeft
                wholeLeft += Me.CardinalNumber.Width
            Else
                wholeLeft += 1
            End If

            Dim wh As Integer = Me.MaxFractionWidth()
            If Not Me.Numerator.Text = "#" Then
                Me.Numerator.Left = wholeLeft + (wh \ 2) - (Me.Numerator.Width \ 2)
                Me.Denominator.Left = wholeLeft + (wh \ 2) - (Me.Denominator.Width \ 2)
                Dim wh2 As Integer = Me.MaxFractionWidth()
                Me.DividerLine.X1 = wholeLeft + 2
                Me.DividerLine.X2 = wholeLeft + wh2 - 2
            End If
            ' With no fraction the unit follows the whole number directly; with a fraction it
            ' starts 2 units after the divider's right end.
            If Not Me.Unit.Text = String.Empty Then
                If Not Me.Numerator.Text = "#" Then
                    Me.Unit.Left = CInt(Me.DividerLine.X2 + 2)
                Else
                    Me.Unit.Left = wholeLeft
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stacks numerator, divider and denominator downward from top and centres the whole number
        ''' and unit on the divider. Example: top 100, numerator height 14, divider width 1, whole
        ''' height 20 gives divider at 114, denominator at 115 and whole number at 104. Without a
        ''' fraction the whole number is centred on top + numerator height.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            If Not Me.Numerator.Text = "#" Then
                Me.Numerator.Top = top
                Me.DividerLine.Y1 = Me.Numerator.Top + Me.Numerator.Height
                Me.DividerLine.Y2 = Me.Numerator.Top + Me.Numerator.Height

                Me.Denominator.Top = CInt(Me.DividerLine.Y1 + Me.DividerLine.Width)
                Me.CardinalNumber.Top = CInt(Me.DividerLine.Y1 - (Me.CardinalNumber.Height \ 2))
                If Not Me.Unit.Text = String.Empty Then
                    Me.Unit.Top = CInt(Me.DividerLine.Y1 - (Me.Unit.Height \ 2))
                End If
            Else
                If Not Me.CardinalNumber.Text = "#" Then
                    Me.CardinalNumber.Top = top + Me.Numerator.Height - (Me.CardinalNumber.Height \ 2)
                    If Not Me.Unit.Text = String.Empty Then
                        Me.Unit.Top = top + Me.Numerator.Height - (Me.Unit.Height \ 2)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Aligns to a line of surrounding text: the divider sits half of textHeight below top,
        ''' numerator and denominator each overlap it by 10% of their height, and the whole number
        ''' is top-aligned. Example: top 100, textHeight 20, heights 14, divider width 1 gives
        ''' divider 110, numerator 110 - 14 + 1 = 97, denominator 111 - 1 = 110. The unit is not
        ''' positioned here.
        ''' </summary>
        Public Sub SetLocationTopForRichText(ByVal top As Integer, ByVal textHeight As Integer)

            Me.Top = top
            If Not Me.Numerator.Text = "#" Then
                Dim envelope As Integer = CInt(top + textHeight / 2)
                Me.CardinalNumber.Top = top
                Me.DividerLine.Y1 = envelope
                Me.DividerLine.Y2 = envelope
                Me.Numerator.Top = envelope - Me.Numerator.Height + CInt(Me.Numerator.Height * 0.1)
                Me.Denominator.Top = CInt(Me.DividerLine.Y1 + Me.DividerLine.Width) - CInt(Me.Denominator.Height * 0.1)
            Else
                If Not Me.CardinalNumber.Text = "#" Then
                    Me.CardinalNumber.Top = top
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the wider of numerator and denominator (denominator on a tie), or 0 when the
        ''' numerator is "#", which is how CalculateWidth and the positioning methods drop the
        ''' fraction.
        ''' </summary>
        Public Function MaxFractionWidth() As Integer
            If Not Me.Numerator.Text = "#" Then
                If Me.Numerator.Width > Me.Denominator.Width Then
                    Return Me.Numerator.Width
                Else
                    Return Me.Denominator.Width
                End If
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Shifts every part by the same amount, including ones that are not drawn, so the relative
        ''' layout survives without running the layout calls again.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            Me.CardinalNumber.Left += leftAdjustment
            Me.Numerator.Left += leftAdjustment
            Me.Denominator.Left += leftAdjustment
            Me.DividerLine.X1 += leftAdjustment
            Me.DividerLine.X2 += leftAdjustment
            Me.Unit.Left += leftAdjustment
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            Me.CardinalNumber.Top += topAdjustment
            Me.Numerator.Top += topAdjustment
            Me.Denominator.Top += topAdjustment
            Me.DividerLine.Y1 += topAdjustment
            Me.DividerLine.Y2 += topAdjustment
            Me.Unit.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Colours set here last in the parts only until the next Draw, which reassigns every
        ''' part's colour from Color or KeyColor.
        ''' </summary>
        Public Sub SetColor(ByVal newColor As Color)
            Me.Color = newColor
            Me.CardinalNumber.Color = newColor
            Me.Numerator.Color = newColor
            Me.Denominator.Color = newColor
            Me.DividerLine.Color = newColor
            Me.DividerLine.Color = newColor
            Me.Unit.Color = newColor
        End Sub

        Public Sub SetKeyColor(ByVal keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        ''' <summary>
        ''' Does nothing when Visible is False. Colours are reset at the start of each call, so a
        ''' hidden part painted in KeyColor gets Color back next time. Parts are painted in this
        ''' order: numerator, denominator, divider, whole number, unit. The divider is drawn
        ''' whenever the numerator is not "#", even if both numerator and denominator are hidden.
        ''' </summary>
        Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If Me.Visible = False Then
                Exit Sub
            End If

            ' KeyColor applies to the whole label only when both drawKey and IsKey are True; every
            ' other combination uses Color.
            If drawKey Then
                If Me.IsKey Then
                    Me.CardinalNumber.Color = Me.KeyColor
#Disable Warning IDE1006 ' Naming Styles
                    Me.Numerator.Color = Me.KeyColor
#Enable Warning IDE1006 ' Naming Styles
                    Me.Denominator.Color = Me.KeyColor
                    Me.DividerLine.Color = Me.KeyColor
                    Me.DividerLine.Color = Me.KeyColor
                    Me.Unit.Color = Me.KeyColor
                Else
                    Me.CardinalNumber.Color = Me.Color
#Disable Warning IDE1006 ' Naming Styles
                    Me.Numerator.Color = Me.Color
#Enable Warning IDE1006 ' Naming Styles
                    Me.Denominator.Color = Me.Color
                    Me.DividerLine.Color = Me.Color
                    Me.DividerLine.Color = Me.Color
                    Me.Unit.Color = Me.Color
                End If
            Else
                Me.CardinalNumber.Color = Me.Color
#Disable Warning IDE1006 ' Naming Styles
                Me.Numerator.Color = Me.Color
#Enable Warning IDE1006 ' Naming Styles
                Me.Denominator.Color = Me.Color
                Me.DividerLine.Color = Me.Color
                Me.DividerLine.Color = Me.Color
                Me.Unit.Color = Me.Color
            End If

            If Not Me.Numerator.Text = "#" Then
                If Not Me.HideNumerator Then
                    Me.Numerator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Else
                    ' A hidden numerator is painted only when drawKey is True, and always in
                    ' KeyColor, even when IsKey is False; otherwise its space stays blank.
                    If drawKey Then
                        ' Draw Hidden Numerator
#Disable Warning IDE1006 ' Naming Styles
                        Me.Numerator.Color = Me.KeyColor
#Enable Warning IDE1006 ' Naming Styles
                        Me.Numerator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                End If
                If Not Me.HideDenominator Then
                    Me.Denominator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Else
                    If drawKey Then
                        ' Draw Hidden Denominator
                        Me.Denominator.Color = Me.KeyColor
                        Me.Denominator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                End If
                Me.DividerLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            End If
            If Not Me.CardinalNumber.Text = "#" Then
                Me.CardinalNumber.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            If Not Me.Unit.Text = String.Empty Then
                Me.Unit.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        End Sub

        ''' <summary>
        ''' Follows the same colour and visibility rules as Draw, but each text part is drawn
        ''' through its DrawRotated with angle; the divider line goes through its ordinary Draw,
        ''' which takes no angle.
        ''' </summary>
        Public Sub DrawRotated(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal angle As Single, ByVal toPrinter As Boolean)
            If Me.Visible = False Then
                Exit Sub
            End If

            If drawKey Then
                If Me.IsKey Then
                    Me.CardinalNumber.Color = Me.KeyColor
#Disable Warning IDE1006 ' Naming Styles
                    Me.Numerator.Color = Me.KeyColor
#Enable Warning IDE1006 ' Naming Styles
                    Me.Denominator.Color = Me.KeyColor
                    Me.DividerLine.Color = Me.KeyColor
                    Me.DividerLine.Color = Me.KeyColor
                    Me.Unit.Color = Me.KeyColor
                Else
                    Me.CardinalNumber.Color = Me.Color
#Disable Warning IDE1006 ' Naming Styles
                    Me.Numerator.Color = Me.Color
#Enable Warning IDE1006 ' Naming Styles
                    Me.Denominator.Color = Me.Color
                    Me.DividerLine.Color = Me.Color
                    Me.DividerLine.Color = Me.Color
                    Me.Unit.Color = Me.Color
                End If
            Else
                Me.CardinalNumber.Color = Me.Color
#Disable Warning IDE1006 ' Naming Styles
                Me.Numerator.Color = Me.Color
#Enable Warning IDE1006 ' Naming Styles
                Me.Denominator.Color = Me.Color
                Me.DividerLine.Color = Me.Color
                Me.DividerLine.Color = Me.Color
                Me.Unit.Color = Me.Color
            End If

            If Not Me.Numerator.Text = "#" Then
                If Not Me.HideNumerator Then
                    Me.Numerator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
                Else
                    If drawKey Then
                        ' Draw Hidden Numerator
#Disable Warning IDE1006 ' Naming Styles
                        Me.Numerator.Color = Me.KeyColor
#Enable Warning IDE1006 ' Naming Styles
                        Me.Numerator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
                    End If
                End If
                If Not Me.HideDenominator Then
                    Me.Denominator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
                Else
                    If drawKey Then
                        ' Draw Hidden Denominator
                        Me.Denominator.Color = Me.KeyColor
                        Me.Denominator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
                    End If
                End If
                Me.DividerLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            End If
            If Not Me.CardinalNumber.Text = "#" Then
                Me.CardinalNumber.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
            End If
            If Not Me.Unit.Text = String.Empty Then
                Me.Unit.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
            End If

        End Sub

        ''' <summary>
        ''' Builds a plain-text form. Example: whole "2", numerator "3", denominator "4", unit "cm"
        ''' gives "2 3/4 cm"; a "#" whole number gives "3/4 cm"; a "#" numerator or denominator
        ''' gives only the whole-number text. ArgumentNullException and FormatException are passed
        ''' to Exceptions.Handle and an empty string is returned.
        ''' </summary>
        Public Overrides Function ToString() As String
            Try
                Dim answer As String = String.Empty
                If Me.Numerator.Text = "#" Then
                    answer = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", Me.CardinalNumber.Text)
                ElseIf Me.Denominator.Text = "#" Then
                    answer = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", Me.CardinalNumber.Text)
                ElseIf Me.CardinalNumber.Text = "#" Then
                    answer = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}/{1}",
                                           Me.Numerator.Text, Me.Denominator.Text)
                Else
                    answer = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} {1}/{2}",
                                           Me.CardinalNumber.Text, Me.Numerator.Text, Me.Denominator.Text)
                End If
                If Not Me.Unit.Text = String.Empty Then
                    answer &= " " & Me.Unit.Text
                End If

                Return answer
            Catch argumentNullEx As ArgumentNullException
                Exceptions.Handle(argumentNullEx)
                Return String.Empty
            Catch formatEx As FormatException
                Exceptions.Handle(formatEx)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Parts are cloned one by one because MemberwiseClone would leave both labels pointing at
        ''' the same XLabel and XLine objects, so moving or recolouring the copy would change the
        ''' original too.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newFraction As XFractionLabel = DirectCast(Me.MemberwiseClone, XFractionLabel)
            newFraction.CardinalNumber = DirectCast(Me.CardinalNumber.Clone, XLabel)
#Disable Warning IDE1006 ' Naming Styles
            newFraction.Numerator = DirectCast(Me.Numerator.Clone, XLabel)
#Enable Warning IDE1006 ' Naming Styles
            newFraction.Denominator = DirectCast(Me.Denominator.Clone, XLabel)
            newFraction.DividerLine = DirectCast(Me.DividerLine.Clone, XLine)
            newFraction.Unit = DirectCast(Me.Unit.Clone, XLabel)

            Return newFraction
        End Function

        ' To detect redundant calls
        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Parts are disposed only when disposing is True and only on the first call;
            ' disposedValue is set on every path, so any later call does nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    If Not Me.CardinalNumber Is Nothing Then
                        Me.CardinalNumber.Dispose()
                    End If
                    If Not Me.Numerator Is Nothing Then
                        Me.Numerator.Dispose()
                    End If
                    If Not Me.Denominator Is Nothing Then
                        Me.Denominator.Dispose()
                    End If
                    If Not Me.DividerLine Is Nothing Then
                        Me.DividerLine.Dispose()
                    End If
                    If Not Me.Unit Is Nothing Then
                        Me.Unit.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
